/*
 * Builds the service description sent for an NFSe from its items, either as a comma-joined list of
 * descriptions or as dot-padded lines with values and notes. Text longer than the limit for the
 * loaded provider or municipality is rejected with NFSeCustomException.
 */
using System;
using System.Linq;
using Jalritor.NFS_e.Entidade;
using Jalritor.NFS_e.Util;

namespace Jalritor.NFS_e.UtilNfse
{
    public static class MontarDescricaoProdutosHelper
    {
        public static string MontaDescricao(CAD_NFSe nfse, bool enviarSomenteDescricaoServico = false)
        {
            SIS_ServicoNFSe infoServico = new ServicosNFSe().CarregaServicoNFSe(nfse);

            var descricaoServicos = String.Empty;
            if (enviarSomenteDescricaoServico)
                descricaoServicos = String.Join(", ", nfse.ItensNota.Select(x => x.DescricaoItem));
            else
            {
                var builderDescricaoItem = new System.Text.StringBuilder();
                foreach (var item in nfse.ItensNota)
                {
                    // Descriptions are padded with dots to 50 characters, then the value follows
                    // with two decimals. Longer descriptions are kept whole and push the value
                    // further right.
                    builderDescricaoItem.AppendLine(item.DescricaoItem.PadRight(50, '.') + item.ValorServico.ToString("n2"));
                    if (!String.IsNullOrEmpty(item.ObservacoesNF))
                        builderDescricaoItem.AppendLine(item.ObservacoesNF.PadRight(50, '.'));
                }

                descricaoServicos = builderDescricaoItem.ToString();
            }

            if (infoServico != null)
            {
                // The limit is 2000 characters, or 4000 for Conam_2_0. The municipality in
                // CodigoMunicipios sets it to 256, overriding both.
                int qtdDigitosEnviar = 2000;
                if (infoServico.Provedor == Provedor.Conam_2_0)
                    qtdDigitosEnviar = 4000;

                var CodigoMunicipios = 4305108;
                var PossuiExcecao = nfse.Emi_Cod_MunicipioIBGE == CodigoMunicipios;

                if (PossuiExcecao) //essa lógica deve ficar aqui, porém futuramente deve cuidado quando for alterar ela.
                    qtdDigitosEnviar = 256;

                // Infisc_1_1 skips the length check unless the municipality exception applies.
                // When no service info is loaded, no check runs.
                if (infoServico.Provedor != Provedor.Infisc_1_1 || PossuiExcecao)
                {
                    if (descricaoServicos.Length > qtdDigitosEnviar)
                        throw new NFSeCustomException("Não foi possivel gerar a NFSe, pois excedeu o limite de caracteres dos itens. Favor refazer a nota com menos itens.");
                }
            }

            return descricaoServicos;
        }
    }
}
