/*
 * Inserts or updates a Giver automatic routine from its view model, attaches its operation-nature
 * rows, validates it, and can also commit it and resync its Hangfire job. A positive Cod selects
 * update mode: the stored row is loaded and its old schedule is kept. Otherwise a new entity is
 * created, and its natures are replaced by the pending ones for the user. When persisteEntidade is
 * false, the entity is only staged in the shared context and no job is changed.
 */
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Hangfire;
using Jalritor.ERP.Dominio.RegrasDeNegocio.RotinasAutomaticas.Giver.Entidades;
using Jalritor.ERP.Dominio.RegrasDeNegocio.RotinasAutomaticas.Giver.NaturezasOperacoes;
using Jalritor.Util;
using Jalritor.Util.UI.Mensagens.Exception;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.RotinasAutomaticas.Giver
{
    public class GravarRotinasAutomaticasGiver
    {
        private DataBaseEntities _db;

        #region Construtor
        public GravarRotinasAutomaticasGiver(DataBaseEntities db = null)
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
        #endregion

        #region Gravar
        /// <summary>
        /// Business-rule failures are rethrown as a new RegraDeNegocioException with the same
        /// message and the original as inner exception; other exception types propagate unchanged.
        /// </summary>
        public TAB_RotinasAutomaticasGiver Gravar(MV_RotinasAutomaticasGiver mvRotinasAutomaticasGiver, bool persisteEntidade)
        {
            TipoDeValidacao validacao = TipoDeValidacao.Inclusao;

            try
            {
                string expressaoCrontabAnterior = string.Empty;

                TAB_RotinasAutomaticasGiver tabRotinasAutomaticasGiver;

                if (mvRotinasAutomaticasGiver.Cod > 0)
                {
                    tabRotinasAutomaticasGiver = _db.TAB_RotinasAutomaticasGiver.Find(mvRotinasAutomaticasGiver.Cod);

                    if (tabRotinasAutomaticasGiver == null)
                        throw new RegraDeNegocioException("Configuração de integração Giver não foi encontrada, não foi possível realizar a atualização. Realize a pesquisa novamente.");

                    // The schedule is captured before it is overwritten below, because after the
                    // copy only the comparison with this old value shows whether the job's timing
                    // changed.
                    expressaoCrontabAnterior = tabRotinasAutomaticasGiver.HorarioEnvio;

                    validacao = TipoDeValidacao.Alteracao;
                }
                else
                {
                    tabRotinasAutomaticasGiver = new TAB_RotinasAutomaticasGiver();

                    // For a new routine, any natures sent by the caller are discarded and replaced
                    // by the pending ones returned for the user.
                    mvRotinasAutomaticasGiver.NaturezasOperacoes = new PesquisarRotinasAutomaticasGiverNaturezasOperacoes(_db).RetornaNaturezasPendentesUsuario();
                }

                tabRotinasAutomaticasGiver.AccessToken = mvRotinasAutomaticasGiver.AccessToken;
                tabRotinasAutomaticasGiver.CPFToken = mvRotinasAutomaticasGiver.CPFToken;
                tabRotinasAutomaticasGiver.OAuthToken = mvRotinasAutomaticasGiver.OAuthToken;
                tabRotinasAutomaticasGiver.CodEmpresas = mvRotinasAutomaticasGiver.CodEmpresas;
                tabRotinasAutomaticasGiver.HorarioEnvio = mvRotinasAutomaticasGiver.HorarioEnvio;

                // Each nature is detached from its user and pointed at this routine. For a new
                // routine, Cod is still 0 at this point, and the link relies on the navigation
                // collection Add.
                foreach (TAB_RotinasAutomaticasGiverNaturezasOperacoes tabRotinasAutomaticasGiverNaturezasOperacoes in mvRotinasAutomaticasGiver.NaturezasOperacoes)
                {
                    tabRotinasAutomaticasGiverNaturezasOperacoes.CodUsuarios = null;
                    tabRotinasAutomaticasGiverNaturezasOperacoes.CodRotinasAutomaticasGiver = tabRotinasAutomaticasGiver.Cod;
                    tabRotinasAutomaticasGiver.TAB_RotinasAutomaticasGiverNaturezasOperacoes.Add(tabRotinasAutomaticasGiverNaturezasOperacoes);
                }

                // Validation runs after all fields and children are set, so it sees the final
                // state; the mode is Inclusao or Alteracao, depending on the branch above.
                tabRotinasAutomaticasGiver.Validar(validacao, _db);

                if (validacao == TipoDeValidacao.Alteracao)
                {
                    _db.Entry(tabRotinasAutomaticasGiver).State = System.Data.Entity.EntityState.Modified;
                }
                else
                {
                    _db.TAB_RotinasAutomaticasGiver.Add(tabRotinasAutomaticasGiver);
                }

                // Without persistence, the caller owns the SaveChanges call, and the Hangfire job
                // is not created, updated or removed.
                if (persisteEntidade)
                {
                    _db.SaveChanges();

                    if (new UsuarioHangfire(_db).VerificaUsuarioExiste())
                    {
                        // The old job is removed only when the schedule text changed. For example,
                        // "0 8 * * *" changing to "0 9 * * *" removes the job keyed by Cod and "0
                        // 8 * * *" before the new one is created. For a new routine, the previous
                        // value is the empty string, so any non-empty schedule triggers a removal
                        // call with "".
                        if (expressaoCrontabAnterior != tabRotinasAutomaticasGiver.HorarioEnvio)
                            new Jobs(_db).RemoveJobGiver(tabRotinasAutomaticasGiver.Cod, expressaoCrontabAnterior);

                        new Jobs(_db).CreateUpdateJobGiver(tabRotinasAutomaticasGiver.Cod);
                    }
                    else
                        throw new RegraDeNegocioException("Configuração de integração Giver gravada/atualizada com sucesso, porém houve falha ao gravar/atualizar a tarefa do hangfire! Para que a aplicação do Hangfire funcione corretamente é necessário reiniciar o IIS!").asWarning();
                }

                return tabRotinasAutomaticasGiver;
            }
            catch (RegraDeNegocioException ex)
            {
                throw new RegraDeNegocioException(ex.Message, ex);
            }
        }
        #endregion
    }
}
