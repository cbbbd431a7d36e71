namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    public partial class TAB_ConfiguradorGeral
    {
        /// <summary>Keeps the XML files returned by the query of notes addressed to the companies.</summary>
        public bool? SalvarArquivosXMLsConsultaNotasDestinadas { get; set; }
    }
}
