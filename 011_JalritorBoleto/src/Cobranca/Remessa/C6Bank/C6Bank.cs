/*
 * Chooses the C6Bank remittance builder by layout. CNAB_400 goes to the CNAB400 generator, and
 * every other layout gets a new MV_Arquivo that is left unfilled here.
 */
using Jalritor.Boleto.Cobranca.Entidades;
using Jalritor.Boleto.Entidades;
using Jalritor.Boleto.Cobranca.Remessa.C6Bank.Layouts;

namespace Jalritor.Boleto.Cobranca.Remessa.C6Bank
{
    public class C6Bank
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
