/*
 * Inserts or updates a company-portal link from its view model. Editar picks the path: false
 * builds a new entity, and true loads the row with the given Cod and switches to the alteration
 * rules. The flags are then copied, the entity is validated against the context, and it is either
 * added or marked modified. SaveChanges runs only when persisteEntidade is true, so a caller can
 * save this row together with the store record.
 */
using Jalritor.ERP.Dominio.RegrasDeNegocio.ECommerce.EmpresasEstoquePortal.Entidades;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Util.UI.Mensagens.Exception;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.ECommerce.EmpresasEstoquePortal
{
    public class GravarEmpresasEstoquePortal
    {
        private DataBaseEntities _db;

        public GravarEmpresasEstoquePortal(DataBaseEntities db = null)
        {
            if (db != null)
                this._db = db;
            else
                this._db = new DataBaseEntities();
        }

        public TAB_ECommerceEmpresasEstoquePortal Gravar(MV_EcommerceEmpresasEstoquePortal mvEcommerceEmpresasEstoquePortal, TAB_ECommerce eCommerce, bool persisteEntidade)
        {
            try
            {
                TAB_ECommerceEmpresasEstoquePortal empresaGravar = new TAB_ECommerceEmpresasEstoquePortal();
                Util.TipoDeValidacao tipoDeValidacao = Util.TipoDeValidacao.ValidarCadastro;

                // On the edit path empresaGravar is replaced by the loaded row below, so the store
                // given here applies only to new rows.
                if (eCommerce != null)
                    empresaGravar.TAB_ECommerce = eCommerce;

                if (mvEcommerceEmpresasEstoquePortal.Editar)
                {
                    empresaGravar = _db.TAB_ECommerceEmpresasEstoquePortal.Find(mvEcommerceEmpresasEstoquePortal.Cod);

                    if (empresaGravar == null)
                        throw new RegraDeNegocioException("Empresa não foi encontrada para realizar a atualização.");

                    tipoDeValidacao = Util.TipoDeValidacao.ValidarAlteracao;
                }

                // Only CodEmpresas and the five flags are written; the view model's Cod and
                // DescricaoEmpresas are not copied.
                empresaGravar.CodEmpresas = mvEcommerceEmpresasEstoquePortal.CodEmpresas;
                empresaGravar.IntegrarEstoque = mvEcommerceEmpresasEstoquePortal.IntegrarEstoque;
                empresaGravar.IntegrarPedidos = mvEcommerceEmpresasEstoquePortal.IntegrarPedidos;
                empresaGravar.IntegrarFinanceiro = mvEcommerceEmpresasEstoquePortal.IntegrarFinanceiro;
                empresaGravar.IntegrarSaldoGraos = mvEcommerceEmpresasEstoquePortal.IntegrarSaldoGraos;
                empresaGravar.IntegrarInformeRendimentos = mvEcommerceEmpresasEstoquePortal.IntegrarInformeRendimentos;

                empresaGravar.Validar(tipoDeValidacao, _db);

                // Setting the state to Modified marks every scalar property as changed, so the
                // update writes the whole row.
                if (mvEcommerceEmpresasEstoquePortal.Editar)
                    _db.Entry<TAB_ECommerceEmpresasEstoquePortal>(empresaGravar).State = System.Data.Entity.EntityState.Modified;
                else
                    _db.TAB_ECommerceEmpresasEstoquePortal.Add(empresaGravar);

                if (persisteEntidade)
                    _db.SaveChanges();

                // The tracked entity is returned, so a caller that defers saving can still reach
                // it.
                return empresaGravar;
            }
            catch (RegraDeNegocioException ex)
            {
                // The exception is re-raised with the same message and the original as its inner
                // exception; other exception types pass through unchanged.
                throw new RegraDeNegocioException(ex.Message, ex);
            }
        }
    }
}
