/*
 * Creates or updates a sprint as an Azure DevOps iteration. Integrar picks the route by
 * IdAzureDevops. Cadastrar validates the fields, posts a new iteration, then posts its identifier
 * to the team settings and returns the new numeric id. Atualizar validates the fields and posts
 * again, with the existing id in the body. On both routes, validation, web and other failures
 * inside the try block go to AzureDevopsHelper.TrataErro instead of propagating directly.
 */
using Evvavex.Serialization.Json;
using Evvavex.Util;
using Jalritor.Integracoes.AzureDevops.Entidades;
using Jalritor.Integracoes.AzureDevops.Sprint.Entidades;
using Jalritor.Integracoes.AzureDevops.Sprint.Model;
using Jalritor.Util.API;
using Jalritor.Util.UI.Mensagens.Exception;
using System;
using System.Net;

namespace Jalritor.Integracoes.AzureDevops.Sprint
{
    internal class IntegrarSprint
    {
        private ConfiguracoesAzureDevops _configuracoesAzureDevops;

        internal IntegrarSprint(ConfiguracoesAzureDevops configuracoesAzureDevops)
        {
            _configuracoesAzureDevops = configuracoesAzureDevops;
        }

        /// <summary>
        /// Returns the new iteration id when one is created. It returns 0 after an update, and also
        /// after a creation whose error TrataErro handles without throwing.
        /// </summary>
        internal int Integrar(Entidades.Sprint sprint)
        {
            int idSprintAzureDevops = 0;
            if (sprint.IdAzureDevops == 0)
                idSprintAzureDevops = Cadastrar(sprint);
            else
                Atualizar(sprint);

            return idSprintAzureDevops;
        }

        /// <summary>
        /// Checks run before any request: the description must be present and at most 50
        /// characters, both dates must be set, and the start must not come after the end.
        /// DateTime.MinValue counts as unset, and equal dates pass. Each failure throws
        /// RegraDeNegocioException, which the callers route to TrataErro.
        /// </summary>
        private void ValidaCampos(Entidades.Sprint sprint)
        {
            if (string.IsNullOrWhiteSpace(sprint.Descricao))
                throw new RegraDeNegocioException("Descrição não informada.");
            if (sprint.Descricao.Length > 50)
                throw new RegraDeNegocioException("A Descrição deve ter no máximo 50 caracteres.");
            if (sprint.DataInicio == DateTime.MinValue)
                throw new RegraDeNegocioException("Data de Início não informada.");
            if (sprint.DataFim == DateTime.MinValue)
                throw new RegraDeNegocioException("Data de Fim não informada.");
            if (sprint.DataInicio > sprint.DataFim)
                throw new RegraDeNegocioException("A Data de Início não pode ser maior que a Data de Fim.");
        }

        private int Cadastrar(Entidades.Sprint sprint)
        {
            int idSprintAzureDevops = 0;
            try
            {
                ValidaCampos(sprint);

                string json = MontaJsonCadastro(sprint);

                IterationResponse iterationResponse = PostIteration(json);

                // A reply with no identifier means no iteration was created; stopping here keeps
                // the team request from going out with an empty id.
                if (iterationResponse == null || string.IsNullOrWhiteSpace(iterationResponse.identifier))
                    throw new Exception("Não foi possível criar a sprint no Azure Devops.");

                // The team endpoint takes the iteration's identifier string, not its numeric id.
                json = MontaJsonTeamIteration(iterationResponse.identifier);

                // This runs only after the iteration exists. If it throws, the id assignment below
                // is skipped and the method returns 0.
                PostTeamIteration(json);

                // The reply carries the numeric id as text, so it is converted before being
                // returned.
                idSprintAzureDevops = ConversorHelper.Int(iterationResponse.id);

            }
            catch (RegraDeNegocioException ex)
            {
                AzureDevopsHelper.TrataErro(ex.Message);
            }
            catch (WebException ex)
            {
                AzureDevopsHelper.TrataErro(ex);
            }
            catch (Exception ex)
            {
                AzureDevopsHelper.TrataErro(ex.Message);
            }

            return idSprintAzureDevops;
        }

        private void Atualizar(Entidades.Sprint sprint)
        {
            try
            {
                ValidaCampos(sprint);

                string json = MontaJsonAtualizar(sprint);

                // Updates use the same POST as creation; only the id that MontaJsonAtualizar
                // writes into the body tells the two apart.
                IterationResponse iterationResponse = PostIteration(json);

                if (iterationResponse == null || string.IsNullOrWhiteSpace(iterationResponse.identifier))
                    throw new Exception("Não foi possível criar a sprint no Azure Devops.");

            }
            catch (RegraDeNegocioException ex)
            {
                AzureDevopsHelper.TrataErro(ex.Message);
            }
            catch (WebException ex)
            {
                AzureDevopsHelper.TrataErro(ex);
            }
            catch (Exception ex)
            {
                AzureDevopsHelper.TrataErro(ex.Message);
            }
        }

        private string MontaJsonCadastro(Entidades.Sprint sprint)
        {
            // A new iteration carries only its name and dates; id stays at its default of 0.
            Iteration iteration = new Iteration
            {
                name = sprint.Descricao,
                attributes = new Iteration.Attributes()
                {
                    startDate = sprint.DataInicio,
                    finishDate = sprint.DataFim
                }
            };

            return JsonHelper.SerializeObject(iteration);
        }

        /// <summary>
        /// Wraps the iteration identifier as the body for the team iterations request.
        /// </summary>
        private string MontaJsonTeamIteration(string identificadorSprint)
        {
            AddIterationTeam addIterationTeam = new AddIterationTeam
            {
                id = identificadorSprint
            };

            return JsonHelper.SerializeObject(addIterationTeam);
        }

        /// <summary>
        /// Same body as MontaJsonCadastro, plus the stored Azure DevOps id of the iteration.
        /// </summary>
        private string MontaJsonAtualizar(Entidades.Sprint sprint)
        {
            Iteration iteration = new Iteration
            {
                id = sprint.IdAzureDevops,
                name = sprint.Descricao,
                attributes = new Iteration.Attributes()
                {
                    startDate = sprint.DataInicio,
                    finishDate = sprint.DataFim
                }
            };

            return JsonHelper.SerializeObject(iteration);
        }

        private IterationResponse PostIteration(string json)
        {
            // Both creation and update post here, to the project's iteration classification nodes.
            string endpoint = string.Format("{0}/{1}/_apis/wit/classificationnodes/Iterations?api-version=6.0", _configuracoesAzureDevops.Organizacao, _configuracoesAzureDevops.Projeto);

            string retorno = new Comunicacao(_configuracoesAzureDevops.UrlBase, endpoint, "").asAuthenticationHeaderBasic(_configuracoesAzureDevops.TokenAcesso).PostJsonAsync(json);

            return JsonHelper.DeserializeObject<IterationResponse>(retorno);
        }

        private void PostTeamIteration(string json)
        {
            // Adds the iteration to the team's iterations; the response is not read.
            string endpoint = string.Format("{0}/{1}/_apis/work/teamsettings/iterations?api-version=6.0", _configuracoesAzureDevops.Organizacao, _configuracoesAzureDevops.Projeto);

            new Comunicacao(_configuracoesAzureDevops.UrlBase, endpoint, "").asAuthenticationHeaderBasic(_configuracoesAzureDevops.TokenAcesso).PostJsonAsync(json);
        }
    }
}
