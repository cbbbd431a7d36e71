using System.ComponentModel;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    /// <summary>
    /// Enumerador para informar em quais dias específicos em relação ao vencimento ou emissão do documento será enviado
    /// </summary>
    public enum DiaEnvio
    {
        /// <summary>
        /// Used together with a number of days counted from the due or issue date; NoDia sends on
        /// the date itself.
        /// </summary>
        [Description("No Dia")]
        NoDia = 1,
        [Description("Dias Antes")]
        DiasAntes = 2,
        [Description("Dias Depois")]
        DiasDepois = 3
    }
}
