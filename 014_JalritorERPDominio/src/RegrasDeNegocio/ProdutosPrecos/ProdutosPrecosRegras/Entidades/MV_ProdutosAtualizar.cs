/*
 * Holds the view models for price-update rules: filter criteria, per-product update data, and a
 * rule with its association lists. GravarProdutosPrecosRegras reads MV_ProdutosPrecosRegras,
 * copies its scalar fields into a TAB_ProdutosPrecosRegras entity and saves each association list
 * with its own saver. The Descricao* properties on the rule flatten those lists into display text.
 * For those properties to work, the lists they read must be set, even if empty.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using Jalritor.Util.UI.Mensagens;
using Jalritor.Util.UI.Mensagens.Exception;
using System.ComponentModel.DataAnnotations;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Impostos.Entidades;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.ProdutosPrecos.ProdutosPrecosRegras.Entidades
{
    public class MV_ProdutosAtualizar
    {
        public int CodProdutos { get; set; }
        public int CodEmpresas { get; set; }
        public List<int> CodProdutosPrecosTipos { get; set; }
        public int CodProdutosGrupos{ get; set; }
        public int CodProdutosMarcas{ get; set; }
        public int? CodProdutosCategoria { get; set; }
        public string GrupoSimilaridade { get; set; }
        public int TipoEstoque { get; set; }
    }

    /// <summary>
    /// Association between a price rule and a company.
    /// </summary>
    public class MV_ProdutosPrecosRegrasEmpresas
    {
        public int Cod { get; set; }
        public int CodProdutosPrecoRegras { get; set; }
        public int CodEmpresas { get; set; }
        public string Descricao { get; set; }

        /// <summary>
        /// GravarProdutosPrecosRegras sets this to the rule entity before saving the association,
        /// so the link exists even when the rule is new and has no Cod yet.
        /// </summary>
        internal TAB_ProdutosPrecosRegras TAB_ProdutosPrecosRegras { get; set; }
    }

    /// <summary>
    /// Every list here is a set of allowed values for one criterion, and the scalars narrow the
    /// search further.
    /// </summary>
    [Serializable]
    public class Filtros
    {
        public int? Cod { get; set; }
        public bool CadastroProduto { get; set; }
        public string DescricaoProduto { get; set; }
        public List<int> CodCategorias { get; set; }
        public List<int> CodEmpresas { get; set; }
        public List<string> GrupoSimilaridade { get; set; }
        public List<int> CodProdutos { get; set; }
        public List<int> CodProdutosGrupos { get; set; }
        public List<int> CodMarcas { get; set; }
        public List<int> CodProdutosPrecosTipos { get; set; }
        public int CodTipoEstoque { get; set; }
    }

    public class MV_ProdutosPrecosRegras
    {
        public int Cod { get; set; }
        public int CodTiposEstoque { get; set; }
        /// <summary>
        /// Nullable, and copied into the entity's CodProdutosPrecosTipos, not into a field with the
        /// same name.
        /// </summary>
        public int? CodProdutosPrecosTiposOrigem { get; set; }
        public int CodProdutosPrecosTiposAtualizar { get; set; }
        public TipoValorBaseOrigem TipoValorBaseOrigem { get; set; }
        public decimal? PercentualICMS { get; set; }
        public decimal? PercentualComissao { get; set; }
        public decimal? PercentualDespesasAdministrativas { get; set; }
        public decimal? PercentualFrete { get; set; }
        public decimal? PercentualPisCofins { get; set; }
        public decimal? PercentualMargem { get; set; }
        public bool AtualizarPrecoComBaseComponentesProduto { get; set; }
        public List<MV_ProdutosPrecosRegrasCategorias> ProdutosPrecosRegrasCategorias {get; set;}
        public List<MV_ProdutosPrecosRegrasEmpresas> ProdutosPrecosRegrasEmpresas {get; set;}
        public List<MV_ProdutosPrecosRegrasGrupoSimilaridade> ProdutosPrecosRegrasGrupoSimilaridade { get; set; }
        public List<MV_ProdutosPrecosRegrasProdutos> ProdutosPrecosRegrasProdutos {get; set;}
        public List<MV_ProdutosPrecosRegrasGrupos> ProdutosPrecosRegrasGrupos {get; set;}
        public List<MV_ProdutosPrecosRegrasMarcas> ProdutosPrecosRegrasMarcas {get; set;}
        public List<MV_ProdutosPrecosRegrasPrecosTipos> ProdutosPrecosRegrasPrecosTipos {get; set;}
        public string DescricaoProdutosPrecosTiposAtualizar { get; set; }

        /// <summary>
        /// Any() throws ArgumentNullException when ProdutosPrecosRegrasEmpresas is null, so the
        /// list must be set before this is read. Each entry ends in a newline before the comma is
        /// added, so companies (1, "A") and (2, "B") give "1 - A\n,2 - B\n".
        /// </summary>
        public string DescricaoEmpresas
        {
            get
            {
                return ProdutosPrecosRegrasEmpresas.Any() ?
                    string.Join(",", ProdutosPrecosRegrasEmpresas.Select(e => String.Format("{0} - {1}", e.CodEmpresas, e.Descricao) + Environment.NewLine))
                    : string.Empty;
            }
        }

        /// <summary>
        /// Unlike the other descriptions, entries carry no newline: price types (1, "A") and (2,
        /// "B") give "1 - A,2 - B". An empty list gives an empty string, and a null list throws.
        /// </summary>
        public string DescricaoTabelasPrecos
        {
            get
            {
                return ProdutosPrecosRegrasPrecosTipos.Any() ?
                    string.Join(",", ProdutosPrecosRegrasPrecosTipos.Select(p => String.Format("{0} - {1}", p.CodPrecosTipos, p.Descricao)))
                    : string.Empty;
            }
        }

        /// <summary>
        /// Same format as DescricaoEmpresas, with a newline ending each "code - description" entry
        /// before the comma, and the same need for a non-null list.
        /// </summary>
        public string DescricaoGrupos
        {
            get
            {
                return ProdutosPrecosRegrasGrupos.Any() ?
                    string.Join(",", ProdutosPrecosRegrasGrupos.Select(g => String.Format("{0} - {1}", g.CodGrupos, g.Descricao) + Environment.NewLine))
                    : string.Empty;
            }
        }

        /// <summary>
        /// Same format as DescricaoEmpresas: "code - description" plus newline per product, joined
        /// by commas.
        /// </summary>
        public string DescricaoProdutos
        {
            get
            {
                return ProdutosPrecosRegrasProdutos.Any() ?
                    string.Join(",", ProdutosPrecosRegrasProdutos.Select(p => String.Format("{0} - {1}", p.CodProdutos, p.Descricao) + Environment.NewLine))
                    : string.Empty;
            }
        }
    }
}
