/*
 * Builds a query without running it. The query joins TAB_ECommerceProdutosPrecosTipos to
 * TAB_ProdutosPrecosTipos for one e-commerce code and projects each pair into
 * MV_EcommerceProdutosPrecosTipos, carrying the joined row's Descricao. An optional filter on
 * CodProdutosPrecosTipos and an ordering are appended. The IQueryable is returned for the caller
 * to refine or enumerate, which must happen while _db is still usable.
 */
using LinqKit;
using Jalritor.ERP.Dominio.RegrasDeNegocio.ECommerce.ProdutosPrecosTipos.Entidades;
using Jalritor.ERP.Dominio.Repositorio;
using System.Data.Entity;
using System.Linq;
using System.Web.UI.WebControls;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.ECommerce.ProdutosPrecosTipos
{
    public class ConsultarECommerceProdutosPrecosTipos
    {
        private DataBaseEntities _db;

        public ConsultarECommerceProdutosPrecosTipos(DataBaseEntities db = null)
        {
            if (db != null) _db = db;
            else _db = new DataBaseEntities();
        }

        public IQueryable<MV_EcommerceProdutosPrecosTipos> CarregarDados(int codEcommerce, string ordem = "", SortDirection direcaoOrdem = SortDirection.Descending, int codProdutosPrecosTipos = 0)
        {
            // This is an inner join, so a link row whose CodProdutosPrecosTipos has no match in
            // TAB_ProdutosPrecosTipos is left out of the result.
            var produtosPrecosTIpos = from et in _db.TAB_ECommerceProdutosPrecosTipos
                                      join pt in _db.TAB_ProdutosPrecosTipos
                                      on et.CodProdutosPrecosTipos equals pt.Cod
                                      where et.CodECommerce == codEcommerce
                                      select new MV_EcommerceProdutosPrecosTipos
                                      {
                                          Cod = et.Cod,
                                          CodECommerce = et.CodECommerce,
                                          IntegracaoID = et.IntegracaoID,
                                          CodProdutosPrecosTipos = et.CodProdutosPrecosTipos,
                                          ProdutosPrecosTipos = pt.Descricao
                                      };

            // The predicate starts as always true, so a codProdutosPrecosTipos of 0 or below adds
            // no condition. A value of 7 keeps only rows whose CodProdutosPrecosTipos is 7.
            var _filtros = PredicateBuilder.True<MV_EcommerceProdutosPrecosTipos>();
            if (codProdutosPrecosTipos > 0)
                _filtros = _filtros.And(x => x.CodProdutosPrecosTipos == codProdutosPrecosTipos);

            // AsExpandable lets Entity Framework translate the LinqKit-built predicate into SQL.
            produtosPrecosTIpos = produtosPrecosTIpos.AsExpandable().Where(_filtros);
            // For the two named columns, any direction other than Ascending sorts descending. Any
            // other ordem, including the default empty string, sorts by CodProdutosPrecosTipos
            // descending and ignores direcaoOrdem.
            switch (ordem)
            {
                case "ProdutosPrecosTipos":
                    if (direcaoOrdem == SortDirection.Ascending)
                        produtosPrecosTIpos = produtosPrecosTIpos.OrderBy(x => x.ProdutosPrecosTipos);
                    else
                        produtosPrecosTIpos = produtosPrecosTIpos.OrderByDescending(x => x.ProdutosPrecosTipos);
                    break;
                case "IntegracaoID":
                    if (direcaoOrdem == SortDirection.Ascending)
                        produtosPrecosTIpos = produtosPrecosTIpos.OrderBy(x => x.IntegracaoID);
                    else
                        produtosPrecosTIpos = produtosPrecosTIpos.OrderByDescending(x => x.IntegracaoID);
                    break;
                default:
                    produtosPrecosTIpos = produtosPrecosTIpos.OrderByDescending(x => x.CodProdutosPrecosTipos).ThenBy(x => x.CodProdutosPrecosTipos);
                    break;
            }
            return produtosPrecosTIpos;
        }

    }
}
