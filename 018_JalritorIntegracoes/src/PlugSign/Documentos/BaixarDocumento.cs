namespace Jalritor.Integracoes.PlugSign.Documentos
{
    using Jalritor.Integracoes.PlugSign.Entidades;
    using System;
    using System.Net.Http;
    using System.Net.Http.Headers;

    /// <summary>
    /// Downloads a document's file as raw bytes through a direct HttpClient, since the body is
    /// binary and not JSON.
    /// </summary>
    internal class BaixarDocumento
    {
        #region Variáveis

        private ConfiguracoesPlugSign configuracoesPlugSign;

        #endregion Variáveis

        #region Construtores

        internal BaixarDocumento(ConfiguracoesPlugSign configuracoesPlugSign)
        {
            this.configuracoesPlugSign = configuracoesPlugSign;
        }

        #endregion Construtores

        #region Métodos

        internal byte[] Baixar(string chaveDocumento, string token)
        {
            // Obtém o conteúdo do documento e retorna como byte[]
            byte[] conteudoDocumento = GetDocumento(chaveDocumento, token);

            // Retorna o conteúdo do documento
            return conteudoDocumento;
        }

        /// <summary>
        /// Blocks on .Result, so calling this from a context with a synchronization context can
        /// deadlock. The key is appended unencoded to the path.
        /// </summary>
        private byte[] GetDocumento(string chaveDocumento, string token)
        {
            // Define a URL para baixar o arquivo
            string url = configuracoesPlugSign.UrlBase + "/files/download/" + chaveDocumento;

            // Realiza a requisição HTTP sem converter JSON
            using (var client = new HttpClient())
            {
                // The bearer token is set per client; a null or empty token still sends the
                // header.
                client.DefaultRequestHeaders.Authorization = new AuthenticationHeaderValue("Bearer", token);

                // Realiza a requisição GET e recebe a resposta
                var response = client.GetAsync(url).Result;

                // Verifica se a resposta foi bem-sucedida
                if (response.IsSuccessStatusCode)
                {
                    // Lê o conteúdo binário (byte[]) da resposta
                    var content = response.Content.ReadAsByteArrayAsync().Result;
                    // The whole file is buffered in memory before it is returned.
                    return content;
                }
                else
                {
                    // Lança uma exceção caso a resposta não seja bem-sucedida
                    throw new Exception(string.Format("Erro ao baixar o arquivo. Status: {0}", response.StatusCode));
                }
            }
        }

        #endregion Métodos
    }
}
