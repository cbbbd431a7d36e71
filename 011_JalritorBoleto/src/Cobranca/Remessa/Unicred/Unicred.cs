/*
 * Chooses a remittance generator by layout and returns the resulting file.
 */
using Jalritor.Boleto.Entidades;
using Jalritor.Boleto.Cobranca.Entidades;

namespace Jalritor.Boleto.Cobranca.Remessa.Unicred
{
    public class Unicred
    {
        /// <summary>
        /// CNAB240 is the only layout handled; any other layout returns an empty MV_Arquivo.
        /// </summary>
        public MV_Arquivo GerarArquivo(MV_RemessaBoleto remessaBoleto)
        {
            switch (remessaBoleto.Layout)
            {
                case Layout.CNAB240:
                    return new Layouts.CNAB240(remessaBoleto).Gerar();
            }

            return new MV_Arquivo();
        }
    }
}
