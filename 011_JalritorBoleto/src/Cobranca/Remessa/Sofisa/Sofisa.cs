/*
 * Sends a remittance request to the CNAB 240 layout generator when that layout is requested; any
 * other layout returns an empty MV_Arquivo with no content.
 */
using Jalritor.Boleto.Cobranca.Entidades;
using Jalritor.Boleto.Entidades;

namespace Jalritor.Boleto.Cobranca.Remessa.Sofisa
{
    public class Sofisa
    {
        /// <summary>
        /// Gera a Remessa/Arquivo.
        /// </summary>
        public MV_Arquivo GerarArquivo(MV_RemessaBoleto remessaBoleto)
        {
            switch (remessaBoleto.Layout)
            {
                case Layout.CNAB_240:
                    return new Layouts.CNAB240(remessaBoleto).Gerar();

            }
            return new MV_Arquivo();
        }
    }
}
