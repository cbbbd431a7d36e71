/*
 * Sets whether a financial alert looks before (1) or after (2) a date.
 */
namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    using System.ComponentModel;

    public enum TipoAnaliseAlertaFinanceiro
    {
        [Description("Antes")]
        AntesData = 1,
        [Description("Depois")]
        DepoisData = 2
    }
}
