/*
 * Receives Azure DevOps pull-request notifications and approves qualifying ones automatically. The
 * public action delegates to AprovarPR, which first validates the request token, then acts only
 * when the merge status is "succeeded" and the branches match the feature/Retorno_ or hotfix/ into
 * develop rule. For a match, integration settings are loaded from the database and handed to the
 * Azure DevOps client, which approves the PR by id. Errors inside AprovarPR go to
 * Helpers.TrataErro; a RegraDeNegocioException reaching the action becomes 400, any other
 * exception becomes 500.
 */
using System;
using System.Web.Http;
using Jalritor.ERP.Dominio.ApiControllers.AzureDevops.Entidades;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.RegrasDeNegocio.IntegracaoAzureDevops;
using Jalritor.Util.UI.Mensagens.Exception;
using AZDO = Jalritor.Integracoes.AzureDevops;

namespace Jalritor.ERP.Dominio.ApiControllers.AzureDevops
{
    [RoutePrefix("api/AzureDevops/PullRequests")]
    public class PullRequestAzureDevopsController : ApiController
    {
        /// <summary>
        /// Valida requisicao
        /// Realiza aprovação do PR apenas quando:
        ///     É feature/Retorno_ ou hotfix/ para develop
        /// O Request é validado por Token, retornando códigos HTTP adequado em seu Response
        /// </summary>
        /// <param name="pullRequest"></param>
        /// <returns></returns>
        [HttpPost]
        [Route("AprovarPullRequest")]
        public IHttpActionResult AprovarPullRequest([FromBody] PullRequest_Created pullRequest)
        {
            try
            {
                AprovarPR(pullRequest);
                return Ok("Pull Request aprovado com sucesso!");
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

        private void AprovarPR(PullRequest_Created pullRequest)
        {
            try
            {
                // Token validation runs before any branch or status check, so a rejected request
                // stops here whatever the PR contains.
                new ValidaRequisicaoApi().Validar(this.Request, new TipoAPI[] { TipoAPI.Integracao_Azure_Devops });

                // Any other merge status ends without approval, and the action still answers 200
                // with its success text.
                if (pullRequest.MergeStatus != "succeeded")
                    return; 

                // The source test uses Contains and the target uses exact Equals:
                // "refs/heads/hotfix/x" into "refs/heads/develop" is approved, the same source
                // into "refs/heads/main" is not.
                if ((pullRequest.SourceRefName.Contains("refs/heads/feature/Retorno_")
                    || pullRequest.SourceRefName.Contains("refs/heads/hotfix/"))
                    && pullRequest.TargetRefName.Equals("refs/heads/develop"))
                {
                    DataBaseEntities db = new DataBaseEntities();
                    var regra = new IntegracaoAzureDevops(db);
                    // Settings are read only for matching PRs, so non-matching ones never open the
                    // database.
                    var configs = regra.CarregaConfiguracoes();
                    
                    AZDO.AzureDevops azDev = new AZDO.AzureDevops(configs);
                    azDev.AprovarPullRequest(pullRequest.PullRequestId); //Aprova PR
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
    }
}
