/*
 * Enums for message provider and environment. Both start at 1, so a default value of 0 matches no
 * member.
 */
using System.ComponentModel;

namespace Jalritor.Integracoes.MensagemInstantanea.Entidades
{
    public enum TipoDeProvedor
    {
        [Description("Zenvia")]
        Zenvia = 1
    }

    public enum TipoDeAmbiente
    {
        [Description("Homologação")]
        Homologacao = 1,

        [Description("Produção")]
        Producao = 2
    }
}
