/*
 * Holds two enums, the environment and the messaging provider, and each member carries a
 * Description attribute with its display text; values start at 1, so a default 0 matches no
 * member.
 */
using System.ComponentModel;

namespace Jalritor.Integracoes.MensagemInstantanea
{
    public class Enumerados
    {
        public enum TipoDeAmbiente
        {
            [Description("Homologação")]
            Homologacao = 1,

            [Description("Produção")]
            Producao = 2
        }

        public enum TipoDeProvedor
        {
            [Description("Zenvia")]
            Zenvia = 1,


            [Description("KingSMS")]
            KingSMS = 2,

            [Description("Whatsapp")]
            Whatsapp = 3
        }
    }
}
