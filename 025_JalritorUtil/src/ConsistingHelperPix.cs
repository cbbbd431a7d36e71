using System.ComponentModel;

namespace Jalritor.Util
{
    public enum TipoIntegrador
    {
        [Description("Nenhum")]
        Nenhum = 0,

        [Description("Pix")]
        Pix = 1,

        /// <summary>
        /// The payment is a dynamic Pix charge whose transaction id the fiscal coupon carries.
        /// </summary>
        [Description("Pix Dinâmico")]
        Pix_Dinamico = 2,
    }

    /// <summary>
    /// Descriptions are upper-case tokens with underscores, different from the member names.
    /// Nenhuma is 0, the default.
    /// </summary>
    public enum StatusPix
    {
        [Description("NENHUMA")]
        Nenhuma = 0,
        [Description("ATIVA")]
        Ativa = 1,
        [Description("CONCLUIDA")]
        Concluida = 2,
        [Description("REMOVIDA_PELO_USUARIO_RECEBEDOR")]
        RemovidaPeloUsuarioRecebedor = 3,
        [Description("REMOVIDA_PELO_PSP")]
        RemovidaPeloPSP = 4,

        // names the callers use
        [Description("NENHUMA")]
        Nenhum = Nenhuma,
        [Description("ATIVA")]
        ATIVA = Ativa,
        [Description("CONCLUIDA")]
        Pago = Concluida
    }
}
