/*
 * Passes a remittance request to the CNAB 240 or CNAB 400 generator, chosen by its Layout; any
 * other Layout returns an empty MV_Arquivo with nothing generated.
 */
using Jalritor.Boleto.Cobranca.Entidades;
using Jalritor.Boleto.Cobranca.Remessa.Safra.Layouts;
using Jalritor.Boleto.Entidades;

namespace Jalritor.Boleto.Cobranca.Remessa.Safra
{
    public class Safra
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
