/*
 * Picks the remittance generator that matches the request's layout, CNAB 240 or CNAB 400, and
 * returns the file that generator builds.
 */
using Jalritor.Boleto.Cobranca.UtilBoleto;
using Jalritor.Boleto.Cobranca.Entidades;
using Jalritor.Boleto.Entidades;

namespace Jalritor.Boleto.Cobranca.Remessa.BB
{
    public class BB
    {
        public MV_Arquivo GerarArquivo(MV_RemessaBoleto remessaBoleto)
        {
            switch (remessaBoleto.Layout)
            {
                case Layout.CNAB_240:
                    return new Layouts.CNAB240(remessaBoleto).Gerar();

                case Layout.CNAB_400:
                    return new Layouts.CNAB400(remessaBoleto).Gerar();

                default:
                    // Any other layout gets an empty file instead of an error.
                    return new MV_Arquivo();
            }
        }
    }
}
