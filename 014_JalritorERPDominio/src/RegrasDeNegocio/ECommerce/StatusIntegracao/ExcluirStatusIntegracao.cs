/*
 * Deletes one e-commerce integration-status row by key. It loads the row, throws a
 * RegraDeNegocioException when none exists, runs the entity's exclusion validation and then
 * removes it. Passing in a shared DataBaseEntities lets the removal join a larger unit of work.
 */
using System.Collections.Generic;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Util;
using Jalritor.Util.UI.Mensagens.Exception;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.ECommerce.StatusIntegracao
{
    public class ExcluirStatusIntegracao
    {
        private DataBaseEntities _db;

        public ExcluirStatusIntegracao(DataBaseEntities db = null)
        {
            if (db != null)
                _db = db;
            else
                _db = new DataBaseEntities();
        }

        public void Excluir(int cod, bool persisteEntidade)
        {
            TAB_EcommerceStatusIntegracao tabEcommerceStatusIntegracao = _db.TAB_EcommerceStatusIntegracao.Find(cod);

            if (tabEcommerceStatusIntegracao == null)
                throw new RegraDeNegocioException("Status de integração do E-Commerce não foi encontrada para realizar a exclusão.");

            tabEcommerceStatusIntegracao.Validar(TipoDeValidacao.Exclusao, _db);

            _db.TAB_EcommerceStatusIntegracao.Remove(tabEcommerceStatusIntegracao);

            // With false, the Remove stays pending in the context until some caller runs
            // SaveChanges on it.
            if (persisteEntidade)
                _db.SaveChanges();
        }
    }
}
