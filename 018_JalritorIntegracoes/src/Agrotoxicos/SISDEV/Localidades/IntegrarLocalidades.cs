/*
 * Looks up the properties registered under a CPF or CNPJ in the SISDEV service and maps each one
 * to a Localidade keyed by its id. RetornaLocalidades checks and normalizes the number and Get
 * sends the authenticated request, treating an empty body as not found. Failures after validation
 * go to SISDEVHelper.TrataErro.
 */
using Evvavex.Serialization.Json;
using Evvavex.Util;
using Jalritor.Integracoes.Agrotoxicos.Entidades;
using Jalritor.Integracoes.Agrotoxicos.SISDEV.Entidades;
using Jalritor.Util.API;
using Jalritor.Util.API.Entidades;
using Jalritor.Util.UI.Mensagens.Exception;
using System;
using System.Collections.Generic;
using System.Net;

namespace Jalritor.Integracoes.Agrotoxicos.SISDEV.Localidades
{
    class IntegrarLocalidades
    {
        private ConfiguracoesSISDEV _configuracoesSISDEV;

        internal IntegrarLocalidades(ConfiguracoesSISDEV configuracoesSISDEV)
        {
            _configuracoesSISDEV = configuracoesSISDEV;
        }

        internal List<Localidade> RetornaLocalidades(string CPFCNPJ)
        {
            // A blank number is rejected before the try, so this exception reaches the caller
            // directly and does not go through TrataErro.
            if (string.IsNullOrWhiteSpace(CPFCNPJ)) throw new Exception("Para consultar a localidade é necessário informar um CPF ou CNPJ.");
            CPFCNPJ = TextoHelper.SomenteNumeros(CPFCNPJ);
            List<Localidade> retorno = new List<Localidade>();
            try
            {
                List<Model.Localidade> localidades = Get(CPFCNPJ);
                foreach (Model.Localidade localidade in localidades)
                {
                    // Descricao is id, nome and municipio joined by " - ": id 5 with "X" and "Y"
                    // gives "5 - X - Y".
                    retorno.Add(new Localidade
                    {
                        Cod = localidade.id,
                        Descricao = string.Format("{0} - {1} - {2}", localidade.id, localidade.nome, localidade.municipio)
                    });
                }
            }
            catch (RegraDeNegocioException ex) { SISDEVHelper.TrataErro(ex.Message, Origem.None); }
            catch (WebException ex) { SISDEVHelper.TrataErro(ex, Origem.None); }
            catch (Exception ex) { SISDEVHelper.TrataErro(ex.Message, Origem.None); }
            return retorno;

        }


        private List<Model.Localidade> Get(string CPFCNPJ)
        {
            // The number goes into the path after SomenteNumeros: 12345678000190 gives
            // /propriedade/cpfCnpj/12345678000190.
            string apiUrl = string.Format("/propriedade/cpfCnpj/{0}", CPFCNPJ);
            ParameterHeader header = SISDEVHelper.RetornaParameterHeader();
            string result = new Comunicacao(_configuracoesSISDEV.UrlBase, apiUrl, "").asParameterHeader(header).asAuthenticationHeaderBasic(_configuracoesSISDEV.Token).GetAsync();
            // An empty body counts as no property found. This exception is caught by the general
            // catch in RetornaLocalidades and handed to TrataErro.
            if (result == "") throw new Exception("Propriedade não encontrada para o CPF/CNPJ: " + CPFCNPJ);
            return JsonHelper.DeserializeObjectList<Model.Localidade>(result);
        }

    }


}
