/*
 * Looks up a Brazilian postal code on the ViaCEP JSON service and maps the answer onto Endereco.
 * ConsultarCep blocks on the HTTP call and treats both error statuses and the service's erro flag
 * as failures. It wraps every failure in one Exception, and ValidaCep reuses it.
 */
using Evvavex.Serialization.Json;
using Newtonsoft.Json;
using Newtonsoft.Json.Linq;
using System;
using System.Net.Http;

namespace Evvavex.ClienteInfo.ConsultaEndereco
{
    public class ViaCep
    {
        private const string BaseUrl = "https://viacep.com.br/ws/";


        public Endereco ConsultarCep(string cep)
        {
            // cep is appended as given, with no trimming or removal of a hyphen.
            string url = BaseUrl + cep + "/json/";

            using (var client = new HttpClient())
            {
                try
                {
                    System.Net.ServicePointManager.SecurityProtocol = System.Net.SecurityProtocolType.Tls12;
                    // .Result waits synchronously. EnsureSuccessStatusCode throws for any non-2xx
                    // status, which the catch below wraps.
                    var response = client.GetAsync(url).Result;

                    response.EnsureSuccessStatusCode();
                    var content = response.Content.ReadAsStringAsync().Result;
                    // ViaCEP can answer an unknown CEP with a successful status and an "erro"
                    // flag. The flag is read from the parsed JSON, as a boolean or a quoted value.
                    var json = JObject.Parse(content);
                    var erro = json["erro"];
                    if (erro != null && string.Equals(erro.ToString(), "true", StringComparison.OrdinalIgnoreCase))
                    {
                        throw new Exception("CEP não encontrado");
                    }
                    return JsonHelper.DeserializeObject<Endereco>(json);
                }
                catch (Exception error)
                {
                    // Every failure, including the not-found case, gets the same prefix and keeps
                    // the original exception as InnerException.
                    throw new Exception("Ocorreu um erro na consulta do CEP: " + error.Message, error);
                }
            }
        }

        public bool ValidaCep(string cep)
        {
            try
            {
                Endereco endereco = ConsultarCep(cep);
                // A CEP that is not found throws here instead of returning false, so callers must
                // catch the exception to detect it.
                return endereco != null;
            }
            catch (Exception ex)
            {
                throw new Exception(ex.Message, ex);
            }

        }

        public class Endereco
        {
            [JsonProperty("cep")]
            public string CEP { get; set; }

            [JsonProperty("logradouro")]
            public string Logradouro { get; set; }

            [JsonProperty("complemento")]
            public string Complemento { get; set; }

            [JsonProperty("bairro")]
            public string Bairro { get; set; }

            [JsonProperty("localidade")]
            public string Cidade { get; set; }

            [JsonProperty("uf")]
            public string UF { get; set; }

            /// <summary>
            /// Starts at 0, which it keeps when deserialization does not set it.
            /// </summary>
            [JsonProperty("ibge")]
            public int CodigoIBGE { get; set; } = 0;

            [JsonProperty("ddd")]
            public string DDD { get; set; }

        }
    }
}
