/*
 * Lists PlugSign folders. It sends a GET to /folders with the PlugSign parameter header and a
 * bearer token, reads the reply into PastaRetorno and maps each entry to a Pasta entity with its
 * id and name. Request and parsing failures become RegraDeNegocioException with only the message,
 * while the mapping loop runs outside that try.
 */
using System.Collections.Generic;
using Jalritor.Integracoes.PlugSign.Entidades;
using Jalritor.Integracoes.PlugSign.Pasta.Model;
using Jalritor.Util.API;
using Jalritor.Util.API.Entidades;
using Jalritor.Util.UI.Mensagens.Exception;
using System;
using Evvavex.Serialization.Json;

namespace Jalritor.Integracoes.PlugSign.Pasta
{
    public class ConsultarPastas
    {
        #region Váriaveis
        private ConfiguracoesPlugSign _configuracoesPlugSign;
        #endregion

        #region Construtores
        public ConsultarPastas(ConfiguracoesPlugSign configuracoesPlugSign)
        {
            _configuracoesPlugSign = configuracoesPlugSign;
        }
        #endregion

        #region Métodos Privados
        public List<Entidades.Pasta> Consultar(string token)
        {
            List<Entidades.Pasta> Pastas = new List<Entidades.Pasta>();

            PastaRetorno ListaPastaRetorno = GetPastas(token);

            // An empty Data list gives an empty result, and entries keep the API's order.
            foreach(Model.Data data in ListaPastaRetorno.Data)
            {
                // In this reply folder is the folder's name as a string, unlike the document
                // reply, where folder is an object.
                Entidades.Pasta Pasta = new Entidades.Pasta()
                {
                    IdPasta = data.id,
                    Descricao = data.folder
                };
                Pastas.Add(Pasta);
            }
            return Pastas;
        }

        private PastaRetorno GetPastas(string token)
        {

            try
            {   
                // string.Format with no arguments just returns "/folders".
                string url = string.Format("/folders"); 

                ParameterHeader parameter = PlugSignHelper.RetornaParameterHeader();

                string ResultPasta = new Comunicacao(_configuracoesPlugSign.UrlBase, url, "")
                    .asParameterHeader(parameter)
                    .asAuthenticationHeaderBaerer(token)
                    .GetAsync();

                PastaRetorno ListaPastaRetorno = JsonHelper.DeserializeObject<PastaRetorno>(ResultPasta);

                return ListaPastaRetorno;
            }
            catch (Exception ex)
            {
                throw new RegraDeNegocioException(ex.Message);
            }
        }
        #endregion
    }
}
