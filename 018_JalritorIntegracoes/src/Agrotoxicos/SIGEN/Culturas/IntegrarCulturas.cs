/*
 * Fetches the crop list from the SIGEN /Cultura/Pesquisar endpoint and maps it to shared Cultura
 * entities. RetornaCulturas calls Get, which requests the configured base URL plus that path and
 * deserializes the reply, then converts each item. Failures go to SIGENHelper.TrataErro, and the
 * list built so far is returned.
 */
using System;
using System.Collections.Generic;
using Evvavex.Serialization.Json;
using Jalritor.Util.API;
using Jalritor.Util.UI.Mensagens.Exception;
using Jalritor.Integracoes.Agrotoxicos.Entidades;
using Jalritor.Integracoes.Agrotoxicos.SIGEN.Entidades;


namespace Jalritor.Integracoes.Agrotoxicos.SIGEN.Culturas
{
    class IntegrarCulturas
    {
        private ConfiguracoesSIGEN _configuracoesSIGEN { get; set; }

        internal IntegrarCulturas(ConfiguracoesSIGEN configuracoesSIGEN)
        {
            _configuracoesSIGEN = configuracoesSIGEN;
        }

        internal List<Cultura> RetornaCulturas()
        {
            var listaRetorno = new List<Cultura>();

            try
            {
                var listaCulturas = Get();

                // A null list here makes the foreach throw a NullReferenceException, which the
                // final catch handles.
                foreach (var item in listaCulturas)
                {
                    // Descricao joins the id and the common name, so id 12 with name Soja gives
                    // "12 - Soja".
                    listaRetorno.Add(new Cultura
                    {
                        Cod = item.idNomeComumEspecieVegetal,
                        Descricao = string.Format("{0} - {1}", item.idNomeComumEspecieVegetal, item.nmComumEspecieVegetal)
                    });
                }
            }
            catch (RegraDeNegocioException erro)
            {
                SIGENHelper.TrataErro(erro.Message);
            }
            catch (System.Net.WebException erroWeb)
            {
                SIGENHelper.TrataErro(erroWeb);
            }
            catch (Exception erro)
            {
                SIGENHelper.TrataErro(erro.Message);
            }

            return listaRetorno;
        }

        private List<Model.Cultura> Get()
        {
            var controller = "/Cultura/Pesquisar";

            var resultado = new Comunicacao(_configuracoesSIGEN.UrlBase, controller).GetAsync();

            return JsonHelper.DeserializeObject<Model.Culturas>(resultado).culturas;
        }
    }
}
