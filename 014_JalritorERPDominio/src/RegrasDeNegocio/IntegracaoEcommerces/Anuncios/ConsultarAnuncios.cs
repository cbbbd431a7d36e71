/*
 * Builds a deferred query that lists one e-commerce product's ads as view models, optionally
 * filtered by a search text and sorted by a chosen column. CarregaDados projects the rows, adds
 * the search predicate, then applies the ordering, and returns the IQueryable without running it,
 * so the caller can page it or load it.
 */
using System.Linq;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.RegrasDeNegocio.ProdutosECommerce.Anuncios.Entidades;
using LinqKit;
using System.Web.UI.WebControls;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.IntegracaoEcommerces.Anuncios
{
    public class ConsultarAnuncios
    {
        private DataBaseEntities _db;
        public ConsultarAnuncios(DataBaseEntities db = null)
        {
            if (db != null)
                _db = db;
            else
                _db = new DataBaseEntities();
        }

        /// <summary>
        /// ordem is a property name; any value other than the three handled below, including the
        /// empty default, sorts by Cod.
        /// </summary>
        public IQueryable<MV_ProdutosEcommerceAnuncios> CarregaDados(int codProdutosEcommerce, string ordem = "", SortDirection direcaoOrdem = SortDirection.Ascending, string pesquisa = "")
        {
            var regraConsulta = _db.TAB_ProdutosEcommerceAnuncios.Where(item => item.CodProdutosEcommerce == codProdutosEcommerce).Select(item => new MV_ProdutosEcommerceAnuncios()
            {
                Cod = item.Cod,
                CodProdutoIntegracao = item.CodProdutoIntegracao,
                CodProdutosEcommerce = item.CodProdutosEcommerce,
                Descricao = item.Descricao,
                TipoAnuncioIntegracao = item.TipoAnuncioIntegracao,
                Preco = item.Preco,
                StatusAnuncioIntegracao = item.StatusAnuncioIntegracao,
                Excluir = item.Excluir
            });

            if (!string.IsNullOrWhiteSpace(pesquisa))
            {
                // Starting from True and And-ing the first term leaves only that term, so a row
                // matches when its code text, description or type contains pesquisa; for example
                // "12" matches Cod 312 or a description containing "12".
                var predicate = PredicateBuilder.True<MV_ProdutosEcommerceAnuncios>();
                predicate = predicate.And(x => x.Cod.ToString().Contains(pesquisa));
                predicate = predicate.Or(x => x.Descricao.Contains(pesquisa));
                predicate = predicate.Or(x => x.TipoAnuncioIntegracao.Contains(pesquisa));
                // AsExpandable lets LinqKit expand the combined expression so Entity Framework can
                // translate it to SQL.
                regraConsulta = regraConsulta.AsExpandable().Where(predicate);
            }

            switch (ordem)
            {
                case "Descricao":
                    regraConsulta = direcaoOrdem == SortDirection.Ascending ? regraConsulta.OrderBy(x => x.Descricao) : regraConsulta.OrderByDescending(x => x.Descricao);
                    break;
                case "Preco":
                    regraConsulta = direcaoOrdem == SortDirection.Ascending ? regraConsulta.OrderBy(x => x.Preco) : regraConsulta.OrderByDescending(x => x.Preco);
                    break;
                case "TipoAnuncioIntegracao":
                    regraConsulta = direcaoOrdem == SortDirection.Ascending ? regraConsulta.OrderBy(x => x.TipoAnuncioIntegracao) : regraConsulta.OrderByDescending(x => x.TipoAnuncioIntegracao);
                    break;

                default:
                    regraConsulta = direcaoOrdem == SortDirection.Ascending ? regraConsulta.OrderBy(x => x.Cod) : regraConsulta.OrderByDescending(x => x.Cod);
                    break;

            }


            return regraConsulta;

        }
    }
}
