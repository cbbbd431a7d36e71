/*
 * Builds the Azure DevOps connection settings from two sources. The access token comes from the
 * active user's record on the data context. The base URL, organization and project come from the
 * first row of the settings table.
 */
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.Integracoes.AzureDevops;
using Jalritor.Integracoes.AzureDevops.Entidades;
using System;
using System.Linq;
using System.Web;
using Jalritor.Util;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.IntegracaoAzureDevops
{
    public class IntegracaoAzureDevops
    {
        private DataBaseEntities _db { get; set; }
        /// <summary>
        /// Uses the given context so that its reads share the caller's unit of work; passing null
        /// makes the class open its own DataBaseEntities.
        /// </summary>
        public IntegracaoAzureDevops(DataBaseEntities db)
        {
            if (db != null)
                _db = db;
            else
                _db = new DataBaseEntities();
        }

        public ConfiguracoesAzureDevops CarregaConfiguracoes()
        {
            var tokenPAT = _db.UsuarioAtivo.TokenPATAzureDevops;

            // The token is checked before the settings table is queried, so a user without a token
            // stops here with a plain Exception.
            if (tokenPAT is null)
                throw new Exception("Token PAT, não informado no cadastro do usuário.");

            var config = _db.crm_TAB_ConfiguracoesAzureDevops
                .Select(conf => new
                {
                    conf.UrlAzureDevops,
                    conf.Organizacao,
                    conf.Projeto
                }).FirstOrDefault();

            // Each property is copied by hand from the anonymous projection, which reads only the
            // three needed columns.
            var configuracoesAzureDevops = new ConfiguracoesAzureDevops();
            configuracoesAzureDevops.UrlBase = config.UrlAzureDevops;
            configuracoesAzureDevops.TokenAcesso = tokenPAT;
            configuracoesAzureDevops.Organizacao = config.Organizacao;
            configuracoesAzureDevops.Projeto = config.Projeto;

            return configuracoesAzureDevops;
        }
    }
}
