/*
 * Loads the integration's Azure DevOps settings from the database and asks the Azure DevOps client
 * for the configured project's area paths, turning any failure into a business-rule exception.
 */
using System;
using System.Collections.Generic;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.Integracoes.AzureDevops.Entidades;
using Jalritor.Util.UI.Mensagens.Exception;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.IntegracaoAzureDevops.WorkItems
{
    using Integracoes = Jalritor.Integracoes;
    /// <summary>
    /// Reads the area paths of the Azure DevOps project set up for the integration.
    /// </summary>
    public class IntegrarAreaPath
    {
        DataBaseEntities _db;

        public IntegrarAreaPath(DataBaseEntities db)
        {
            // With no context given, the class opens its own DataBaseEntities.
            if (db == null)
                _db = new DataBaseEntities();
            else
                _db = db;
        }

        public List<Integracoes.AzureDevops.AreaPath.Entidades.AreaPath> RetornaAreas()
        {
            try
            {
                // Settings are read again on each call, so a configuration change applies to the
                // next call.
                ConfiguracoesAzureDevops parametrosAzureDevops = new IntegracaoAzureDevops(_db).CarregaConfiguracoes();
                return new Integracoes.AzureDevops.AzureDevops(parametrosAzureDevops).RetornaAreaPath();
            }
            catch (Exception ex)
            {
                // The rethrown exception keeps the message and the inner exception of the one
                // caught.
                throw new RegraDeNegocioException(ex.Message, ex.InnerException);
            }
        }
    }
}
