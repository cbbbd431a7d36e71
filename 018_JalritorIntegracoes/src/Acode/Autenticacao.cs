/*
 * Logs in to the remote capture API. The credentials are serialized to JSON and posted to the
 * login route, and the JSON reply is read back into an AutenticacaoResponse.
 */
using Evvavex.Serialization.Json;
using Jalritor.Integracoes.Acode.Entidades.Autenticacao;
using Jalritor.Util.API;

namespace Jalritor.Integracoes.Acode
{
    public class Autenticacao
    {
        private readonly string _urlBase;

        public Autenticacao()
        {
            _urlBase = "https://api-captacao.egtec.app.br/api/v1/";
        }

        public AutenticacaoResponse Autenticar(AutenticacaoRequest autenticacaoModel)
        {
            Comunicacao comunicador = new Comunicacao(_urlBase, "seguranca/login", "");
            // The call returns the reply body as a string, which is deserialized straight away
            // with no status check here.
            string jsonRetorno = comunicador.PostJsonAsync(JsonHelper.SerializeObject(autenticacaoModel), null);
            return JsonHelper.DeserializeObject<AutenticacaoResponse>(jsonRetorno);
        }
    }
}
