using Jalritor.Boleto.Cobranca.Entidades;
using Jalritor.Boleto.Entidades;

namespace Jalritor.Boleto.Cobranca.Remessa.BIB
{
    /// <summary>
    /// Classe de chamada de metodos da classe de remessa.
    /// </summary>
    public class BIB
    {
        /// <summary>
        /// Metodo que chama a GerarArquivo na classe de remessa CNAB 240.
        /// </summary>
        /// <param name="remessaBoleto"></param>
        /// <returns>Retorna o arquivo remessa.</returns>
        public MV_Arquivo GerarArquivo(MV_RemessaBoleto remessaBoleto)
        {
            // Only the 240-column layout is built here; any other layout returns an empty file
            // object instead of failing.
            switch (remessaBoleto.Layout)
            {
                case Layout.CNAB_240: return new Layouts.CNAB240(remessaBoleto).Gerar();
                default: return new MV_Arquivo();
            }
        }
    }
}
