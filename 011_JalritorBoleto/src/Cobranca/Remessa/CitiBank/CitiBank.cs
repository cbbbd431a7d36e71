using Jalritor.Boleto.Cobranca.Entidades;
using Jalritor.Boleto.Cobranca.Remessa.CitiBank.Layouts;
using Jalritor.Boleto.Entidades;

namespace Jalritor.Boleto.Cobranca.Remessa.CitiBank
{
    /// <summary>
    /// Classe de remessa do CitiBank.
    /// </summary>
    public class CitiBank
    {
        /// <summary>
        /// Método de geração do arquivo de remessa do CitiBank.
        /// </summary>
        /// <param name="remessaBoleto"></param>
        /// <returns></returns>
        public MV_Arquivo GerarArquivo(MV_RemessaBoleto remessaBoleto)
        {
            // Only CNAB 400 is produced; any other layout returns an empty file object.
            switch (remessaBoleto.Layout)
            {
                case Layout.CNAB_400:
                    return new CNAB400(remessaBoleto).Gerar();
            }
            return new MV_Arquivo();
        }
    }
}
