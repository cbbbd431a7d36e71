/*
 * Chooses a remittance generator by the request's Layout. CNAB240 builds the file with the CNAB240
 * class from the HSBC Layouts namespace, and any other layout returns a new, unfilled MV_Arquivo.
 */
using Jalritor.Boleto.Cobranca.Entidades;
using Jalritor.Boleto.Cobranca.Remessa.HSBC.Layouts;
using Jalritor.Boleto.Entidades;

namespace Jalritor.Boleto.Cobranca.Remessa.HSBC
{
    public class HSBC
    {
        public MV_Arquivo GerarArquivo(MV_RemessaBoleto remessaBoleto)
        {
            switch (remessaBoleto.Layout)
            {
                case Layout.CNAB240:
                    return new CNAB240(remessaBoleto).Gerar();
                default:
                    return new MV_Arquivo();
            }
        }
    }
}
