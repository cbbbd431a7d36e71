/*
 * Changes the status of a product's listing on an e-commerce platform and mirrors the change
 * locally. Alterar builds the platform client from the store's configuration and refuses the
 * change when a MercadoLivre-type store has more than one product-ecommerce row for the product.
 * It then sends the new status for the given integration code, repeats it for each of the row's
 * ads that has an integration code, and finally records the status through GravarProdutos. Nothing
 * is written locally before the platform call, so if that call throws, no later step runs.
 */
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Impostos;
using Jalritor.Util.UI.Mensagens.Exception;
using System;
using System.Linq;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.IntegracaoEcommerces.Produtos
{
    using Integracoes = Jalritor.Integracoes;
    /// <summary>
    /// Class para alterar o status do anúncio do produto
    /// </summary>
    public class AlterarStatusAnuncio
    {
        /// <summary>
        /// Context de acesso ao banco
        /// </summary>
        private DataBaseEntities _db;

        /// <summary>
        /// Construtor que define a conexão com o entity
        /// </summary>
        /// <param name="db">Instancia do entity</param>
        public AlterarStatusAnuncio(DataBaseEntities db = null)
        {
            // A context passed in is shared with every helper built below; otherwise a new one is
            // created for this instance.
            if (db != null)
                _db = db;
            else
                _db = new DataBaseEntities();
        }

        /// <summary>
        /// Alterar o status do produto
        /// </summary>
        public void Alterar(int codECommerce, int codProdutosECommerce, string codigoProdutoIntegracao, string status, int codProdutos)
        {
            var ecommerce = new Integracoes.ECommerces.ECommerces(new ConfiguracaoEcommerce(codECommerce, _db).RetornaConfiguracao());
            var gravarProdutos = new ProdutosECommerce.Produto.GravarProdutos(_db);

            // The store-type condition sits inside the filter, so for non-MercadoLivre stores the
            // count is zero and nothing is thrown; for example, two rows for the same product on a
            // MercadoLivre store give a count of 2 and the change is rejected.
            if (_db.TAB_ProdutosECommerce.Where(x => x.CodECommerce == codECommerce && x.CodProdutos == codProdutos && x.TAB_ECommerce.Tipo == TipoECommerce.MercadoLivre).Count() > 1)
                throw new RegraDeNegocioException("Não é possível alterar o status de um anúncio associado a mais de um produto do ML.");

            ecommerce.AlterarStatusAnuncio(codigoProdutoIntegracao, status);

            // Ads without an integration code are skipped because each one is sent to the platform
            // by that code.
            var produtosEcommerceAnuncios = _db.TAB_ProdutosEcommerceAnuncios.Where(an => an.CodProdutosEcommerce == codProdutosECommerce && !string.IsNullOrEmpty(an.CodProdutoIntegracao) == true).ToList();

            if (produtosEcommerceAnuncios?.Count() > 0)
            {
                foreach (var produtosEcommerceAnuncio in produtosEcommerceAnuncios)
                {
                    new RegrasDeNegocio.IntegracaoEcommerces.Anuncios.AlterarStatusAnuncio(_db).Alterar(codECommerce, produtosEcommerceAnuncio.Cod, produtosEcommerceAnuncio.CodProdutoIntegracao, status);
                }
            }
            // The product row's own status is stored last, after the platform call and all ad
            // updates.
            new ProdutosECommerce.Produto.GravarProdutos(_db).AlterarStatusAnuncioIntegracao(codProdutosECommerce, status);
        }
    }
}
