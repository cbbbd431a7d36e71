/*
 * Reads two lookup lists from the SISDEV service, seed categories and the cultivars of one
 * species, and maps both to code-and-description pairs. Each public method calls its private
 * getter, which sends an authenticated GET and deserializes the body into Model.Sementes; the
 * mapping then copies id into Cod. Every kind of failure is handed to SISDEVHelper.TrataErro with
 * Origem.None. The two lookups share only the configuration given to the constructor.
 */
using Evvavex.Serialization.Json;
using Jalritor.Integracoes.Agrotoxicos.Entidades;
using Jalritor.Integracoes.Agrotoxicos.SISDEV.Entidades;
using Jalritor.Integracoes.Agrotoxicos.SISDEV.Sementes.Model;
using Jalritor.Util.API;
using Jalritor.Util.API.Entidades;
using Jalritor.Util.UI.Mensagens.Exception;
using System;
using System.Collections.Generic;
using System.Net;

namespace Jalritor.Integracoes.Agrotoxicos.SISDEV.Sementes
{
    class IntegrarSementes
    {
        private ConfiguracoesSISDEV _configuracoesSISDEV;

        internal IntegrarSementes(ConfiguracoesSISDEV configuracoesSISDEV)
        {
            _configuracoesSISDEV = configuracoesSISDEV;
        }

        internal List<CategoriaSementes> RetornaCategoriaSementes()
        {
            List<CategoriaSementes> retorno = new List<CategoriaSementes>();
            try
            {
                List<Model.Sementes> diagnosticosIntegrar = GetCategoriaSementes();

                foreach (Model.Sementes diagnosticoIntegrar in diagnosticosIntegrar)
                {
                    // Descricao is id and nome joined by " - ", so id 4 with nome "C1" gives "4 -
                    // C1".
                    retorno.Add(new CategoriaSementes
                    {
                        Cod = diagnosticoIntegrar.id,
                        Descricao = string.Format("{0} - {1}",diagnosticoIntegrar.id,diagnosticoIntegrar.nome)
                    });
                }
            }
            catch (RegraDeNegocioException ex) { SISDEVHelper.TrataErro(ex.Message, Origem.None); }
            catch (WebException ex) { SISDEVHelper.TrataErro(ex, Origem.None); }
            catch (Exception ex) { SISDEVHelper.TrataErro(ex.Message, Origem.None); }
            // Reached on failure only if TrataErro does not throw; the list then has the items
            // mapped before the failure, or none if the request failed.
            return retorno;

        }

        /// <summary>
        /// The species code goes into the request path unchecked, so 0 or a negative value is sent
        /// as written.
        /// </summary>
        internal List<ProdutoSementes> RetornaProdutoSementes(int codIntegracaoEstadualEspecie)
        {
            List<ProdutoSementes> retorno = new List<ProdutoSementes>();
            try
            {
                List<Model.Sementes> produtosIntegrar = GetProdutoSementes(codIntegracaoEstadualEspecie);

                foreach (Model.Sementes produtoIntegrar in produtosIntegrar)
                {
                    // Same id and nome format as the categories: id 9 with "V" gives "9 - V".
                    retorno.Add(new ProdutoSementes
                    {
                        Cod = produtoIntegrar.id,
                        Descricao = string.Format("{0} - {1}", produtoIntegrar.id, produtoIntegrar.nome)
                    });
                }
            }
            catch (RegraDeNegocioException ex) { SISDEVHelper.TrataErro(ex.Message, Origem.None); }
            catch (WebException ex) { SISDEVHelper.TrataErro(ex, Origem.None); }
            catch (Exception ex) { SISDEVHelper.TrataErro(ex.Message, Origem.None); }
            // An empty list here can mean either no cultivars or a failure absorbed by TrataErro.
            return retorno;
        }


        private List<Model.Sementes> GetCategoriaSementes()
        {
            string apiUrl = "/categoriaSementes/list";
            ParameterHeader header = SISDEVHelper.RetornaParameterHeader();
            // Each request gets the header from SISDEVHelper.RetornaParameterHeader and Basic
            // authentication with the configured Token.
            string result = new Comunicacao(_configuracoesSISDEV.UrlBase, apiUrl, "").asParameterHeader(header).asAuthenticationHeaderBasic(_configuracoesSISDEV.Token).GetAsync();
            return JsonHelper.DeserializeObjectList<Model.Sementes>(result);
        }

        private List<Model.Sementes> GetProdutoSementes(int codIntegracaoEstadualCultura)
        {
            // For code 12 the path is /cultivar/especie/12.
            string apiUrl = string.Format("/cultivar/especie/{0}", codIntegracaoEstadualCultura);
            ParameterHeader header = SISDEVHelper.RetornaParameterHeader();
            string result = new Comunicacao(_configuracoesSISDEV.UrlBase, apiUrl, "").asParameterHeader(header).asAuthenticationHeaderBasic(_configuracoesSISDEV.Token).GetAsync();
            return JsonHelper.DeserializeObjectList<Model.Sementes>(result);
        }

    }


}
