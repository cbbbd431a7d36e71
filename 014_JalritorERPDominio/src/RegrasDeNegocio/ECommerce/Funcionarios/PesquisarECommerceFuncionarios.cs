/*
 * Loads one e-commerce employee link by its code, throwing a business-rule error instead of
 * returning null when none exists.
 */
using Jalritor.ERP.Dominio.RegrasDeNegocio.ECommerce.Funcionarios.Entidades;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Util;
using Jalritor.Util.UI.Mensagens.Exception;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.ECommerce.Funcionarios
{
    public class PesquisarECommerceFuncionarios
    {
        private DataBaseEntities _db;

        public PesquisarECommerceFuncionarios(DataBaseEntities db = null)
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

        public TAB_ECommerceFuncionarios Pesquisar(int cod)
        {
            // Find returns an entity this context already tracks without a query, so a shared
            // context yields the same instance it holds.
            var tabECommerceFuncionarios = _db.TAB_ECommerceFuncionarios.Find(cod);
            if (tabECommerceFuncionarios == null)
                throw new RegraDeNegocioException("Funcionário do e-commerce não encontrado!");

            return tabECommerceFuncionarios;
        }
    }
}
