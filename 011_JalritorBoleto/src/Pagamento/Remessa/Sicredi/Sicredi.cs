/*
 * Picks the writer for remittances routed here by bank number 748. CNAB240 goes to the
 * Sicredi.Layouts CNAB240 class; any other layout returns an empty MV_Arquivo without error.
 */
using Jalritor.Boleto.Pagamento.Remessa.Sicredi.Layouts;
using Jalritor.Boleto.Pagamento.Entidades;
using Jalritor.Boleto.Entidades;

namespace Jalritor.Boleto.Pagamento.Remessa.Sicredi
{
    class Sicredi
    {
        internal MV_Arquivo GerarArquivo(MV_RemessaPagamento remessaPagamento)
        {
            switch (remessaPagamento.Layout)
            {
                case Layout.CNAB240:
                    return new CNAB240(remessaPagamento).Gerar();
                default:
                    return new MV_Arquivo();
            }
        }
    }
}
