/*
 * Picks the Cresol remittance generator for the requested layout. CNAB_240 goes to CNAB240.Gerar,
 * and any other layout returns an empty MV_Arquivo without an error.
 */
using Jalritor.Boleto.Cobranca.Entidades;
using Jalritor.Boleto.Cobranca.Remessa.Cresol.Layouts;
using Jalritor.Boleto.Entidades;

namespace Jalritor.Boleto.Cobranca.Remessa.Cresol
{
    public class Cresol
    {
        public MV_Arquivo GerarArquivo(MV_RemessaBoleto remessaBoleto)
        {
            switch (remessaBoleto.Layout)
            {
                case Layout.CNAB_240:
                    return new CNAB240(remessaBoleto).Gerar();
            }

            return new MV_Arquivo();
        }
    }
}
