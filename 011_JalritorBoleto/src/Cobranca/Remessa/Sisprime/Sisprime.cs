/*
 * Picks the remittance builder by layout: only CNAB_400, which CNAB400 also names, produces
 * content; any other layout returns an empty MV_Arquivo.
 */
using Jalritor.Boleto.Cobranca.Entidades;

namespace Jalritor.Boleto.Cobranca.Remessa.Sisprime
{
    public class Sisprime
    {
        public Jalritor.Boleto.Entidades.MV_Arquivo GerarArquivo(MV_RemessaBoleto remessaBoleto)
        {
            switch (remessaBoleto.Layout)
            {
                case Layout.CNAB_400:
                    return new Layouts.CNAB400(remessaBoleto).Gerar();
            }

            return new Jalritor.Boleto.Entidades.MV_Arquivo();
        }
    }
}
