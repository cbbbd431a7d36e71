/*
 * Builds a deferred query that lists one store's e-commerce categories as MV_EcommerceCategorias
 * rows. A flag in the filter picks one of two sources. One is plain category rows that have no
 * product group. The other is category rows linked to a product group, whose code, parent, level
 * and description are taken from that group instead. The query runs on a context passed in or
 * created here, and it does not execute until the caller enumerates it.
 */
using Jalritor.ERP.Dominio.RegrasDeNegocio.ECommerce.Categorias.Entidades;
using Jalritor.ERP.Dominio.Repositorio;
using System.Linq;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.ECommerce.Categorias
{
    public class ConsultarCategorias
    {
        private DataBaseEntities _db;
        /// <summary>
        /// Passing an existing context lets this query work in the same unit of work as other
        /// operations; null makes a private context.
        /// </summary>
        public ConsultarCategorias(DataBaseEntities db = null)
        {
            if (db != null)
                this._db = db;
            else
                this._db = new DataBaseEntities();
        }

        public IQueryable<MV_EcommerceCategorias> CarregarDados(MV_FiltroECommerceCategorias filtros)
        {
            // filtros is read directly, so it must not be null.
            if (!filtros.ProdutosGruposECommerce)
            {
                return _db.TAB_EcommerceCategorias
                          .Where(ec => ec.CodECommerce == filtros.CodECommerce && ec.CodProdutosGrupos == null)
                          .OrderBy(ec => ec.CodCategoriaPai).ThenBy(ec => ec.Descricao)
                          .Select(ec => new MV_EcommerceCategorias
                          {
                              Cod = ec.Cod,
                              CodCategoriaPai = ec.CodCategoriaPai,
                              CodECommerce = ec.CodECommerce,
                              Nivel = ec.Nivel,
                              NivelPosicao = ec.NivelPosicao,
                              Descricao = ec.Descricao
                          });
            }

            else
            {
                // The inner join drops any category whose group code matches no group. Cod becomes
                // the group code, and a group parent of 0 maps to null, so a root group with
                // CodGrupoPai 0 reports CodCategoriaPai null like a plain root. The ordering still
                // uses the category row's parent and description, not the group's.
                return _db.TAB_EcommerceCategorias
                          .Join(_db.TAB_ProdutosGrupos, ec => ec.CodProdutosGrupos, prodG => prodG.Cod, (ec, prodG) => new { ec, prodG })
                          .Where(x => x.ec.CodECommerce == filtros.CodECommerce && x.ec.CodProdutosGrupos > 0)
                          .OrderBy(x => x.ec.CodCategoriaPai).ThenBy(x => x.ec.Descricao)
                          .Select(x => new MV_EcommerceCategorias
                          {
                              Cod = (x.ec.CodProdutosGrupos ?? 0),
                              CodCategoriaPai = (x.prodG.CodGrupoPai == 0 ? default(int?) : x.prodG.CodGrupoPai),
                              CodECommerce = x.ec.CodECommerce,
                              Nivel = x.prodG.Nivel,
                              NivelPosicao = x.prodG.NivelPosicao,
                              Descricao = x.prodG.Descricao
                          });
            }
        }
    }
}
