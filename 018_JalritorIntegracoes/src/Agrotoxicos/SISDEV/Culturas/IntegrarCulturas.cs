/*
 * Fetches the /especie/list entries from the SISDEV service and maps each to a Cultura whose Cod
 * is the remote id. Get sends the authenticated request and deserializes the body; RetornaCulturas
 * maps the result and sends any failure to SISDEVHelper.TrataErro.
 */
using Evvavex.Serialization.Json;
using Jalritor.Integracoes.Agrotoxicos.Entidades;
using Jalritor.Integracoes.Agrotoxicos.SISDEV.Culturas.Model;
using Jalritor.Integracoes.Agrotoxicos.SISDEV.Entidades;
using Jalritor.Util.API;
using Jalritor.Util.API.Entidades;
using Jalritor.Util.UI.Mensagens.Exception;
using System;
using System.Collections.Generic;
using System.Net;

namespace Jalritor.Integracoes.Agrotoxicos.SISDEV.Culturas
{
    class IntegrarCulturas
    {
        private ConfiguracoesSISDEV _configuracoesSISDEV;

        internal IntegrarCulturas(ConfiguracoesSISDEV configuracoesSISDEV)
        {
            _configuracoesSISDEV = configuracoesSISDEV;
        }

        internal List<Cultura> RetornaCulturas()
        {
            List<Cultura> retorno = new List<Cultura>();
            try
            {
                List<Model.Culturas> culturasIntegrar = Get();

                foreach (Model.Culturas culturaIntegrar in culturasIntegrar)
                {
                    // Descricao joins id, nomeComum and nomeCientifico with " - ". For example, id
                    // 7 with "A" and "B" gives "7 - A - B", and a null name leaves an empty slot.
                    retorno.Add(new Cultura
                    {
                        Cod = culturaIntegrar.id,
                        Descricao = string.Format("{0} - {1} - {2}",culturaIntegrar.id,culturaIntegrar.nomeComum, culturaIntegrar.nomeCientifico)
                    });
                }
            }
            catch (RegraDeNegocioException ex) { SISDEVHelper.TrataErro(ex.Message, Origem.None); }
            catch (WebException ex) { SISDEVHelper.TrataErro(ex, Origem.None); }
            catch (Exception ex) { SISDEVHelper.TrataErro(ex.Message, Origem.None); }
            // Reached on failure only if TrataErro returns instead of throwing. The list then
            // holds what was mapped before the failure, which is nothing when Get failed.
            return retorno;

        }


        private List<Model.Culturas> Get()
        {
            string apiUrl = "/especie/list";
            ParameterHeader header = SISDEVHelper.RetornaParameterHeader();
            // The configuration supplies both the base URL and the Basic token, so TipoAmbiente
            // decides host and credentials together; the extra header comes from
            // SISDEVHelper.RetornaParameterHeader.
            string result = new Comunicacao(_configuracoesSISDEV.UrlBase, apiUrl, "").asParameterHeader(header).asAuthenticationHeaderBasic(_configuracoesSISDEV.Token).GetAsync();
            return JsonHelper.DeserializeObjectList<Model.Culturas>(result);
        }


    }


}
