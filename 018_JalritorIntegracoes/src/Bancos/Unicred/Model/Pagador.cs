namespace Jalritor.Integracoes.Bancos.Unicred.Model
{
    /// <summary>
    /// Payer sent with a slip; tipoPessoa and tipoDocumento take the codes listed below.
    /// </summary>
    internal class Pagador
    {

        public string nomeRazaoSocial { get; set; }
        /// <summary>
        /// CÓDIGO   DESCRIÇÃO
        /// F   Física
        /// J  Jurídica
        /// </summary>
        public string tipoPessoa { get; set; }
        /// <summary>
        /// CÓDIGO   DESCRIÇÃO
        /// CPF   CPF
        /// CNPJ  CNPJ
        /// </summary>
        public string tipoDocumento { get; set; }
        /// <summary>
        /// Document number of the kind named in tipoDocumento.
        /// </summary>
        public string numeroDocumento { get; set; }
        public string nomeFantasia { get; set; }
        public string email { get; set; }
        public Endereco endereco { get; set; }
    }
}
