/*
 * Chooses the Sicredi CNAB 240 or CNAB 400 generator by the remittance's Layout and returns the
 * file it builds; any other layout yields a new, empty MV_Arquivo.
 */
using Jalritor.Boleto.Cobranca.Entidades;
using Jalritor.Boleto.Cobranca.Remessa.Sicredi.Layouts;
using Jalritor.Boleto.Cobranca.UtilBoleto;
using Jalritor.Boleto.Entidades;

namespace Jalritor.Boleto.Cobranca.Remessa.Sicredi
{
    public class Sicredi
    {
        public MV_Arquivo GerarArquivo(MV_RemessaBoleto remessaBoleto)
        {
            switch (remessaBoleto.Layout)
            {
                case Layout.CNAB_240:

                    return new CNAB240(remessaBoleto).Gerar();


                case Layout.CNAB_400:

                    return new CNAB400(remessaBoleto).Gerar();
            }

            return new MV_Arquivo();
        }
    }
}
