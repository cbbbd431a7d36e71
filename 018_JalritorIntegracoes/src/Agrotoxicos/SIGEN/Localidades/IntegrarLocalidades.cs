/*
 * Looks up SIGEN localities for one city, identified by its IBGE code, and converts them to the
 * shared Localidade entities. RetornaLocalidades checks the code and then calls Get. Get sends a
 * GET with no session header to /LocalidadeOutrosEstados/Pesquisar, with the code in the query
 * string, and reads the localidades list from the JSON. RetornaLocalidades then builds one
 * labelled entry per locality. Errors during the request or the mapping go to
 * SIGENHelper.TrataErro with Origem.None, and the list built so far is returned.
 */
using Evvavex.Serialization.Json;
using Jalritor.Integracoes.Agrotoxicos.SIGEN.Entidades;
using Jalritor.Util.API;
using Jalritor.Util.UI.Mensagens.Exception;
using System;
using System.Collections.Generic;
using System.Net;

namespace Jalritor.Integracoes.Agrotoxicos.SIGEN.Localidades
{
    internal class IntegrarLocalidades
    {
        private ConfiguracoesSIGEN _configuracoesSIGEN;

        internal IntegrarLocalidades(ConfiguracoesSIGEN configuracoesSIGEN)
        {
            _configuracoesSIGEN = configuracoesSIGEN;
        }

        internal List<Integracoes.Agrotoxicos.Entidades.Localidade> RetornaLocalidades(int codCidadeIBGE)
        {
            // The zero check sits outside the try, so a missing code throws straight to the caller
            // instead of going through TrataErro. Negative codes are not rejected here.
            if (codCidadeIBGE == 0)
                throw new Exception("Para consultar a localidade é necessário informar o código do IBGE.");

            List<Integracoes.Agrotoxicos.Entidades.Localidade> localidades = new List<Integracoes.Agrotoxicos.Entidades.Localidade>();
            try
            {
                List<Model.Localidade> localidadesSIGEN = Get(codCidadeIBGE);

                foreach (Model.Localidade localidade in localidadesSIGEN)
                {
                    // Descricao joins the id, the city name and the locality name, so id 5 in city
                    // A with locality B gives "5 - A - B". The nrCodigoIBGE field of the response
                    // is not used.
                    localidades.Add(
                        new Integracoes.Agrotoxicos.Entidades.Localidade
                        {
                            Cod = localidade.idLocalidade,
                            Descricao = $"{localidade.idLocalidade} - {localidade.nmMunicipio} - {localidade.nmlocalidade}"
                        }
                    );
                }
            }
            catch (RegraDeNegocioException ex)
            {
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

            return localidades;
        }

        private List<Model.Localidade> Get(int codCidadeIBGE)
        {
            string endPoint = $"/LocalidadeOutrosEstados/Pesquisar?nrCodigoIBGE={codCidadeIBGE}";

            string resultado = new Comunicacao(_configuracoesSIGEN.UrlBase, endPoint, "").GetAsync();
            
            return JsonHelper.DeserializeObject<Model.Localidades>(resultado).localidades;
        }
    }
}
