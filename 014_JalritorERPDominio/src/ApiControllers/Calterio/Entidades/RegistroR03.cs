namespace Jalritor.ERP.Dominio.ApiControllers.Calterio.Entidades
{
    /// <summary>
    /// Record R03 holds the daily accumulated value of one partial totalizer for a given Z
    /// reduction number. There is one record per totalizer code.
    /// </summary>
    public class RegistroR03
    {
        /// <summary>
        /// Número de Fabricação do ECF
        /// </summary>
        public string NumeroFabricacaoECF { get; set; }
        /// <summary>
        /// Flag que Indica se o Registro Diz Respeito a Memória Fiscal
        /// </summary>
        public bool MFAdicional { get; set; }
        /// <summary>
        /// Modelo do ECF
        /// </summary>
        public string ModeloECF { get; set; }
        /// <summary>
        /// Número do Usuário
        /// </summary>
        public int NumeroUsuario { get; set; }
        /// <summary>
        /// Número da Redução Z
        /// </summary>
        public int NumeroReducaoZ { get; set; }
        /// <summary>
        /// Código do TOTALIZADOR PARCIAL
        /// </summary>
        public string CodigoTotalizador { get; set; }
        /// <summary>
        /// Valor Acumulado no Totalizador do Dia
        /// </summary>
        public decimal Totalizador { get; set; }
    }
}
