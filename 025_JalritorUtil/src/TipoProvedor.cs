using System.ComponentModel;

namespace Jalritor.Util
{
    /// <summary>
    /// Messaging provider; the descriptions are the provider names.
    /// </summary>
    public enum TipoProvedor
    {
        [Description("Zenvia")]
        Zenvia = 1,

        [Description("KingSMS")]
        KingSMS = 2,

        [Description("Whatsapp")]
        Whatsapp = 3,

        [Description("TotalVoice")]
        TotalVoice = 4,

        [Description("SMS Barato")]
        SMS_Barato = 5,

        [Description("Gateway")]
        Gateway = 6,

        [Description("Protocolo")]
        Protocolo = 7,

        // providers the automatic message routines name; no sender of this tree serves them
        [Description("Zenvia V2")]
        ZenviaV2 = 8,

        [Description("Avanti")]
        Avanti = 9,
    }
}
