/*
 * Chooses the remittance generator by the payment remittance's Layout. Ins200Alfa is built by the
 * CNAB240 class in the Layouts namespace; any other layout returns a new MV_Arquivo with nothing
 * filled in.
 */
using Jalritor.Boleto.Entidades;
using Jalritor.Boleto.Pagamento.Entidades;
using Jalritor.Boleto.Pagamento.Remessa.Bradesco.Layouts;

namespace Jalritor.Boleto.Pagamento.Remessa.Bradesco
{
    internal class Bradesco
    {
        internal MV_Arquivo GerarArquivo(MV_RemessaPagamento remessaPagamento)
        {
            switch (remessaPagamento.Layout)
            {
                case Layout.Ins200Alfa:       
                    return new Layouts.CNAB240(remessaPagamento).Gerar();

                default: return new MV_Arquivo();
            }
        }
    }
}
