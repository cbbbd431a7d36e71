/*
 * Chooses the remittance generator from the batch's Layout: CNAB_400 returns the CNAB400 layout's
 * Gerar result, and any other layout returns an empty MV_Arquivo with no content.
 */
using Evvavex.Util;

namespace Jalritor.Boleto.Cobranca.Remessa.Uniprime
{
    public class Uniprime
    {
        public Jalritor.Boleto.Entidades.MV_Arquivo GerarArquivo(Entidades.MV_RemessaBoleto remessaBoleto)
        {
            var converterLayout = remessaBoleto.Layout;
            switch (converterLayout)
            {
                case Layout.CNAB_400:
                    return new Layouts.CNAB400(remessaBoleto).Gerar();
                default:
                    return new Jalritor.Boleto.Entidades.MV_Arquivo();
            }
        }
    }
}
