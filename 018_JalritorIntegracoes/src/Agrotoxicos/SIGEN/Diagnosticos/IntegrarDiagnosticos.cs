/*
 * Fetches the pest list from SIGEN and turns it into the shared Diagnostico entities.
 * RetornaDiagnosticos calls Get, which sends a GET to /Praga/Pesquisar on the configured UrlBase
 * with no session header and reads the pragas list from the JSON. RetornaDiagnosticos then maps
 * each pest to a code and a text label. Any error is passed to SIGENHelper.TrataErro with
 * Origem.None, and the list built so far is returned.
 */
using Evvavex.Serialization.Json;
using Jalritor.Integracoes.Agrotoxicos.SIGEN.Diagnosticos.Model;
using Jalritor.Integracoes.Agrotoxicos.SIGEN.Entidades;
using Jalritor.Util.API;
using Jalritor.Util.UI.Mensagens.Exception;
using System;
using System.Collections.Generic;
using System.Net;

namespace Jalritor.Integracoes.Agrotoxicos.SIGEN.Diagnosticos
{
    internal class IntegrarDiagnosticos
    {
        private ConfiguracoesSIGEN _configuracoesSIGEN;

        internal IntegrarDiagnosticos(ConfiguracoesSIGEN configuracoesSIGEN)
        {
            _configuracoesSIGEN = configuracoesSIGEN;
        }

        internal List<Integracoes.Agrotoxicos.Entidades.Diagnostico> RetornaDiagnosticos()
        {
            List<Integracoes.Agrotoxicos.Entidades.Diagnostico> diagnosticos = new List<Integracoes.Agrotoxicos.Entidades.Diagnostico>();
            try
            {
                List<Model.Praga> praga = Get();

                foreach (Model.Praga item in praga)
                {
                    // Cod is the pest id, and Descricao puts that id before the scientific name,
                    // so idPraga 12 with name X gives "12 - X".
                    diagnosticos.Add(
                        new Integracoes.Agrotoxicos.Entidades.Diagnostico
                        {
                            Cod = item.idPraga,
                            Descricao = $"{item.idPraga} - {item.nmCientificoPraga}"
                        }
                    );
                }
            }
            catch (RegraDeNegocioException ex)
            {
                // All three catches pass true to TrataErro. If the response has no pragas list,
                // the foreach throws and the general catch handles it.
                SIGENHelper.TrataErro(ex.Message, Origem.None, true);
            }
            catch (WebException exw)
            {
                SIGENHelper.TrataErro(exw, Origem.None, true);
            }
            catch (Exception ex)
            {
                SIGENHelper.TrataErro(ex.Message, Origem.None, true);
            }

            return diagnosticos;
        }

        private List<Model.Praga> Get()
        {
            string endPoint = $"/Praga/Pesquisar";

            string resultado = new Comunicacao(_configuracoesSIGEN.UrlBase, endPoint, "").GetAsync();

            return JsonHelper.DeserializeObject<Model.Diagnosticos>(resultado).pragas;
        }
    }
}
