using Jalritor.NFS_e.Entidade;
using System.Text;

namespace Jalritor.NFS_e.Helpers
{
    /// <summary>
    /// Classe auxiliar no processo de geração dos itens da nota
    /// </summary>
    public static class MontarDescricaoProdutosHelper
    {
        /// <summary>
        /// Realiza a montagem de todos os itens e os une para formar apenas uma string
        /// </summary>
        /// <param name="nfse">Entidade com as informações da NFSe</param>
        /// <returns>Retorna uma string com as informações de todos os itens da NFSe</returns>
        public static string MontaDescricao(CAD_NFSe nfse)
        {
            ServicosNFSe db = new ServicosNFSe();
            SIS_ServicoNFSe config = db.CarregaServicoNFSe(nfse);

            var sb = new StringBuilder();
            string servico = string.Empty;

            foreach (var item in nfse.ItensNota)
            {
                // Descriptions shorter than 50 characters are padded with dots; longer ones are
                // not cut. Values use the current culture's "n2" format.
                sb.AppendLine(item.DescricaoItem.PadRight(50, '.') + item.ValorServico.ToString("n2"));
                if (!string.IsNullOrEmpty(item.ObservacoesNF))
                    sb.AppendLine(item.ObservacoesNF.PadRight(50, '.'));
            }
            servico = sb.ToString();

            // Without a service configuration no length check is made.
            if (config != null)
            {
                // The limit counts every character of the text, line breaks included: 2000 by
                // default, 4000 for Conam_2_0.
                int MaxTam = 2000;
                if (config.Provedor == Provedor.Conam_2_0)
                    MaxTam = 4000;

                // Infisc_1_1 has no length limit.
                if (config.Provedor != Provedor.Infisc_1_1)
                    if (servico.Length > MaxTam)
                        throw new NFSeCustomException("Não foi possivel gerar a NFSe, pois excedeu o limite de caracteres dos itens. Favor refazer a nota com menos itens.");
            }
            return sb.ToString();
        }
    }
}
