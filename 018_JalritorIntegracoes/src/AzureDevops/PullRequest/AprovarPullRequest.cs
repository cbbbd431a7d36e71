/*
 * Records an approving vote on a pull request in the Jalritor repository of the configured
 * project. PutAprovarPullRequest sends a PUT to the reviewers endpoint for a fixed reviewer id,
 * with the configured token as basic authentication. The response text is not examined, and errors
 * are not caught here.
 */
using Jalritor.Integracoes.AzureDevops.Entidades;
using Jalritor.Util.API;

namespace Jalritor.Integracoes.AzureDevops.PullRequest
{
    internal class AprovarPullRequest
    {
        private ConfiguracoesAzureDevops _configuracoesAzureDevops;

        internal AprovarPullRequest(ConfiguracoesAzureDevops configuracoesAzureDevops)
        {
            _configuracoesAzureDevops = configuracoesAzureDevops;
        }

        internal void PutAprovarPullRequest(int idPullRequest)
        {
            // Because the reviewer id is fixed, every vote is recorded for that same reviewer.
            string id = "193ca4ab-9b2a-481f-9d12-effa9ef94205";
            string endpoint = string.Format("{0}/{1}/_apis/git/repositories/Jalritor/pullRequests/{2}/reviewers/{3}?api-version=6.1-preview.1", _configuracoesAzureDevops.Organizacao, _configuracoesAzureDevops.Projeto, idPullRequest, id);

            // In the Azure DevOps reviewers API, a vote of 10 means approved.
            string json = "{\"vote\": 10}";

            string retorno = new Comunicacao(_configuracoesAzureDevops.UrlBase, endpoint, "").asAuthenticationHeaderBasic(_configuracoesAzureDevops.TokenAcesso).PutJsonAsync(json);
        }
    }
}
