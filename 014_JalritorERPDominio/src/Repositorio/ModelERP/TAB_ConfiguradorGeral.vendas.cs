namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    public partial class TAB_ConfiguradorGeral
    {
        /// <summary>Keeps the XML files returned by the query of notes addressed to the companies.</summary>
        public bool? SalvarArquivosXMLsConsultaNotasDestinadas { get; set; }

        // Settings of the sales tax calculation.
        public bool? SolicitarCFOPProduto { get; set; }
        public bool? CalcularDIFALApenasClientesNaoContribuintesICMS { get; set; }
        public bool? TipoReducaoBaseCalculoST { get; set; }
        public ReducaoBaseCalculoICMSSTConsumidorFinalContribuinteICMSInterestadual? ReducaoBaseCalculoICMSSTConsumidorFinalContribuinteICMSInterestadual { get; set; }
    }
}
