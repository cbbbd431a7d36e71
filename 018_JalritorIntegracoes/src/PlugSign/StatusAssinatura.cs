using System.ComponentModel;

namespace Jalritor.Integracoes.PlugSign
{
    /// <summary>
    /// State of a signature request. The ERP stores the number with each request and shows the
    /// highest one of a document, so the order runs from not yet sent to needing attention.
    /// Signed, Pending, Cancelled and Declined are the names of the states PlugSign answers with.
    /// </summary>
    public enum StatusAssinatura
    {
        [Description("Pendente de envio")]
        PendenteEnvio = 0,
        [Description("Enviado")]
        Enviado = 1,
        [Description("Assinado")]
        Assinado = 2,
        [Description("Requer atenção")]
        RequerAtencao = 3,
        [Description("Enviado")]
        Pending = Enviado,
        [Description("Assinado")]
        Signed = Assinado,
        [Description("Requer atenção")]
        Cancelled = RequerAtencao,
        [Description("Requer atenção")]
        Declined = RequerAtencao
    }
}
