/*
 * Bundles the inputs for applying product price rules: one rule or a list of rules, the products
 * and price types to update, update configuration and flags, plus company and CodNotas codes.
 */
using System.Collections.Generic;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.ProdutosPrecos.ProdutosPrecosRegras.Entidades
{
    public class Parametros
    {
        public MV_ProdutosPrecosRegras Regra { get; set; }
        public int CodProdutos { get; set; }
        public int CodProdutosPrecosTiposAtualizar { get; set; }
        public ConfiguracaoAtualizarPrecosAutomaticamente ConfiguracaoAtualizarPrecos { get; set; }
        public Repositorio.ModelERP.TipoGeracaoPrecoVenda TipoGeracaoPrecoVenda { get; set; }
        public bool UtilizarComposicaoPrecoVenda { get; set; }
        public bool RetornarRegra { get; set; }
        public List<MV_ProdutosPrecosRegras> Regras { get; set; }

        /// <summary>
        /// Set with no default, so it reads false unless a caller turns it on.
        /// </summary>
        public bool AtualizarPrecoComBaseComponentesProduto { get; set; }

        /// <summary>
        /// Holds several products to update, kept apart from the single CodProdutos above.
        /// </summary>
        public List<MV_ProdutosAtualizar> Produtos { get; set; }

        public int CodEmpresas { get; set; }
        public int CodNotas { get; set; }

        /// <summary>
        /// A separate price-type code from CodProdutosPrecosTiposAtualizar, so the two can be set
        /// independently.
        /// </summary>
        public int CodProdutosPrecosTiposAtualizarManual { get; set; }
    }
}
