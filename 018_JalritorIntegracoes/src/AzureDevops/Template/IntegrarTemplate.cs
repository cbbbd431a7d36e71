/*
 * Loads an Azure DevOps work item template chosen by stage and work item type. RetornaTemplate
 * maps each pair of TipoTemplate and TipoWorkItem to a fixed template id. GetTemplate then
 * requests that template from the team templates endpoint with basic authentication and
 * deserializes it into a TemplateResponse. Errors, including a null reply, are sent to
 * AzureDevopsHelper.TrataErro.
 */
using Evvavex.Serialization.Json;
using Jalritor.Integracoes.AzureDevops.Template.Model;
using Jalritor.Integracoes.AzureDevops.Entidades;
using Jalritor.Integracoes.AzureDevops.WorkItem.Entidades;
using Jalritor.Util.API;
using Jalritor.Util.UI.Mensagens.Exception;
using System;
using System.ComponentModel;
using System.Net;

namespace Jalritor.Integracoes.AzureDevops.Template
{
    internal class IntegrarTemplate
    {
        private ConfiguracoesAzureDevops _configuracoesAzureDevops;

        internal IntegrarTemplate(ConfiguracoesAzureDevops configuracoesAzureDevops)
        {
            _configuracoesAzureDevops = configuracoesAzureDevops;
        }

        internal TemplateResponse RetornaTemplate(TipoTemplate tipoTemplate, TipoWorkItem tipoWorkItem)
        {
            // Stays empty when the pair has no mapping, such as a work item type other than
            // UserStory or Bug; the request then goes out with an empty id segment.
            string idTemplate = string.Empty;

            switch (tipoTemplate)
            {
                // Each stage maps one id for UserStory and one for Bug.
                case TipoTemplate.Analise:
                    {
                        if (tipoWorkItem == TipoWorkItem.UserStory)
                            idTemplate = "243619a2-1186-4fba-a9fb-94110f633583";
                        else if (tipoWorkItem == TipoWorkItem.Bug)
                            idTemplate = "a9cf78c3-c6c3-49e9-b7ac-18f5fa88eb13";
                        break;
                    }
                case TipoTemplate.Dev:
                    {
                        if (tipoWorkItem == TipoWorkItem.UserStory)
                            idTemplate = "abaf3f54-76ad-4b17-aec7-33306005d547";
                        else if (tipoWorkItem == TipoWorkItem.Bug)
                            idTemplate = "6d8df2ba-8933-4b81-ac21-6cdbf6e58773";
                        break;
                    }
                case TipoTemplate.Teste:
                    {
                        if (tipoWorkItem == TipoWorkItem.UserStory)
                            idTemplate = "169913c5-f3fe-417f-bbe0-177e2e7fd8f2";
                        else if (tipoWorkItem == TipoWorkItem.Bug)
                            idTemplate = "87a484e9-ba48-4146-8f0e-deecd27f014a";
                        break;
                    }
            }

            // If GetTemplate throws and TrataErro returns, this empty instance is returned. If
            // GetTemplate returned null, retorno is already null when the check throws, so null is
            // returned.
            TemplateResponse retorno = new TemplateResponse();

            try
            {
                retorno = GetTemplate(idTemplate);
                if (retorno == null)
                    throw new Exception("Template não encontrado no Azure Devops");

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

            return retorno;
        }

        private TemplateResponse GetTemplate(string idTemplate)
        {
            // The team name Jalritor Team is part of the path, so templates are read from that
            // team only.
            string endpoint = string.Format("{0}/{1}/Jalritor Team/_apis/wit/templates/{2}?api-version=6.0-preview.1", _configuracoesAzureDevops.Organizacao, _configuracoesAzureDevops.Projeto, idTemplate);

            string retorno = new Comunicacao(_configuracoesAzureDevops.UrlBase, endpoint, "").asAuthenticationHeaderBasic(_configuracoesAzureDevops.TokenAcesso).GetAsync();

            return JsonHelper.DeserializeObject<TemplateResponse>(retorno);
        }

        /// <summary>
        /// Template stages numbered from 1; the Description texts give their readable names.
        /// </summary>
        internal enum TipoTemplate
        {
            [Description("Analise")]
            Analise = 1,
            [Description("Desenvolvimento")]
            Dev = 2,
            [Description("Teste")]
            Teste = 3,
        }
    }
}
