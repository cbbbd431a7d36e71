using Jalritor.ERP.Dominio.ApiControllers.AzureDevops.Entidades;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelCRM;
using Jalritor.ERP.Dominio.RegrasDeNegocio.CRM.Atividades;
using Jalritor.ERP.Dominio.RegrasDeNegocio.CRM.Atividades.Entidades;
using Jalritor.Util.UI.Mensagens.Exception;
using System;
using System.Linq;
using System.Web.Http;

namespace Jalritor.ERP.Dominio.ApiControllers.AzureDevops
{
    /// <summary>
    /// Every action is a POST under this prefix and reads the work-tracking notification from the
    /// request body.
    /// </summary>
    [RoutePrefix("api/AzureDevops/Atividades")]
    public class AtividadesAzureDevopsController : ApiController
    {
        /// <summary>
        /// Valida requisicao
        /// Realiza alteração do status de uma atividade
        /// O Request é validado por Token, retornando códigos HTTP adequado em seu Response
        /// </summary>
        /// <param name="workItem_Story"></param>
        /// <returns></returns>
        [HttpPost]
        [Route("AlterarStatus")]
        public IHttpActionResult AlterarStatusAtividade([FromBody] WorkItem_Updated workItem_Story)
        {
            // Business-rule failures become 400 with their message and any other exception becomes
            // 500. Every action below uses the same mapping.
            try
            {
                AlterarStatus(workItem_Story);
                // This 200 is also returned when AlterarStatus exits early without changing
                // anything.
                return Ok("Status alterado com sucesso!");
            }
            catch (RegraDeNegocioException ex)
            {
                return BadRequest(ex.Message);
            }
            catch (Exception ex)
            {
                return InternalServerError(ex);
            }
        }

        /// <summary>
        /// Valida requisicao
        /// Realiza alteração de descrição de uma atividade
        /// O Request é validado por Token, retornando códigos HTTP adequado em seu Response
        /// </summary>
        /// <param name="workItem_Story"></param>
        /// <returns></returns>
        [HttpPost]
        [Route("AlterarDescricao")]
        public IHttpActionResult AlterarDescricaoAtividade([FromBody] WorkItem_Updated workItem_Story)
        {
            try
            {
                AlterarDescricao(workItem_Story);
                return Ok("Descrição alterada com sucesso!");
            }
            catch (RegraDeNegocioException ex)
            {
                return BadRequest(ex.Message);
            }
            catch (Exception ex)
            {
                return InternalServerError(ex);
            }
        }

        /// <summary>
        /// Valida requisicao
        /// Realiza alteração de descrição interna de uma atividade
        /// O Request é validado por Token, retornando códigos HTTP adequado em seu Response
        /// </summary>
        /// <param name="workItem_Story"></param>
        /// <returns></returns>
        [HttpPost]
        [Route("AlterarDescricaoInterna")]
        public IHttpActionResult AlterarDescricaoInternaAtividade([FromBody] WorkItem_Updated workItem_Story)
        {
            try
            {
                AlterarDescricaoInterna(workItem_Story);
                return Ok("Descrição Interna alterada com sucesso!");
            }
            catch (RegraDeNegocioException ex)
            {
                return BadRequest(ex.Message);
            }
            catch (Exception ex)
            {
                return InternalServerError(ex);
            }
        }
        /// <summary>
        /// Valida requisicao
        /// Realiza alteração de análise de uma atividade
        /// O Request é validado por Token, retornando códigos HTTP adequado em seu Response
        /// </summary>
        /// <param name="workItem_Story"></param>
        /// <returns></returns>
        [HttpPost]
        [Route("AlterarAnalise")]
        public IHttpActionResult AlterarAnaliseAtividade([FromBody] WorkItem_Updated workItem_Story)
        {
            try
            {
                AlterarAnalise(workItem_Story);
                return Ok("Análise alterada com sucesso!");
            }
            catch (RegraDeNegocioException ex)
            {
                return BadRequest(ex.Message);
            }
            catch (Exception ex)
            {
                return InternalServerError(ex);
            }
        }
        /// <summary>
        /// Valida requisicao
        /// Realiza alteração de solução de uma atividade
        /// O Request é validado por Token, retornando códigos HTTP adequado em seu Response
        /// </summary>
        /// <param name="workItem_Story"></param>
        /// <returns></returns>
        [HttpPost]
        [Route("AlterarSolucao")]
        public IHttpActionResult AlterarSolucaoAtividade([FromBody] WorkItem_Updated workItem_Story)
        {
            try
            {
                AlterarSolucao(workItem_Story);
                return Ok("Solução alterada com sucesso!");
            }
            catch (RegraDeNegocioException ex)
            {
                return BadRequest(ex.Message);
            }
            catch (Exception ex)
            {
                return InternalServerError(ex);
            }
        }

        /// <summary>
        /// Valida requisicao
        /// Realiza alteração do responsável de uma atividade
        /// O Request é validado por Token, retornando códigos HTTP adequado em seu Response
        /// </summary>
        /// <param name="workItem_Story"></param>
        /// <returns></returns>
        [HttpPost]
        [Route("AlterarResponsavel")]
        public IHttpActionResult AlterarResponsavelAtividade([FromBody] WorkItem_Updated workItem_Story)
        {
            try
            {
                AlterarResponsavel(workItem_Story);
                return Ok("Responsável alterado com sucesso!");
            }
            catch (RegraDeNegocioException ex)
            {
                return BadRequest(ex.Message);
            }
            catch (Exception ex)
            {
                return InternalServerError(ex);
            }
        }

        /// <summary>
        /// Valida requisicao
        /// Exclui o vínculo da atividade com o Azure DevOps
        /// O Request é validado por Token, retornando códigos HTTP adequado em seu Response
        /// </summary>
        /// <param name="workItem_Story"></param>
        /// <returns></returns>
        [HttpPost]
        [Route("Excluir")]
        public IHttpActionResult ExcluirAtividade([FromBody] WorkItem_Deleted workItem_Story)
        {
            // Unlinking takes the deleted-item payload, not the update payload used by the other
            // actions.
            try
            {
                Excluir(workItem_Story);
                return Ok("Desvinculada com sucesso!");
            }
            catch (RegraDeNegocioException ex)
            {
                return BadRequest(ex.Message);
            }
            catch (Exception ex)
            {
                return InternalServerError(ex);
            }
        }

        /// <summary>
        /// Realiza alteração do status de uma atividade
        /// </summary>
        /// <param name="workItem_Story"></param>
        private void AlterarStatus(WorkItem_Updated workItem_Story)
        {
            try
            {
                // Validation runs before the database context is created, so a rejected request
                // never reaches the data.
                new ValidaRequisicaoApi().Validar(this.Request, new TipoAPI[] { TipoAPI.Integracao_Azure_Devops });

                var db = new DataBaseEntities();
                // The work item's state selects the CRM status and the payload field used as
                // interaction text.
                var configs = RetornaConfiguracoesAtividades(workItem_Story.State, db);

                // When the item has no assignee, the user who made the change becomes the
                // responsible user.
                int codUsuarioResponsavel = Helpers.RetornaCodUsuarios(workItem_Story.AssignedTo ?? workItem_Story.ChangedBy, db);

                // A null Finalizada counts as open. Finalized or unknown activities give null and
                // are left untouched.
                var statusAtual = db.crm_TAB_Atividades.Where(ati => ati.Cod == workItem_Story.CRMActivityCode && (ati.Finalizada ?? false) == false)
                    .Select(ati => new { CodStatusAtividade = ati.Status, CodUsuariosResponsavelAtividade = ati.CodUsuariosResponsavel }).FirstOrDefault();

                // Nothing is recorded when the activity is missing or closed, when its state has no
                // configuration, or when both status and responsible already match. A notification
                // that changes neither therefore adds no interaction.
                if (statusAtual == null || configs == null)
                    return;
                else if (configs.CodAtividadesStatus == statusAtual.CodStatusAtividade && codUsuarioResponsavel == statusAtual.CodUsuariosResponsavelAtividade)
                    return;

                var textoInteracao = string.Empty;

                // CampoTextoInteracao must name a string property of WorkItem_Updated, because its
                // value is read by reflection and cast to string.
                if (!string.IsNullOrWhiteSpace(configs.CampoTextoInteracao))
                    textoInteracao = (string)workItem_Story.GetType().GetProperty(configs.CampoTextoInteracao).GetValue(workItem_Story, null);

                if (!string.IsNullOrWhiteSpace(textoInteracao))
                    textoInteracao = Helpers.AjustaImagensTexto(textoInteracao, db);

                // The interaction author is always ChangedBy, even when the responsible user came
                // from AssignedTo.
                int codUsuario = Helpers.RetornaCodUsuarios(workItem_Story.ChangedBy, db);

                var interagir = new Interagir()
                {
                    CodAtividades = new System.Collections.Generic.List<int> { workItem_Story.CRMActivityCode },
                    CodAtividadesStatus = configs.CodAtividadesStatus,
                    CodUsuarioResponsavel = codUsuarioResponsavel,
                    CodUsuarios = codUsuario,
                    TextoInteracao = textoInteracao
                };

                // The linked activity is updated first. Waiting activities follow on the same
                // context.
                new InteragirAtividades(db).Interagir(interagir, Origem.IntegracaoAzureDevops);

                // Waiting activities get the same status and responsible user but no interaction
                // text.
                if (!string.IsNullOrWhiteSpace(workItem_Story.CRMActivityCodesWaiting))
                {
                    // The codes are comma-separated integers; "12,15" gives activities 12 and 15.
                    // An empty entry such as "12," or a non-numeric entry throws during parsing.
                    // In that case the linked activity has already been updated.
                    interagir = new Interagir()
                    {
                        CodAtividades = workItem_Story.CRMActivityCodesWaiting.Split(',').Select(int.Parse).ToList(),
                        CodAtividadesStatus = configs.CodAtividadesStatus,
                        CodUsuarioResponsavel = codUsuarioResponsavel,
                        CodUsuarios = codUsuario
                    };

                    new InteragirAtividades(db).Interagir(interagir, Origem.IntegracaoAzureDevops);
                }
            }
            catch (RegraDeNegocioException ex)
            {
                Helpers.TrataErro<RegraDeNegocioException>(ex.Message);
            }
            catch (Exception ex)
            {
                Helpers.TrataErro<Exception>(ex.Message);
            }
        }

        /// <summary>
        /// Realiza alteração de descrição de uma atividade
        /// </summary>
        /// <param name="workItem_Story"></param>
        private void AlterarDescricao(WorkItem_Updated workItem_Story)
        {
            try
            {
                new ValidaRequisicaoApi().Validar(this.Request, new TipoAPI[] { TipoAPI.Integracao_Azure_Devops });

                var db = new DataBaseEntities();
                // Text updates are credited to the assignee, or to ChangedBy when the item is
                // unassigned, as in the status path.
                var codUsuario = Helpers.RetornaCodUsuarios(workItem_Story.AssignedTo ?? workItem_Story.ChangedBy, db);
                var textoAgenda = Helpers.AjustaImagensTexto(workItem_Story.Description, db);

                new AtualizarTextos(db).AtualizarDescricao(workItem_Story.CRMActivityCode, codUsuario, textoAgenda);
            }
            catch (RegraDeNegocioException ex)
            {
                Helpers.TrataErro<RegraDeNegocioException>(ex.Message);
            }
            catch (Exception ex)
            {
                Helpers.TrataErro<Exception>(ex.Message);
            }
        }

        /// <summary>
        /// Realiza alteração de descrição interna de uma atividade
        /// </summary>
        /// <param name="workItem_Story"></param>
        private void AlterarDescricaoInterna(WorkItem_Updated workItem_Story)
        {
            try
            {
                new ValidaRequisicaoApi().Validar(this.Request, new TipoAPI[] { TipoAPI.Integracao_Azure_Devops });

                var db = new DataBaseEntities();
                var codUsuario = Helpers.RetornaCodUsuarios(workItem_Story.AssignedTo ?? workItem_Story.ChangedBy, db);
                // The internal description is written separately from the description that
                // AlterarDescricao updates.
                var textoInterno = Helpers.AjustaImagensTexto(workItem_Story.InternalDescription, db);

                new AtualizarTextos(db).AtualizarDescricaoInterna(workItem_Story.CRMActivityCode, codUsuario, textoInterno);
            }
            catch (RegraDeNegocioException ex)
            {
                Helpers.TrataErro<RegraDeNegocioException>(ex.Message);
            }
            catch (Exception ex)
            {
                Helpers.TrataErro<Exception>(ex.Message);
            }
        }
        /// <summary>
        /// Realiza alteração de análise de uma atividade
        /// </summary>
        /// <param name="workItem_Story"></param>
        private void AlterarAnalise(WorkItem_Updated workItem_Story)
        {
            try
            {
                new ValidaRequisicaoApi().Validar(this.Request, new TipoAPI[] { TipoAPI.Integracao_Azure_Devops });

                var db = new DataBaseEntities();
                var codUsuario = Helpers.RetornaCodUsuarios(workItem_Story.AssignedTo ?? workItem_Story.ChangedBy, db);
                var analise = Helpers.AjustaImagensTexto(workItem_Story.BusinessAnalysis, db);

                new AtualizarTextos(db).AlterarAnalise(workItem_Story.CRMActivityCode, codUsuario, analise);
            }
            catch (RegraDeNegocioException ex)
            {
                Helpers.TrataErro<RegraDeNegocioException>(ex.Message);
            }
            catch (Exception ex)
            {
                Helpers.TrataErro<Exception>(ex.Message);
            }
        }
        /// <summary>
        /// Realiza alteração de solução de uma atividade
        /// </summary>
        /// <param name="workItem_Story"></param>
        private void AlterarSolucao(WorkItem_Updated workItem_Story)
        {
            try
            {
                new ValidaRequisicaoApi().Validar(this.Request, new TipoAPI[] { TipoAPI.Integracao_Azure_Devops });

                var db = new DataBaseEntities();
                var codUsuario = Helpers.RetornaCodUsuarios(workItem_Story.AssignedTo ?? workItem_Story.ChangedBy, db);
                var solucao = Helpers.AjustaImagensTexto(workItem_Story.Solution, db);

                new AtualizarTextos(db).AlterarSolucao(workItem_Story.CRMActivityCode, codUsuario, solucao);
            }
            catch (RegraDeNegocioException ex)
            {
                Helpers.TrataErro<RegraDeNegocioException>(ex.Message);
            }
            catch (Exception ex)
            {
                Helpers.TrataErro<Exception>(ex.Message);
            }
        }
        /// <summary>
        /// Realiza alteração do responsável de uma atividade
        /// </summary>
        /// <param name="workItem_Story"></param>
        private void AlterarResponsavel(WorkItem_Updated workItem_Story)
        {
            // An assignee change goes through the status path, which compares both status and
            // responsible user before recording anything.
            new ValidaRequisicaoApi().Validar(this.Request, new TipoAPI[] { TipoAPI.Integracao_Azure_Devops });

            AlterarStatus(workItem_Story);
        }

        /// <summary>
        /// Exclui o vínculo da atividade com o Azure DevOps
        /// </summary>
        /// <param name="workItem_Story"></param>
        private void Excluir(WorkItem_Deleted workItem_Story)
        {
            try
            {
                new ValidaRequisicaoApi().Validar(this.Request, new TipoAPI[] { TipoAPI.Integracao_Azure_Devops });

                var db = new DataBaseEntities();

                // Only the integration link for this activity code is removed.
                new ExcluirVinculoIntegracaoAzureDevops(db).ExcluirVinculo(workItem_Story.CRMActivityCode);
            }
            catch (RegraDeNegocioException ex)
            {
                Helpers.TrataErro<RegraDeNegocioException>(ex.Message);
            }
            catch (Exception ex)
            {
                Helpers.TrataErro<Exception>(ex.Message);
            }
        }
        #region Privados
        /// <summary>
        /// Maps a work-item state to a CRM status and to the name of the payload property whose
        /// text becomes the interaction note.
        /// </summary>
        private class ConfiguracoesAtividades
        {
            public int CodAtividadesStatus { get; set; }
            public string CampoTextoInteracao { get; set; }
        }

        /// <summary>
        /// Returns null when no row has this state. If several rows share a state, the query has no
        /// ordering to decide which one is returned.
        /// </summary>
        private ConfiguracoesAtividades RetornaConfiguracoesAtividades(string state, DataBaseEntities db)
        {
            var configs = db.crm_TAB_ConfiguracoesAtividades.Where(conf => conf.State.Equals(state))
                .Select(conf => new ConfiguracoesAtividades
                {
                    CodAtividadesStatus = conf.CodAtividadesStatus,
                    CampoTextoInteracao = conf.CampoTextoInteracao
                })
                .FirstOrDefault();

            return configs;
        }

        #endregion
    }
}
