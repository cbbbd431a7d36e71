/*
 * Picks the layout builder named by the remittance's Layout and returns the file its Gerar
 * produces.
 */
using Evvavex.Util;
using Jalritor.Boleto.Cobranca.Entidades;
using Jalritor.Boleto.Cobranca.Remessa.Bradesco.Layouts;

namespace Jalritor.Boleto.Cobranca.Remessa.Bradesco
{
    public class Bradesco
    {
        public Jalritor.Boleto.Entidades.MV_Arquivo GerarArquivo(MV_RemessaBoleto remessaBoleto)
        {
            switch (remessaBoleto.Layout)
            {
                case Layout.CNAB_240:
                    return new CNAB240(remessaBoleto).Gerar();
                case Layout.CNAB_400:
                    return new CNAB400(remessaBoleto).Gerar();
            }

            // Any Layout other than CNAB_240 or CNAB_400 falls through to a new MV_Arquivo with
            // nothing filled in.
            return new Jalritor.Boleto.Entidades.MV_Arquivo();
        }


    }

}
