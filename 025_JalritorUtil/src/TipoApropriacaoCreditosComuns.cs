/*
 * Byte-backed method for appropriating common credits: not given (0), direct appropriation, or
 * proportional apportionment by gross revenue; each description leads with its value.
 */
using System.ComponentModel;

namespace Jalritor.Util
{
    public enum TipoApropriacaoCreditosComuns : byte
    {
        [Description("0 - Não Informado")]
        NaoInformado = 0,

        [Description("1 - Método de Apropriação Direta")]
        MetodoApropriacaoDireta = 1,

        [Description("2 - Método de Rateio Proporcional(Receita Bruta)")]
        MetodoRateioProporcionalReceitaBruta = 2
    }
}
