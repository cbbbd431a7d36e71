/*
 * Public entry point for the Azure DevOps integration. Each method builds a fresh worker object
 * (sprint, work item, area path, template or pull request) around the same configuration, forwards
 * the call and returns any result unchanged. The constructor must run first, because it rewrites
 * the configuration's token into the Basic credential form the workers send. Every worker created
 * afterwards shares that same configuration object; none of them gets a copy made here.
 */
using Jalritor.Integracoes.AzureDevops.AreaPath.Entidades;
using Jalritor.Integracoes.AzureDevops.Entidades;
using Jalritor.Integracoes.AzureDevops.Sprint.Entidades;
using Jalritor.Integracoes.AzureDevops.Template.Model;
using Jalritor.Integracoes.AzureDevops.WorkItem.Entidades;
using System;
using System.Collections.Generic;
using System.Text;

namespace Jalritor.Integracoes.AzureDevops
{
    public class AzureDevops
    {
        /// <summary>
        /// Kept for the object's lifetime and handed to every worker. After the constructor has
        /// run, its TokenAcesso no longer holds the raw token.
        /// </summary>
        ConfiguracoesAzureDevops _configuracoesAzureDevops { get; set; }
        public AzureDevops(ConfiguracoesAzureDevops configuracoesAzureDevops)
        {
            this._configuracoesAzureDevops = configuracoesAzureDevops;
            // Replaces the raw token with Base64 of the ASCII text ":token" (an empty user name,
            // then the token), which is the value the workers pass to asAuthenticationHeaderBasic.
            // For a token "abc" the stored value becomes "OmFiYw==". The caller's configuration
            // object is changed in place.
            this._configuracoesAzureDevops.TokenAcesso = Convert.ToBase64String(Encoding.ASCII.GetBytes(String.Format("{0}:{1}", "", configuracoesAzureDevops.TokenAcesso)));
        }

        #region [METODOS PUBLICOS]

        #region [SPRINT]

        public int IntegrarSprint(Sprint.Entidades.Sprint sprint)
        {
            Sprint.IntegrarSprint IntegrarSprint = new Sprint.IntegrarSprint(this._configuracoesAzureDevops);
            return IntegrarSprint.Integrar(sprint);
        }

        #endregion

        #region [WORKITEM]

        /// <summary>
        /// Returns the CRM activity code stored on the work item. The worker throws when the item
        /// is missing or its code is 0.
        /// </summary>
        public int RetornaCodigoAtividadeCRM(int idWorkItem)
        {
            WorkItem.IntegrarWorkItem IntegrarWorkItem = new WorkItem.IntegrarWorkItem(this._configuracoesAzureDevops);
            return IntegrarWorkItem.RetornaCodigoAtividadesCRM(idWorkItem);
        }

        public List<Epic> RetornaEpics()
        {
            WorkItem.IntegrarWorkItem IntegrarWorkItem = new WorkItem.IntegrarWorkItem(this._configuracoesAzureDevops);
            return IntegrarWorkItem.RetornaEpics();
        }

        public List<Feature> RetornaFeature(int idEpic)
        {
            WorkItem.IntegrarWorkItem IntegrarWorkItem = new WorkItem.IntegrarWorkItem(this._configuracoesAzureDevops);
            return IntegrarWorkItem.RetornaFeature(idEpic);
        }

        /// <summary>
        /// When somenteValidarCampos is true, only the field checks run and 0 is returned.
        /// Otherwise a work item with Id 0 is validated and created, and its new id is returned.
        /// Any other Id is updated and 0 is returned.
        /// </summary>
        public int IntegrarWorkItem(WorkItem.Entidades.WorkItem workItem, bool somenteValidarCampos = false)
        {
            WorkItem.IntegrarWorkItem IntegrarWorkItem = new WorkItem.IntegrarWorkItem(this._configuracoesAzureDevops);

            return IntegrarWorkItem.Integrar(workItem, somenteValidarCampos);
        }

        #endregion

        #region [AREA PATH]

        public List<AreaPath.Entidades.AreaPath> RetornaAreaPath()
        {
            AreaPath.IntegrarAreaPath IntegrarAreaPath = new AreaPath.IntegrarAreaPath(this._configuracoesAzureDevops);
            return IntegrarAreaPath.RetornaAreaPath();
        }

        #endregion

        #region [TEMPLATE]

        public TemplateResponse RetornaTemplate_Analise(WorkItem.Entidades.TipoWorkItem tipoWorkItem)
        {
            Template.IntegrarTemplate IntegrarTemplate = new Template.IntegrarTemplate(this._configuracoesAzureDevops);
            return IntegrarTemplate.RetornaTemplate(Template.IntegrarTemplate.TipoTemplate.Analise, tipoWorkItem);
        }
        public TemplateResponse RetornaTemplate_Desenvolvimento(WorkItem.Entidades.TipoWorkItem tipoWorkItem)
        {
            Template.IntegrarTemplate IntegrarTemplate = new Template.IntegrarTemplate(this._configuracoesAzureDevops);
            return IntegrarTemplate.RetornaTemplate(Template.IntegrarTemplate.TipoTemplate.Dev, tipoWorkItem);
        }
        public TemplateResponse RetornaTemplate_Teste(WorkItem.Entidades.TipoWorkItem tipoWorkItem)
        {
            Template.IntegrarTemplate IntegrarTemplate = new Template.IntegrarTemplate(this._configuracoesAzureDevops);
            return IntegrarTemplate.RetornaTemplate(Template.IntegrarTemplate.TipoTemplate.Teste, tipoWorkItem);
        }

        #endregion

        #region [PULLREQUEST]

        public void AprovarPullRequest(int idPullRequest)
        {
            PullRequest.AprovarPullRequest AprovarPullRequest = new PullRequest.AprovarPullRequest(this._configuracoesAzureDevops);
            AprovarPullRequest.PutAprovarPullRequest(idPullRequest);
        }

        #endregion

        #endregion

    }
}
