/*
 * Chooses the Itau payment remittance generator from the remittance's layout and returns the file
 * that generator builds.
 */
using Evvavex.Util;
using Jalritor.Boleto.Entidades;
using Jalritor.Boleto.Pagamento.Remessa.Itau.Layouts;

namespace Jalritor.Boleto.Pagamento.Remessa.Itau
{
    internal class Itau
    {
        internal MV_Arquivo GerarArquivo(Pagamento.Entidades.MV_RemessaPagamento remessaPagamento)
        {
            Layout layout = remessaPagamento.Layout;
            switch (layout)
            {
                case Layout.CNAB240:
                    return new CNAB240(remessaPagamento).Gerar();
            }

            // Any layout other than CNAB240 falls through to an empty MV_Arquivo instead of
            // throwing.
            return new MV_Arquivo();
        }
    }
}
