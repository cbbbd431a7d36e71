/*
 * Chooses the remittance builder by the requested layout: CNAB240 goes to the Banrisul layouts
 * namespace's CNAB240 generator, and any other layout gets an empty MV_Arquivo.
 */
using Jalritor.Boleto.Pagamento.Entidades;
using Jalritor.Boleto.Pagamento.Remessa.Banrisul.Layouts;

namespace Jalritor.Boleto.Pagamento.Remessa.Banrisul
{
    class Banrisul
    {
        internal Jalritor.Boleto.Entidades.MV_Arquivo GerarArquivo(MV_RemessaPagamento remessaPagamento)
        {
            switch (remessaPagamento.Layout)
            {
                case Layout.CNAB240:  return new CNAB240(remessaPagamento).Gerar();
                    
                // No exception here, so a caller must check the returned file for missing content.
                default: return new Jalritor.Boleto.Entidades.MV_Arquivo();
            }
        }
    }
}
