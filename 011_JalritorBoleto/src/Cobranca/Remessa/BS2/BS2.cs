/*
 * Picks the BS2 remittance generator from the request's Layout. Only CNAB_400 is handled; any
 * other layout returns a new MV_Arquivo that nothing here fills in.
 */
using Jalritor.Boleto.Cobranca.Entidades;
using Jalritor.Boleto.Cobranca.Remessa.BS2.Layouts;
using Jalritor.Boleto.Entidades;

namespace Jalritor.Boleto.Cobranca.Remessa.BS2
{
    public class BS2
    {
        public MV_Arquivo GerarArquivo(MV_RemessaBoleto remessaBoleto)
        {
            switch (remessaBoleto.Layout)
            {
                case Layout.CNAB_400:
                    return new CNAB400(remessaBoleto).Gerar();
            }

            return new MV_Arquivo();
        }
    }
}
