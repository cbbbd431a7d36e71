/*
 * Creates a new link row from a view model and adds it to the context, saving right away only when
 * persisteEntidade is true. It never updates an existing row.
 */
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Financeiro.MeiosPagamento.Entidades;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Financeiro.MeiosPagamento;
using Jalritor.Util.UI.Mensagens.Exception;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Financeiro.MeiosPagamento
{
    public class GravarMeioFormasPagamentos
    {
        private DataBaseEntities _db;

        public GravarMeioFormasPagamentos(DataBaseEntities _db = null)
        {
            if (_db == null)
                this._db = new DataBaseEntities();
            else
                this._db = _db;
        }

        public TAB_MeiosPagamentosFormas Gravar(MV_MeiosPagamentosFormas mvMeioFormasPagamentos,
            bool persisteEntidade)
        {
            var tabMeioFormasPagamentos = new TAB_MeiosPagamentosFormas();

            // When the view model carries an entity, the link refers to it through the navigation
            // property, so a payment method that is not yet saved can still be linked.
            if (mvMeioFormasPagamentos.TAB_MeiosPagamentos != null)
                tabMeioFormasPagamentos.TAB_MeiosPagamentos = mvMeioFormasPagamentos.TAB_MeiosPagamentos;
            else
                tabMeioFormasPagamentos.CodMeiosPagamentos = mvMeioFormasPagamentos.CodMeiosPagamentos;

            tabMeioFormasPagamentos.CodFormasPagamentos = mvMeioFormasPagamentos.CodFormasPagamentos;
            tabMeioFormasPagamentos.CodMeiosPagamentos = mvMeioFormasPagamentos.CodMeiosPagamentos;
            tabMeioFormasPagamentos.CodUsuarios = mvMeioFormasPagamentos.CodUsuarios;

            // A key of 0 is stored as null. For example, CodMeiosPagamentos 0 with CodUsuarios 5
            // produces a row that RetornaItensPendentes(5) returns.
            if (tabMeioFormasPagamentos.CodMeiosPagamentos == 0)
                tabMeioFormasPagamentos.CodMeiosPagamentos = null;

            _db.TAB_MeiosPagamentosFormas.Add(tabMeioFormasPagamentos);

            if (persisteEntidade)
                _db.SaveChanges();

            return tabMeioFormasPagamentos;
        }
    }
}
