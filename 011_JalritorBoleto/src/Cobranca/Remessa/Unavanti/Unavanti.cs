/*
 * Routes a remittance request to this bank's CNAB 400 generator; any other layout returns an empty
 * MV_Arquivo.
 */
using Jalritor.Boleto.Cobranca.Entidades;
using Jalritor.Boleto.Entidades;

namespace Jalritor.Boleto.Cobranca.Remessa.Unavanti
{
    public class Unavanti
    {
        public MV_Arquivo GerarArquivo(MV_RemessaBoleto remessaBoleto)
        {
            switch (remessaBoleto.Layout)
            {
                case Layout.CNAB_400:
                    return new Layouts.CNAB400(remessaBoleto).Gerar();
            }
            return new MV_Arquivo();
        }
    }
}
