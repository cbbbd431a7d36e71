using Jalritor.Boleto.Cobranca.Entidades;
using Jalritor.Boleto.Entidades;

namespace Jalritor.Boleto.Cobranca.Remessa.BMP
{
    /// <summary>
    /// Classe de chamada de metodos da classe de remessa.
    /// </summary>
    public class BMP
    {
        /// <summary>
        /// Metodo que chama a GerarArquivo na classe de remessa CNAB 400.
        /// </summary>
        /// <param name="remessaBoleto"></param>
        /// <returns>Retorna o arquivo remessa.</returns>
        public MV_Arquivo GerarArquivo(MV_RemessaBoleto remessaBoleto)
        {
            // Only the 400-column layout is built; any other layout returns an empty file object,
            // not an error.
            switch (remessaBoleto.Layout)
            {
                case Layout.CNAB_400: return new Layouts.CNAB400(remessaBoleto).Gerar();
                default: return new MV_Arquivo();
            }
        }
    }
}
