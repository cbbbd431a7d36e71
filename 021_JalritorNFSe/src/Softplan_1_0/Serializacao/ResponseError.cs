/*
 * Represents the JSON error body returned by the municipal service. Deserialize fills the fields
 * and then computes ContemErro, and ToString formats them into the text stored in the note's
 * SituacaoInfo.
 */
using Evvavex.Serialization.Json;
using System;


namespace Jalritor.NFS_e.Softplan_1_0.Serializacao
{
    public class ResponseError
    {
        public string error { get; set; }

        public string error_description { get; set; }

        public string message { get; set; }

        public string status { get; set; }

        public DateTime timestamp { get; set; }

        public bool ContemErro { get; private set; }

        private void VerificaErro()
        {
            // True when error or error_description has text, or message has text; a body holding
            // only status and timestamp is not an error.
            ContemErro = !(string.IsNullOrWhiteSpace(error) && string.IsNullOrWhiteSpace(error_description)) || !string.IsNullOrWhiteSpace(message);
        }

        public static ResponseError Deserialize(string json)
        {
            var resposta = JsonHelper.DeserializeObject<ResponseError>(json);
            resposta.VerificaErro();
            return resposta;
        }

        public override string ToString()
        {
            if (string.Equals(error, "invalid_token", StringComparison.OrdinalIgnoreCase))
            {
                return "Erro: As credenciais fornecidas para acessar a prefeitura são inválidas.";
            }
            // For example, status "400", error "bad_request" and message "x" give "Erro: 400 -
            // bad_request Mensagem: x".
            return "Erro: " + status + " - "
                + error + " Mensagem: " + message;
        }
    }
}
