/*
 * Picks the Daycoval remittance generator for the requested layout. CNAB_400 goes to
 * CNAB400.Gerar, and any other layout returns an empty MV_Arquivo without raising an error.
 */
using Jalritor.Boleto.Cobranca.Entidades;
using Jalritor.Boleto.Cobranca.Remessa.Daycoval.Layouts;
using Jalritor.Boleto.Entidades;

namespace Jalritor.Boleto.Cobranca.Remessa.Daycoval
{
    public class Daycoval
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
