/*
 * Looks up one PlugSign document by its key. It sends a GET to /docs?document_key=... under the
 * base URL with the PlugSign parameter header and a bearer token, reads the reply into
 * DocumentoRetorno and copies its fields into the Documento entity. If the reply lists several
 * entries, each one overwrites the one before, so the last wins. An empty list returns an entity
 * with default values.
 */
using Jalritor.Integracoes.PlugSign.Documentos.Model;
using Jalritor.Integracoes.PlugSign.Entidades;
using Jalritor.Util.API;
using Jalritor.Util.API.Entidades;
using Evvavex.Serialization.Json;
namespace Jalritor.Integracoes.PlugSign.Documentos
{
    internal class ConsultarDocumento
    {
        #region Variáveis
        private ConfiguracoesPlugSign configuracoesPlugSign;
        #endregion
        #region Construtores
        internal ConsultarDocumento(ConfiguracoesPlugSign configuracoesPlugSign)
        {
            this.configuracoesPlugSign = configuracoesPlugSign;
        }
        #endregion
        #region Métodos
        internal Entidades.Documento Consultar(string chaveDocumento, string token)
        {
            Entidades.Documento documento = new Entidades.Documento();

            DocumentoRetorno Retorno = GetDocumento(chaveDocumento, token);

            foreach (Model.Data data in Retorno.Data)
            {
                documento.IdDocumento = data.id;
                documento.ChaveDocumento = data.document_key;
                documento.Descricao = data.name;
                // In this reply folder is a nested object, so IdPasta comes from folder.id.
                documento.IdPasta = data.folder.id;
                documento.Descricao = data.name;
                documento.UrlDownload = data.download;
                documento.Status = data.status;
            }

            return documento;
        }

        private DocumentoRetorno GetDocumento(string chaveDocumento, string token)
        {
            string url = "/docs?document_key=" + chaveDocumento;

            ParameterHeader parameter = PlugSignHelper.RetornaParameterHeader();

            // The parameter header and the bearer token are set on the Comunicacao before
            // GetAsync, which returns the raw JSON text.
            string jsonRetorno = new Comunicacao(configuracoesPlugSign.UrlBase, url, "")
                                                .asParameterHeader(parameter)
                                                .asAuthenticationHeaderBaerer(token)
                                                .GetAsync();

            DocumentoRetorno DocumentoRetorno = JsonHelper.DeserializeObject<DocumentoRetorno>(jsonRetorno);

            return DocumentoRetorno;
        }
        #endregion
    }
}
