/*
 * Channels for sending a financial alert: e-mail, SMS or WhatsApp, the last named WPP in code.
 */
using System.ComponentModel;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    /// <summary>
    /// Enumerador do alerta financeiro
    /// </summary>
    public enum FormaEnvioAlertaFinanceiro
    {
        [Description("E-mail")]
        Email = 1,
        [Description("SMS")]
        SMS = 2,
        [Description("Whatsapp")]
        WPP = 3
    }
}
