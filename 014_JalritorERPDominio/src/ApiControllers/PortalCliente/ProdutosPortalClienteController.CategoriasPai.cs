/*
 * Walks up a category hierarchy, reading parent links from either the e-commerce category table or
 * the product group table depending on the chosen origin, and returns the starting code followed
 * by every ancestor code found.
 */
using Jalritor.ERP.Dominio;
using Jalritor.Util.API;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using System.Collections.Generic;
using System.Data.Entity;
using System.Data.Entity.SqlServer;
using System.Linq;
using System.Linq.Expressions;
using System.Web;
using System.Web.Http;

namespace Jalritor.ERP.Dominio.ApiControllers.PortalCliente
{
    public partial class ProdutosPortalClienteController : ApiController
    {
        /// <summary>
        /// For example, if category 5 has parent 3 and 3 has no parent, the result is [5, 3].
        /// </summary>
        public static List<int> RetornaCategoriasPai(DataBaseEntities db, OrigemCategorias? origemCategorias, int codCategoriaPai)
        {
            List<int> categoriasPai = new List<int>();
            List<int> retornoCategoriasPai = new List<int>();
            List<int> categoriaspaiTotal = new List<int>();

            // If the origin matches neither case, the list stays empty and only the starting code
            // is returned.
            if (origemCategorias.GetValueOrDefault() == OrigemCategorias.CadastrarCategorias)
                categoriasPai = db.TAB_EcommerceCategorias.Where(ecc => ecc.Cod == codCategoriaPai).Select(ecc => ecc.CodCategoriaPai ?? 0).ToList();
            else if (origemCategorias.GetValueOrDefault() == OrigemCategorias.UtilizarGrupoProdutos)
                categoriasPai = db.TAB_ProdutosGrupos.Where(pg => pg.Cod == codCategoriaPai).Select(pg => pg.CodGrupoPai ?? 0).ToList();

            // The starting code is added first, so its ancestors always follow it.
            retornoCategoriasPai.Add(codCategoriaPai);

            foreach (int grupoPai in categoriasPai)
            {
                // A null parent becomes 0 in the query above, which ends the recursion here.
                if (grupoPai > 0)
                {
                    categoriaspaiTotal = RetornaCategoriasPai(db, origemCategorias, grupoPai);
                    if (categoriaspaiTotal.Count > 0)
                        foreach (int categoria in categoriaspaiTotal)
                            retornoCategoriasPai.Add(categoria);
                }
            }

            return retornoCategoriasPai;
        }
    }// End Class
 

}// End Namespace
