/*
 * Chooses the generator for a payment remittance by its layout, building the file only for
 * CNAB240.
 */
using Jalritor.Boleto.Entidades;
using Jalritor.Boleto.Pagamento.Entidades;
using Jalritor.Boleto.Pagamento.Remessa.Santander.Layouts;
using Jalritor.Boleto.Pagamento.UtilPagamento;

namespace Jalritor.Boleto.Pagamento.Remessa.Santander
{
    class Santander
    {
        internal MV_Arquivo GerarArquivo(MV_RemessaPagamento remessaPagamento)
        {
            switch (remessaPagamento.Layout)
            {
                case Layout.CNAB240:
                    return new CNAB240(remessaPagamento).Gerar();
            }
            // Any other layout returns an empty file instead of failing.
            return new MV_Arquivo();
        }
    }
}
