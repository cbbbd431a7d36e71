/*
 * Deletes an employee link from an e-commerce, either by code or from an entity already loaded.
 * The delete validation runs first, and the change is saved only when asked, so the removal can
 * join a larger unit of work on a shared context.
 */
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Util;
using Jalritor.Util.UI.Mensagens.Exception;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.ECommerce.Funcionarios
{
    public class ExcluirECommerceFuncionarios
    {
        private DataBaseEntities _db;

        public ExcluirECommerceFuncionarios(DataBaseEntities db = null)
        {
            if (db != null)
            {
                _db = db;
            }
            else
            {
                _db = new DataBaseEntities();
            }
        }

        /// <summary>
        /// Find checks the entities this context already tracks before it queries. A missing code
        /// yields null, which the other overload turns into a business-rule error.
        /// </summary>
        public void Excluir(int codECommerceFuncionarios, bool persisteEntidade = true)
        {
            var tabECommerceFuncionarios = _db.TAB_ECommerceFuncionarios.Find(codECommerceFuncionarios);
            Excluir(tabECommerceFuncionarios, persisteEntidade);
        }

        public void Excluir(TAB_ECommerceFuncionarios tabECommerceFuncionarios, bool persisteEntidade)
        {
            if (tabECommerceFuncionarios == null)
                throw new RegraDeNegocioException("Funcionário do e-commerce não encontrado para ser excluído.");

            // Delete validation happens before the entity is marked for removal.
            tabECommerceFuncionarios.Validar(TipoDeValidacao.Delete, _db);

            _db.TAB_ECommerceFuncionarios.Remove(tabECommerceFuncionarios);

            // With false, the entity is only marked Deleted in the context, and a later
            // SaveChanges by the caller performs the delete.
            if (persisteEntidade)
            {
                _db.SaveChanges();
            }
        }
    }
}
