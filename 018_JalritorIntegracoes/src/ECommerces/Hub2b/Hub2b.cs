/*
 * Entry point for a Hub2b store. It fixes the configuration's web service address and hands each
 * request to the Metodos classes, passing them the same configuration. Product integration runs in
 * two steps: the product first, then its variants only once the product has a remote code.
 */
using Jalritor.Integracoes.ECommerces.Entidades;
using Jalritor.Integracoes.ECommerces.Hub2b.Metodos;
using System;
using System.Linq;

namespace Jalritor.Integracoes.ECommerces.Hub2b
{
    internal class Hub2b
    {

        private ECommerceConfiguracao _eCommerceConfiguracao;

        public Hub2b(ECommerceConfiguracao eCommerceConfiguracao)
        {
            this._eCommerceConfiguracao = eCommerceConfiguracao;
            // WebService is overwritten with the fixed Hub2b address, whatever was configured
            // before.
            this._eCommerceConfiguracao.WebService = "https://rest.hub2b.com.br/";
        }

        public ECommerceConfiguracao GeraTokenAcesso()
        {
            // Tokens are handled only when the address equals the fixed one. With neither an
            // access nor a refresh token, Gerar is called. If either one is present, Atualizar is
            // called instead.
            if (this._eCommerceConfiguracao.WebService.Equals("https://rest.hub2b.com.br/"))
            {
                if (string.IsNullOrEmpty(this._eCommerceConfiguracao.AccessTokenHub2b) && string.IsNullOrEmpty(this._eCommerceConfiguracao.RefreshTokenHub2b))
                    new Acesso(this._eCommerceConfiguracao).Gerar();
                else
                    new Acesso(this._eCommerceConfiguracao).Atualizar();
            }

            // Returns the configuration object this class works with, after any Acesso call.
            return this._eCommerceConfiguracao;
        }

        public Entidades.Produto IntegrarProduto(Entidades.Produto produto)
        {
            produto = new Metodos.Produto(this._eCommerceConfiguracao).Integrar(produto);
            // Variants are sent only when the product now has a non-blank remote code and at least
            // one variant.
            if (!(string.IsNullOrWhiteSpace(produto.CodigoProdutoIntegracao) || produto.Variantes.Count <= 0))
                new ProdutosVariantes(this._eCommerceConfiguracao).Integrar(produto);

            return produto;
        }

        public ProdutoIntegradoRetorno RetornaProdutos(ProdutoIntegradoFiltros produtoIntegradoFiltros)
        {
            // SKU is required; with a blank SKU the search is refused with an exception before any
            // request.
            if (string.IsNullOrWhiteSpace(produtoIntegradoFiltros.SKU))
                throw new System.Exception("Para pesquisar os produtos na sua loja Hub2b é obrigatório informar o SKU do produto");

            ProdutoIntegradoRetorno produtoIntegradoRetorno = new ProdutoIntegradoRetorno();
            produtoIntegradoRetorno = new Metodos.Produto(this._eCommerceConfiguracao).RetornaProdutos(produtoIntegradoFiltros);

            // Paging values are copied from the filters onto the result.
            produtoIntegradoRetorno.Pagina = produtoIntegradoFiltros.PaginaCorrente;
            produtoIntegradoRetorno.RegistrosPorPagina = produtoIntegradoFiltros.RegistrosPorPagina;

            return produtoIntegradoRetorno;
        }

        public PedidoRetorno RetornaPedidos(PedidoFiltros pedidoFiltros)
        {
            return new Metodos.Pedido(this._eCommerceConfiguracao).RetornaPedidos(pedidoFiltros);
        }

        public Entidades.Pedido RetornaPedido(PedidoFiltros filtros)
        {
            return new Metodos.Pedido(this._eCommerceConfiguracao).RetornaPedido(filtros);
        }
    }
}
