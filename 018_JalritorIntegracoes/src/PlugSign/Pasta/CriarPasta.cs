/*
 * Creates a PlugSign folder. It serializes a body that holds only the name, POSTs it as JSON to
 * /folders with the PlugSign parameter header and a bearer token, and reads the new folder's id
 * from the reply. Only IdPasta is filled in the returned Pasta, and Descricao stays unset even
 * though the name is known.
 */
using Evvavex.Serialization.Json;
using Jalritor.Integracoes.PlugSign.Entidades;
using Jalritor.Util.API;
using Jalritor.Util.API.Entidades;

namespace Jalritor.Integracoes.PlugSign.Pasta
{
    internal class CriarPasta
    {
        #region Váriaveis
        private ConfiguracoesPlugSign _configuracoesPlugSign;
        #endregion

        #region Constructor
        internal CriarPasta(ConfiguracoesPlugSign configuracoesPlugSign)
        {
            _configuracoesPlugSign = configuracoesPlugSign;
        }
        #endregion

        #region Métodos
        internal Entidades.Pasta CriarPastaIntegracao(string descricaoPasta, string token)
        {
            Entidades.Pasta pasta = new Entidades.Pasta();

            string json = MontaJsonPasta(descricaoPasta);

            Model.Data data = PostPasta(json, token);

            pasta.IdPasta = data.id;

            return pasta;
        }

        private string MontaJsonPasta(string descricaoPasta)
        {
            Model.Pasta Pasta = new Model.Pasta();

            Pasta.name = descricaoPasta;

            // Serializes Model.Pasta, so the body carries only the name.
            return JsonHelper.SerializeObject(Pasta);
        }

        private Model.Data PostPasta(string json, string token)
        {
            string url = "/folders";

            ParameterHeader parameter = PlugSignHelper.RetornaParameterHeader();

            string resultPasta = new Comunicacao(_configuracoesPlugSign.UrlBase, url, "")
                .asParameterHeader(parameter)
                .asAuthenticationHeaderBaerer(token)
                .PostJsonAsync(json);

            // The reply is read as a single Data object with id and folder, not as a PastaRetorno
            // list.
            Model.Data Pasta = JsonHelper.DeserializeObject<Model.Data>(resultPasta);

            return Pasta;
        }
        #endregion
    }
}
