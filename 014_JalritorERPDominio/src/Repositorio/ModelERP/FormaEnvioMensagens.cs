using System.ComponentModel;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    /// <summary>
    /// Enumerador para formas de envio de mensagens 
    /// </summary>
    public enum FormaEnvioMensagens
    {
        /// <summary>
        /// Same values as FormaEnvioAlertaFinanceiro; keep the two enums aligned if they are stored
        /// together.
        /// </summary>
        [Description("E-mail")]
        Email = 1,
        [Description("SMS")]
        SMS = 2,
        [Description("Whatsapp")]
        WPP = 3
    }
}
