using Jalritor.Integracoes.PlugSign.Entidades;
using System;
using System.Net.Http;
using System.Net.Http.Headers;

namespace Jalritor.Integracoes.PlugSign.Documentos
{
    /// <summary>
    /// Deletes a document by its numeric id (not its key) with a direct HTTP DELETE.
    /// </summary>
    internal class ExcluirDocumentoSolicitacaoAssinaturaEletronica
    {
        #region Variáveis
        private ConfiguracoesPlugSign configuracoesPlugSign;
        #endregion Variáveis
        #region Construtores
        internal ExcluirDocumentoSolicitacaoAssinaturaEletronica(ConfiguracoesPlugSign configuracoesPlugSign)
        {
            this.configuracoesPlugSign = configuracoesPlugSign;
        }
        #endregion Construtores
        #region Métodos
        /// <summary>
        /// Returns a fixed success text; failures never return and always throw.
        /// </summary>
        internal string Excluir(int idDocumento, string token)
        {
            // Faz a deleção do documento e obtém o resultado
            string resultadoDeletado = DeleteDocumento(idDocumento, token);

            // Retorna o resultado como string
            return resultadoDeletado;
        }

        private string DeleteDocumento(int idDocumento, string token)
        {
            // Define a URL para deletar o documento
            string url = configuracoesPlugSign.UrlBase + string.Format("/docs?id={0}", idDocumento);

            // Realiza a requisição HTTP para deletar o documento
            using (var client = new HttpClient())
            {
                client.DefaultRequestHeaders.Authorization = new AuthenticationHeaderValue("Bearer", token);

                // Faz a requisição DELETE
                var response = client.DeleteAsync(url).Result;

                // Verifica se a resposta foi bem-sucedida
                if (response.IsSuccessStatusCode)
                {
                    var resultado = "Documento deletado com sucesso.";
                    return resultado;
                }
                else
                {
                    // Lança uma exceção caso a requisição falhe
                    var erro = response.Content.ReadAsStringAsync().Result;
                    // The error carries both the status code and the response body, for diagnosis.
                    throw new Exception(string.Format("Erro ao deletar documento: {0} - {1}", response.StatusCode, erro));
                }
            }
        }
        #endregion Métodos
    }
}
