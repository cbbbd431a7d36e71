/*
 * Inserts or updates a payment method from its view model, with Edit choosing a Find-and-update
 * path over a new entity. Scalar fields are copied and the entity is validated. Each linked
 * payment form is then created through GravarMeioFormasPagamentos on the same context, and the
 * method is either marked Modified or added. Business-rule exceptions are rethrown as new ones
 * that wrap the original.
 */
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Financeiro.MeiosPagamento.Entidades;
using Jalritor.Util.UI.Mensagens.Exception;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Financeiro.MeiosPagamento
{
    public class GravarMeiosPagamento
    {
        private DataBaseEntities _db;

        public GravarMeiosPagamento(DataBaseEntities db = null)
        {
            if (db == null)
                _db = new DataBaseEntities();
            else
                _db = db;
        }

        public TAB_MeiosPagamentos Gravar(MV_MeiosPagamento mvMeiosPagamento, bool persisteEntidade)
        {
            try
            {
                var tabMeioPagamento = new TAB_MeiosPagamentos();

                var tipoValidacao = Jalritor.Util.TipoDeValidacao.Incluir;

                // With Edit true, a missing Cod throws before anything changes. With Edit false,
                // Cod is not read.
                if (mvMeiosPagamento.Edit)
                {
                    tabMeioPagamento = _db.TAB_MeiosPagamentos.Find(mvMeiosPagamento.Cod);
                    if (tabMeioPagamento == null)
                        throw new RegraDeNegocioException("Meio de Pagamento não encontrado para ser editado.");

                    tipoValidacao = Jalritor.Util.TipoDeValidacao.Editar;
                }

                tabMeioPagamento.Ativo = mvMeiosPagamento.Ativo;
                tabMeioPagamento.Descricao = mvMeiosPagamento.Descricao;
                tabMeioPagamento.Abreviatura = mvMeiosPagamento.Abreviatura;

                // Validation runs before any link is created, so a failed rule leaves no new link
                // rows on the context.
                tabMeioPagamento.Validar(tipoValidacao, _db);

                // MeioFormasPagamentos must not be null. This loop only adds new links and does
                // not remove existing ones.
                foreach (var meioFormaPagamento in mvMeiosPagamento.MeioFormasPagamentos)
                {
                    meioFormaPagamento.TAB_MeiosPagamentos = tabMeioPagamento;

                    var tabMeioFormasPagamentos = new GravarMeioFormasPagamentos(_db).Gravar(meioFormaPagamento, false);

                    _db.TAB_MeiosPagamentosFormas.Add(tabMeioFormasPagamentos);
                }

                if (mvMeiosPagamento.Edit)
                    _db.Entry(tabMeioPagamento).State = System.Data.Entity.EntityState.Modified;
                else
                    _db.TAB_MeiosPagamentos.Add(tabMeioPagamento);

                if (persisteEntidade)
                    _db.SaveChanges();

                return tabMeioPagamento;
            }
            catch (RegraDeNegocioException e)
            {
                throw new RegraDeNegocioException(e.Message, e);
            }
        }
    }
}
