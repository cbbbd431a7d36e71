/*
 * Maps a bank number to a CNAB layout. Every bank number yields CNAB_240, because the switch has
 * only a default branch.
 */
using Jalritor.Boleto.Cobranca;

namespace Jalritor.Boleto.Cobranca.UtilBoleto
{
    internal static class LayoutBancoHelper
    {
        public static Layout RetornaLayout(int NumeroBanco)
        {
            switch (NumeroBanco)
            {
                default:
                    return Layout.CNAB_240;
            }
        }
    }
}
