/*
 * Sends a GET to /tipoAplicacao/list under UrlBase with the JSON Accept header and Basic
 * authentication, and maps each record's id and descricao to Cod and Descricao. Every catch calls
 * TrataErro with geraException left at true, so any failure is raised again as a plain Exception
 * carrying the trimmed message, or an error page's title. Even a RegraDeNegocioException leaves as
 * a plain Exception. The list is returned only when the whole fetch and mapping succeed.
 */
using Evvavex.Serialization.Json;
using Jalritor.Integracoes.Agrotoxicos.Entidades;
using Jalritor.Integracoes.Agrotoxicos.SISDEV.Entidades;
using Jalritor.Util.API;
using Jalritor.Util.API.Entidades;
using Jalritor.Util.UI.Mensagens.Exception;
using System;
using System.Collections.Generic;
using System.Net;

namespace Jalritor.Integracoes.Agrotoxicos.SISDEV.TiposAplicacoes
{
    /// <summary>
    /// Fetches the application types list (the codes a prescription's diagnosis sends as
    /// codTipoAplicacao) and maps it to code and description pairs, like the crop list.
    /// </summary>
    class IntegrarTiposAplicacoes
    {
        private ConfiguracoesSISDEV _configuracoesSISDEV;

        internal IntegrarTiposAplicacoes(ConfiguracoesSISDEV configuracoesSISDEV)
        {
            _configuracoesSISDEV = configuracoesSISDEV;
        }

        internal List<TipoAplicacao> RetornaTiposAplicacoes()
        {
            List<TipoAplicacao> retorno = new List<TipoAplicacao>();
            try
            {
                // Get runs once; a failure in it or in mapping leaves retorno partly filled, but
                // the catch below throws before it could be returned.
                foreach (Model.TiposAplicacoes tipoIntegrar in Get())
                    retorno.Add(new TipoAplicacao { Cod = tipoIntegrar.id, Descricao = tipoIntegrar.descricao });
            }
            catch (RegraDeNegocioException ex) { SISDEVHelper.TrataErro(ex.Message, Origem.None); }
            catch (WebException ex) { SISDEVHelper.TrataErro(ex, Origem.None); }
            catch (Exception ex) { SISDEVHelper.TrataErro(ex.Message, Origem.None); }
            return retorno;
        }

        private List<Model.TiposAplicacoes> Get()
        {
            string apiUrl = "/tipoAplicacao/list";
            ParameterHeader header = SISDEVHelper.RetornaParameterHeader();
            // The Basic header uses Token from the SISDEV configuration, which the dispatcher does
            // not set.
            string result = new Comunicacao(_configuracoesSISDEV.UrlBase, apiUrl, "").asParameterHeader(header).asAuthenticationHeaderBasic(_configuracoesSISDEV.Token).GetAsync();
            return JsonHelper.DeserializeObjectList<Model.TiposAplicacoes>(result);
        }
    }
}
