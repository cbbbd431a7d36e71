using LinqKit;
using Jalritor.ERP.Dominio.RegrasDeNegocio.IntegracaoEcommerces.Produtos.Entidades;
using Jalritor.ERP.Dominio.Repositorio;
using System.Collections.Generic;
using System.Linq;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.IntegracaoEcommerces.Produtos
{
    /// <summary>
    /// Consulta os produtos de catálogos que poderão ser integrados
    /// </summary>
    public class ConsultaProdutosCatalogosIntegrar
    {
        /// <summary>
        ///   Instancia do entity
        /// </summary>
        private DataBaseEntities _db;

        /// <summary>
        ///   Código do eCommerce que será efetuada a consulta
        /// </summary>
        private int _codEcommerce;

        /// <summary>
        /// Construtor
        /// </summary>
        /// <param name="codEcommerce"> Código do eCommerce que será efetuada a consulta </param>
        public ConsultaProdutosCatalogosIntegrar(int codEcommerce, DataBaseEntities db = null)
        {
            this._codEcommerce = codEcommerce;
            if (db != null)
                this._db = db;
            else
                this._db = new DataBaseEntities();
        }

        /// <summary>
        /// Consulta os produtos de catálogos integrar conforme código do produto e código de variação do produto--> opcional.
        /// </summary>
        /// <param name="filtros"></param>
        /// <returns> Lista de anúncios integrar para o marketplace</returns>
        public List<MV_ProdutosCatalogosIntegrar> CarregarDados(List<FiltrosProdutosIntegrar> filtros)
        {
            // Only catalog rows of products linked to this ecommerce are considered.
            var result = from cat in _db.TAB_ProdutosECommerceCatalogos
                         join prodEc in _db.TAB_ProdutosECommerce on cat.CodProdutosECommerce equals prodEc.Cod
                         where prodEc.CodECommerce == this._codEcommerce
                         select new
                         {
                             cat,
                             prodEc

                         };

            var result2 = result.Select(q => new MV_ProdutosCatalogosIntegrar()
            {
                CodProdutos = q.prodEc.CodProdutos,
                CodigoCatalogoIntegracao = q.cat.CodigoCatalogoIntegracao,
                CodProdutosGradeTipo = q.cat.CodProdutosGradeTipo
            });

            // Starts from false so each filter can be OR-ed in; with an empty filter list nothing
            // matches and an empty list is returned.
            var predicate = LinqKit.PredicateBuilder.False<MV_ProdutosCatalogosIntegrar>();

            // Each iteration has its own loop variable, so every lambda keeps its own filter's
            // values.
            foreach (FiltrosProdutosIntegrar produtoIntegrarFiltro in filtros)
            {
                // A variation code of 0 takes every catalog row of the product; any other value
                // limits it to that variation.
                if (produtoIntegrarFiltro.CodProdutoGradeTipo == 0)
                    predicate = predicate.Or(x => x.CodProdutos == produtoIntegrarFiltro.Cod);
                else
                    predicate = predicate.Or(x => x.CodProdutos == produtoIntegrarFiltro.Cod && x.CodProdutosGradeTipo == produtoIntegrarFiltro.CodProdutoGradeTipo);
            }

            // AsExpandable lets LinqKit expand the composed predicate so Entity Framework can
            // translate it to SQL.
            result2 = result2.AsExpandable().Where(predicate);

            // The query runs against the database only here.
            return result2.ToList();
        }


    }
}
