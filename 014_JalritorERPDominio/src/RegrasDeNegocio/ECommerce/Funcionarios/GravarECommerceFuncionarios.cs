/*
 * Creates or updates the link between an employee and an e-commerce from the flat row model. A
 * positive Cod selects an update of an existing row, and zero or less creates a new one. The
 * entity is filled, validated for the matching operation, then attached as modified or added. It
 * is saved only when persisteEntidade is true. Business-rule errors are rethrown wrapped, keeping
 * the same message.
 */
using System.Data.Entity;
using Jalritor.ERP.Dominio.RegrasDeNegocio.ECommerce.Funcionarios.Entidades;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Util;
using Jalritor.Util.UI.Mensagens.Exception;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.ECommerce.Funcionarios
{
    public class GravarECommerceFuncionarios
    {
        private DataBaseEntities _db;

        public GravarECommerceFuncionarios(DataBaseEntities db = null)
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

        public TAB_ECommerceFuncionarios Gravar(MV_EcommerceFuncionarios mvEcommerceFuncionarios, bool persisteEntidade)
        {
            try
            {
                TAB_ECommerceFuncionarios tabECommerceFuncionarios;
                var tipoValidacao = TipoDeValidacao.Insert;
                // Example: Cod 15 loads link 15 and validates as Update, while Cod 0 builds a new
                // entity and validates as Insert.
                if (mvEcommerceFuncionarios.Cod > 0)
                {
                    tabECommerceFuncionarios = _db.TAB_ECommerceFuncionarios.Find(mvEcommerceFuncionarios.Cod);
                    if (tabECommerceFuncionarios == null)
                        throw new RegraDeNegocioException("Funcionário do e-commerce não encontrado!");

                    tipoValidacao = TipoDeValidacao.Update;
                }
                else
                {
                    tabECommerceFuncionarios = new TAB_ECommerceFuncionarios();
                    // The e-commerce code is set only on insert, so an update keeps the link under
                    // its current e-commerce.
                    tabECommerceFuncionarios.CodECommerce = mvEcommerceFuncionarios.CodECommerce;
                }

                tabECommerceFuncionarios.IntegracaoID = mvEcommerceFuncionarios.IntegracaoID;
                tabECommerceFuncionarios.CodFuncionarios = mvEcommerceFuncionarios.CodFuncionarios;

                tabECommerceFuncionarios.Validar(tipoValidacao, _db);

                // Marking the entity Modified flags every scalar property for the UPDATE, not only
                // the ones that changed.
                if (tipoValidacao == TipoDeValidacao.Update)
                    _db.Entry(tabECommerceFuncionarios).State = EntityState.Modified;
                else
                    _db.TAB_ECommerceFuncionarios.Add(tabECommerceFuncionarios);

                if (persisteEntidade)
                {
                    _db.SaveChanges();
                }

                return tabECommerceFuncionarios;
            }
            catch (RegraDeNegocioException ex)
            {
                // Other exception types pass through unwrapped.
                throw new RegraDeNegocioException(ex.Message, ex);
            }
        }
    }
}
