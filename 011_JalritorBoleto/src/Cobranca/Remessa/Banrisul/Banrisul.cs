/*
 * Returns a CNAB240 file for the Banrisul remittance when that layout is selected; any other
 * layout returns an empty MV_Arquivo.
 */
using Jalritor.Boleto.Cobranca.Entidades;
using Jalritor.Boleto.Cobranca.Remessa.Banrisul.Layouts;
using Jalritor.Boleto.Entidades;

namespace Jalritor.Boleto.Cobranca.Remessa.Banrisul
{
    public class Banrisul
    {
        public MV_Arquivo GerarArquivo(MV_RemessaBoleto remessaBoleto)
        {
            switch (remessaBoleto.Layout)
            {
                case Layout.CNAB240:
                    return new CNAB240(remessaBoleto).Gerar();
            }

            return new MV_Arquivo();
        }
    }
}
