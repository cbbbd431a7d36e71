/*
 * Fetches a weight from the service's "/peso" resource through Comunicacao and returns the
 * top-level peso of the JSON reply. The base it receives already ends in "/api", which
 * SaturnoSmart appends. Any failure leaves as a plain Exception rather than the original type.
 */
using Jalritor.Integracoes.SaturnoSmart.Metodos.Peso.Entidades;
using Jalritor.Util.API;
using Evvavex.Serialization.Json;
using System;
using System.Net;

namespace Jalritor.Integracoes.SaturnoSmart.Metodos.Peso
{
    class Peso
    {
        private string webService;

        public Peso(string webService)
        {
            this.webService = webService;
        }

        internal int RetornaPeso()
        {
            string json = string.Empty;

            try
            {
                Comunicacao comunicacao = new Comunicacao(this.webService, "/peso", "");
                json = comunicacao.GetAsync();

                Entidades.Peso peso = JsonHelper.DeserializeObject<Entidades.Peso>(json);
                return peso.peso;
            }
            catch (WebException exception)
            {
                var message = exception.Message;
                // When a response is present, its body text replaces the WebException message. The
                // Exception thrown here is not caught by the catch below.
                if (exception.Response != null)
                    using (var reader = new System.IO.StreamReader(exception.Response.GetResponseStream()))
                        message = reader.ReadToEnd();
                throw new Exception(message);
            }
            catch (Exception exception)
            {
                // Any other failure leaves as a new Exception that keeps the original exception's
                // message and inner exception.
                Erro erro = null;
                try
                {
                    erro = JsonHelper.DeserializeObject<Erro>(json);
                    throw new Exception(erro.peso);
                }
                catch
                {
                    throw new Exception(exception.Message, exception.InnerException);
                }
            }
        }
    }
}
