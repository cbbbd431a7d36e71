namespace Jalritor.NF_e.Entidade
{
    /// <summary>
    /// Classe com as informacões para efetuar a autorizacao da NFe.
    /// </summary>
    public class NFeAutorizacaoXML : IEntidade
    {
        /// <summary>
        /// One field carries either a CPF or a CNPJ.
        /// </summary>
        public string CPF_CNPJ { get; set; }
    }
}
