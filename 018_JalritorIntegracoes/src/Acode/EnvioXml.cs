/*
 * Sends data to the remote capture API with a bearer token given at construction. Enviar posts a
 * zip as multipart form data. EnviarArquivoSemMovimento posts a JSON body to a separate route.
 * Both build a new Comunicacao per call, so instances share no connection state.
 */
using Evvavex.Serialization.Json;
using Jalritor.Integracoes.Acode.Entidades.EnvioXml;
using Jalritor.Util.API;
using System;
using System.Net.Http;

namespace Jalritor.Integracoes.Acode
{
    public class EnvioXml
    {
        private readonly string _urlBase;
        private readonly string _bearerToken;

        public EnvioXml(string bearerToken)
        {
            _urlBase = "https://api-captacao.egtec.app.br/api/v1/";
            _bearerToken = bearerToken;
        }

        public void Enviar(byte[] arquivo)
        {
            // The bytes are wrapped as given and labelled application/zip; nothing here checks
            // that they really are a zip.
            var byteArrayContent = new ByteArrayContent(arquivo);
            byteArrayContent.Headers.ContentType = new System.Net.Http.Headers.MediaTypeHeaderValue("application/zip");

            // Each upload gets a fresh GUID plus ".zip" as its file name. A second text part named
            // "type" declares the zip MIME type, and the bearer header is added last in the chain.
            Comunicacao comunicador = new Comunicacao(_urlBase, "captacao/arquivos", "")
                .addFormDataValue(byteArrayContent, "arquivos", Guid.NewGuid().ToString().Replace("_", "") + ".zip")
                .addFormDataValue(new StringContent("application/x-zip-compressed"), "type", "")
                .asAuthenticationHeaderBaerer(_bearerToken);

            comunicador.PostMultiPartFormData(null);
        }

        public void EnviarArquivoSemMovimento(EnvioSemMovimentoRequest request)
        {
            Comunicacao comunicador = new Comunicacao(_urlBase, "captacao/sem-movimento", "").asAuthenticationHeaderBaerer(_bearerToken);
            // The returned reply string is discarded, so this method reports nothing of the
            // server's answer.
            comunicador.PostJsonAsync(JsonHelper.SerializeObject(request), null);
        }
    }
}
