/*
 * Fetches the /praga/list entries from the SISDEV service and turns each into a Diagnostico keyed
 * by the remote id. Get performs the authenticated request and deserialization;
 * RetornaDiagnosticos maps the items and passes every kind of failure to SISDEVHelper.TrataErro
 * with Origem.None.
 */
using Evvavex.Serialization.Json;
using Jalritor.Integracoes.Agrotoxicos.Entidades;
using Jalritor.Integracoes.Agrotoxicos.SISDEV.Diagnosticos.Model;
using Jalritor.Integracoes.Agrotoxicos.SISDEV.Entidades;
using Jalritor.Util.API;
using Jalritor.Util.API.Entidades;
using Jalritor.Util.UI.Mensagens.Exception;
using System;
using System.Collections.Generic;
using System.Net;

namespace Jalritor.Integracoes.Agrotoxicos.SISDEV.Diagnosticos
{
    class IntegrarDiagnosticos
    {
        private ConfiguracoesSISDEV _configuracoesSISDEV;

        internal IntegrarDiagnosticos(ConfiguracoesSISDEV configuracoesSISDEV)
        {
            _configuracoesSISDEV = configuracoesSISDEV;
        }

        internal List<Diagnostico> RetornaDiagnosticos()
        {
            List<Diagnostico> retorno = new List<Diagnostico>();
            try
            {
                List<Model.Diagnosticos> diagnosticosIntegrar = Get();

                foreach (Model.Diagnosticos diagnosticoIntegrar in diagnosticosIntegrar)
                {
                    // Descricao is id, nome and nomeComum joined by " - ": id 3 with "X" and "Y"
                    // gives "3 - X - Y"; a null name becomes an empty slot.
                    retorno.Add(new Diagnostico
                    {
                        Cod = diagnosticoIntegrar.id,
                        Descricao = string.Format("{0} - {1} - {2}",diagnosticoIntegrar.id,diagnosticoIntegrar.nome, diagnosticoIntegrar.nomeComum)
                    });
                }
            }
            catch (RegraDeNegocioException ex) { SISDEVHelper.TrataErro(ex.Message, Origem.None); }
            catch (WebException ex) { SISDEVHelper.TrataErro(ex, Origem.None); }
            catch (Exception ex) { SISDEVHelper.TrataErro(ex.Message, Origem.None); }
            // If TrataErro does not throw, the caller gets a partial or empty list instead of an
            // error, so an empty result does not prove the service had no entries.
            return retorno;

        }


        private List<Model.Diagnosticos> Get()
        {
            string apiUrl = "/praga/list";
            ParameterHeader header = SISDEVHelper.RetornaParameterHeader();
            // Same request shape as the other SISDEV lookups: the helper header plus Basic
            // authentication with the configured Token, against the base URL chosen by
            // TipoAmbiente.
            string result = new Comunicacao(_configuracoesSISDEV.UrlBase, apiUrl, "").asParameterHeader(header).asAuthenticationHeaderBasic(_configuracoesSISDEV.Token).GetAsync();
            return JsonHelper.DeserializeObjectList<Model.Diagnosticos>(result);
        }


    }


}
