/*
 * Fetches the project's top-level area nodes from Azure DevOps and turns each child node into an
 * AreaPath entity. GetAreaPath builds the classification-nodes request from the shared
 * configuration, sends it with basic authentication using the access token, and deserializes the
 * reply. RetornaAreaPath then maps each child to an entity and routes any failure to
 * AzureDevopsHelper.TrataErro.
 */
using Evvavex.Serialization.Json;
using Jalritor.Integracoes.AzureDevops.AreaPath.Entidades;
using Jalritor.Integracoes.AzureDevops.AreaPath.Model;
using Jalritor.Integracoes.AzureDevops.Entidades;
using Jalritor.Util.API;
using Jalritor.Util.UI.Mensagens.Exception;
using System;
using System.Collections.Generic;
using System.Net;

namespace Jalritor.Integracoes.AzureDevops.AreaPath
{
    internal class IntegrarAreaPath
    {
        private ConfiguracoesAzureDevops _configuracoesAzureDevops;

        internal IntegrarAreaPath(ConfiguracoesAzureDevops configuracoesAzureDevops)
        {
            _configuracoesAzureDevops = configuracoesAzureDevops;
        }

        internal List<Entidades.AreaPath> RetornaAreaPath()
        {
            List<Entidades.AreaPath> listaRetorno = new List<Entidades.AreaPath>();
            try
            {
                AreaPathResponse areaPathResponse = GetAreaPath();
                foreach (Model.AreaPath item in areaPathResponse.areaPaths)
                {
                    // With root name Proj and child Vendas, Valor becomes \Proj\Vendas and
                    // Descricao becomes Vendas.
                    listaRetorno.Add(new Entidades.AreaPath() { Valor = string.Format("\\{0}\\{1}", areaPathResponse.name, item.Area), Descricao = item.Area });
                }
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

            // If TrataErro returns instead of throwing, the caller gets only the entries added
            // before the failure, which may be none.
            return listaRetorno;
        }

        private AreaPathResponse GetAreaPath()
        {
            // $depth=1 limits the reply to the root node and its direct children, so deeper areas
            // are never listed.
            string endpoint = string.Format("{0}/{1}/_apis/wit/classificationnodes/areas?$depth=1&api-version=6.0", _configuracoesAzureDevops.Organizacao, _configuracoesAzureDevops.Projeto);

            string retorno = new Comunicacao(_configuracoesAzureDevops.UrlBase, endpoint, "").asAuthenticationHeaderBasic(_configuracoesAzureDevops.TokenAcesso).GetAsync();

            return JsonHelper.DeserializeObject<AreaPathResponse>(retorno);
        }
    }
}
