/*
 * Fetches the activity history of a PlugSign document. It sends a GET to /histories/{key} with the
 * PlugSign parameter header and a bearer token, reads the reply into DocumentoHistoricoRetorno and
 * turns each Activity into an Atividades entry. The class is public, but its constructor and
 * Consultar are internal, so only this assembly can create and call it.
 */
using Jalritor.Integracoes.PlugSign.Entidades;
using Jalritor.Util.API;
using Jalritor.Util.API.Entidades;
using Jalritor.Integracoes.PlugSign.Documentos.Model;
using Jalritor.Integracoes.PlugSign.Documentos.Entidades;
using Evvavex.Serialization.Json;
namespace Jalritor.Integracoes.PlugSign.Documentos
{
    public class ConsultarDocumentoHistorico
    {
        #region Variáveis
        private ConfiguracoesPlugSign configuracoesPlugSign;
        #endregion Variáveis
        #region Construtores
        internal ConsultarDocumentoHistorico(ConfiguracoesPlugSign configuracoesPlugSign)
        {
            this.configuracoesPlugSign = configuracoesPlugSign;
        }
        #endregion Construtores

        #region Métodos
        internal DocumentoHistorico Consultar(string chaveDocumento, string token)
        {
            DocumentoHistorico documentoHistorico = new DocumentoHistorico();

            DocumentoHistoricoRetorno Retorno = GetDocumento(chaveDocumento, token);

            // The list is created before the loop, so an empty data list yields an empty Atividade
            // rather than null.
            documentoHistorico.Atividade = new System.Collections.Generic.List<Atividades>();

            // Entries are added in the order the API returned them.
            foreach (Activity activity in Retorno.data)
            {
                Atividades atividades = new Atividades();
                atividades.Descricao = activity.activity;
                // time is copied as the string the API sent, without any parsing.
                atividades.DataHora = activity.time;

                documentoHistorico.Atividade.Add(atividades);
            }

            return documentoHistorico;
        }

        private DocumentoHistoricoRetorno GetDocumento(string chaveDocumento, string token)
        {
            string url = "/histories/"+chaveDocumento;

            ParameterHeader parameter = PlugSignHelper.RetornaParameterHeader();

            string jsonRetorno = new Comunicacao(configuracoesPlugSign.UrlBase, url, "")
                                                .asParameterHeader(parameter)
                                                .asAuthenticationHeaderBaerer(token)
                                                .GetAsync();

            DocumentoHistoricoRetorno DocumentoRetorno = JsonHelper.DeserializeObject<DocumentoHistoricoRetorno>(jsonRetorno);

            return DocumentoRetorno;
        }
        #endregion
    }
}
