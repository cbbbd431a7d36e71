/*
 * Chooses a remittance generator by the remittance's layout, handing CNAB240 to that layout's
 * generator and returning a new MV_Arquivo for any other layout.
 */
using Jalritor.Boleto.Cobranca.Entidades;
using Jalritor.Boleto.Cobranca.UtilBoleto;
using Jalritor.Boleto.Entidades;

namespace Jalritor.Boleto.Cobranca.Remessa.Ailos
{
    public class Ailos
    {
        public MV_Arquivo GerarArquivo(MV_RemessaBoleto remessaBoleto)
        {
            switch (remessaBoleto.Layout)
            {
                case Layout.CNAB240:
                    return new Layouts.CNAB240(remessaBoleto).Gerar();
                default:
                    // Other layouts get an MV_Arquivo with nothing set here, so the caller sees no
                    // error for them.
                    return new MV_Arquivo();
            }
        }
    }
}
