/*
 * Deletes one company-portal link by key. It loads the row, runs the row's own exclusion
 * validation and then marks it removed. Saving can be put off, so the removal can commit together
 * with other changes on a shared context.
 */
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Util.UI.Mensagens.Exception;
using System.Collections.Generic;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.ECommerce.EmpresasEstoquePortal
{
    public class ExcluirEmpresasEstoquePortal
    {
        private DataBaseEntities _db;

        public ExcluirEmpresasEstoquePortal(DataBaseEntities db = null)
        {
            if (db != null)
                this._db = db;
            else
                this._db = new DataBaseEntities();
        }

        public void Excluir(int cod, bool persisteEntidade)
        {
            TAB_ECommerceEmpresasEstoquePortal empresaExcluir = _db.TAB_ECommerceEmpresasEstoquePortal.Find(cod);

            // A missing key raises a business-rule exception before anything is marked for
            // removal.
            if (empresaExcluir == null)
                throw new RegraDeNegocioException("Empresa não foi encontrada para realizar a exclusão.");

            // Validation runs before Remove, so a rule that rejects the deletion stops it while
            // the row is still unchanged in the context.
            empresaExcluir.Validar(Util.TipoDeValidacao.ValidarExclusao, _db);

            _db.TAB_ECommerceEmpresasEstoquePortal.Remove(empresaExcluir);

            if (persisteEntidade)
                _db.SaveChanges();
        }
    }
}
