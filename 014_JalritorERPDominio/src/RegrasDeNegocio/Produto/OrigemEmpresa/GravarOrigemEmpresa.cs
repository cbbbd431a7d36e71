/*
 * Inserts or updates a product origin per company record from an OrigemEmpresa input. The Edit
 * flag decides between loading the existing row and creating a new one. The three fields are
 * copied, the entity is validated for the right case, and it is then attached to the context. The
 * change can be saved at once or left pending.
 */
#region .

using System.Data;
using System.Data.Entity;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Produto.OrigemEmpresa.Entidades;
using Jalritor.Util.UI.Mensagens.Exception;
using Jalritor.Impostos;
using Jalritor.Util;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;

#endregion

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Produto.OrigemEmpresa
{
    public class GravarOrigemEmpresa
    {
        private DataBaseEntities db;

        #region .

        public GravarOrigemEmpresa(DataBaseEntities db = null)
        {
            if (db == null)
                this.db = new DataBaseEntities();
            else
                this.db = db;
        }

        #endregion

        #region .

        /// <summary>
        /// With persisteEntidade false, the change stays pending in the context, so the caller can
        /// save it together with other work on the same context.
        /// </summary>
        public TAB_ProdutosOrigemEmpresa Gravar(Entidades.OrigemEmpresa origemEmpresa, bool persisteEntidade)
        {
            try
            {
                // Fresh entity for inserts; an edit replaces it with the stored row.
                var origemOld = new TAB_ProdutosOrigemEmpresa();
                var validaModel = TipoDeValidacao.ModeloNovo;

                if (origemEmpresa.Edit)
                {
                    origemOld = db.TAB_ProdutosOrigemEmpresa.Find(origemEmpresa.Cod);
                    if (origemOld == null)
                        throw new RegraDeNegocioException("Origem do produto não foi encontrado, não foi possível realizar a atualização.");
                    // Marks the validation as an edit, so rules that differ between new and
                    // changed rows apply.
                    validaModel = TipoDeValidacao.ModeloEditado;
                }

                // The same three fields are copied on both paths, so an edit can also move the
                // record to another product or company.
                origemOld.CodProdutos = origemEmpresa.CodProdutos;
                origemOld.CodEmpresas = origemEmpresa.CodEmpresas;
                origemOld.Origem = origemEmpresa.Origem;

                // Runs after copying, so it checks the incoming values, not the stored ones.
                origemOld.Validar(validaModel, db);

                // An edit marks the whole entity Modified, so every mapped column is written. An
                // insert adds the row to the set.
                if (origemEmpresa.Edit)
                    db.Entry(origemOld).State = EntityState.Modified;
                else
                    db.TAB_ProdutosOrigemEmpresa.Add(origemOld);

                if (persisteEntidade)
                    db.SaveChanges();

                return origemOld;
            }
            catch (RegraDeNegocioException ex)
            {
                // Rethrows with the same message and keeps the original as the inner exception.
                // Other exception types pass through unchanged.
                throw new RegraDeNegocioException(ex.Message, ex);
            }
        }
        #endregion
    }
}
