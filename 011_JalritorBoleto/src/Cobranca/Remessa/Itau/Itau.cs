/*
 * Builds a remessa file by passing the request to the CNAB 240 or CNAB 400 generator that matches
 * remessaBoleto.Layout.
 */
using Jalritor.Boleto.Cobranca.Entidades;
using Jalritor.Boleto.Entidades;

namespace Jalritor.Boleto.Cobranca.Remessa.Itau
{
    public class Itau
    {
        #region Metodos Publicos
        /// <summary>
        /// Monta o arquivo de remessa
        /// </summary>
        public MV_Arquivo GerarArquivo(Boleto.Cobranca.Entidades.MV_RemessaBoleto remessaBoleto)
        {
            switch (remessaBoleto.Layout)
            {
                case Layout.CNAB_240: return new Layouts.CNAB240(remessaBoleto).Gerar();
                case Layout.CNAB_400: return new Layouts.CNAB400(remessaBoleto).Gerar();
            }
            // Any other layout returns an empty MV_Arquivo instead of throwing.
            return new MV_Arquivo();
        }
        #endregion
    }
}
