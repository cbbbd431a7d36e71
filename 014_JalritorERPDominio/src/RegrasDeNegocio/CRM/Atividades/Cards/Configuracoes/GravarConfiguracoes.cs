/*
 * Creates or updates a card configuration from an MV_Cards. A positive Cod loads the existing
 * record and selects edit validation; any other value starts a new entity with insert validation.
 * Every field except Cod is copied across and the record is validated against the shared context.
 * It is then marked modified or added, and saved only on request.
 */
using Jalritor.ERP.Dominio.RegrasDeNegocio.CRM.Atividades.Cards.Configuracoes.Entidades;
using Jalritor.ERP.Dominio.Repositorio.ModelCRM;
using Jalritor.Util;
using Jalritor.Util.UI.Mensagens.Exception;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.CRM.Atividades.Cards.Configuracoes
{
    public class GravarConfiguracoes
    {
        Repositorio.DataBaseEntities _db;

        public GravarConfiguracoes(Repositorio.DataBaseEntities db = null)
        {
            if (db == null)
                _db = new Repositorio.DataBaseEntities();
            else
                _db = db;
        }

        /// <summary>
        /// With persisteEntidade false the change stays pending in the context, and the returned
        /// entity lets the caller save it later together with other work.
        /// </summary>
        public crm_TAB_AtividadesCards Gravar(MV_Cards mvCardsAtividades, bool persisteEntidade)
        {
            try
            {
                crm_TAB_AtividadesCards model = new crm_TAB_AtividadesCards();
                var tipoValidacao = TipoDeValidacao.Incluir;

                if (mvCardsAtividades.Cod > 0)
                {
                    model = _db.crm_TAB_AtividadesCards.Find(mvCardsAtividades.Cod);
                    if (model == null)
                        throw new RegraDeNegocioException("Configuração não foi encontrada, não foi possível realizar a atualização.");

                    tipoValidacao = TipoDeValidacao.Editar;
                }

                model.Descricao = mvCardsAtividades.Descricao;
                model.CodAtividadesTipos = mvCardsAtividades.CodAtividadesTipos;
                model.ListarAtividadesSomenteClienteSelecionado = mvCardsAtividades.ListarAtividadesSomenteClienteSelecionado;
                model.ListarAtividadesSomenteItemSelecionado = mvCardsAtividades.ListarAtividadesSomenteItemSelecionado;
                model.OrigemInformacao = mvCardsAtividades.OrigemInformacao;

                model.Validar(tipoValidacao, _db);

                // Example: Cod 5 was found, so the tracked entity is flagged Modified; Cod 0
                // leaves a new entity, which is added.
                if (model.Cod > 0)
                    _db.Entry(model).State = System.Data.Entity.EntityState.Modified;
                else
                    _db.crm_TAB_AtividadesCards.Add(model);

                if (persisteEntidade)
                    _db.SaveChanges();

                return model;
            }
            catch (RegraDeNegocioException ex)
            {
                // Only business-rule errors are rewrapped, keeping the message and the original as
                // inner exception; other exceptions propagate unchanged.
                throw new RegraDeNegocioException(ex.Message, ex);
            }
        }

    }
}
