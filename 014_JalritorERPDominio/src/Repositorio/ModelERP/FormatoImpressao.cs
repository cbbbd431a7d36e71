using System.ComponentModel;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    /// <summary>
    /// Enumerador do formato do relatório
    /// </summary>
    public enum FormatoImpressao
    {
        /// <summary>
        /// The output engine used to render the report.
        /// </summary>
        [Description("HTML")]
        HTML = 1,
        [Description("Report Viewer")]
        ReportViewer = 2
    }

}
