/*
 * Inserts or updates an e-commerce category from a view model by copying its fields onto a new or
 * loaded entity. The entity is then validated for the matching operation and marked as added or
 * modified in the context. Saving happens only when requested. A new category is then saved twice
 * so that its level can be adjusted after the first save. Business-rule errors are rethrown as a
 * new exception with the same message, wrapping the original.
 */
namespace Jalritor.ERP.Dominio.RegrasDeNegocio.ECommerce.Categorias
{
    using System.Data.Entity;
    using Jalritor.ERP.Dominio.Repositorio;
    using Jalritor.ERP.Dominio.Repositorio.ModelERP;
    using Jalritor.Util;
    using Jalritor.Util.UI.Mensagens.Exception;

    public class GravarCategorias
    {
        private DataBaseEntities _db;

        public GravarCategorias(DataBaseEntities db = null)
        {
            if (db != null)
                _db = db;
            else
                _db = new DataBaseEntities();
        }

        public TAB_EcommerceCategorias Gravar(Entidades.MV_EcommerceCategorias mvEcommerceCategoria, TAB_ECommerce eCommerce, bool persisteEntidade, bool gravarGrupos)
        {
            try
            {
                // A new entity and Insert validation are the defaults; editing replaces both with
                // the stored row and Update.
                TAB_EcommerceCategorias eEcommerceCategorias = new TAB_EcommerceCategorias();
                TipoDeValidacao tipoDeValidacao = TipoDeValidacao.Insert;

                if (eCommerce != null)
                    eEcommerceCategorias.TAB_ECommerce = eCommerce;

                if (mvEcommerceCategoria.Editar)
                {
                    eEcommerceCategorias = _db.TAB_EcommerceCategorias.Find(mvEcommerceCategoria.Cod);

                    if (eEcommerceCategorias == null)
                        throw new RegraDeNegocioException("Categoria não foi encontrada para realizar a atualização.");

                    tipoDeValidacao = TipoDeValidacao.Update;
                }

                eEcommerceCategorias.CodCategoriaPai = mvEcommerceCategoria.CodCategoriaPai;
                eEcommerceCategorias.Descricao = mvEcommerceCategoria.Descricao;

                // When grupos are to be recorded, the category's own code from the view model is
                // copied into CodProdutosGrupos.
                if (gravarGrupos)
                    eEcommerceCategorias.CodProdutosGrupos = mvEcommerceCategoria.Cod;

                eEcommerceCategorias.CodECommerce = mvEcommerceCategoria.CodECommerce;

                eEcommerceCategorias.Validar(tipoDeValidacao, _db);

                // Editing marks the row as modified so that all of its properties are written on
                // save; a new row is added instead.
                if (mvEcommerceCategoria.Editar)
                    _db.Entry(eEcommerceCategorias).State = EntityState.Modified;
                else
                    _db.TAB_EcommerceCategorias.Add(eEcommerceCategorias);

                if (persisteEntidade)
                {
                    _db.SaveChanges();

                    // AjustaNivel runs only after the first insert save has completed, and its
                    // changes need a second SaveChanges.
                    if (!mvEcommerceCategoria.Editar)
                    {
                        eEcommerceCategorias.AjustaNivel();
                        _db.SaveChanges();
                    }
                }

                return eEcommerceCategorias;
            }
            catch (RegraDeNegocioException ex)
            {
                throw new RegraDeNegocioException(ex.Message, ex);
            }
        }
    }
}
