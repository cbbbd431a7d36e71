using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Integracoes.PlugSign;
using Jalritor.Util.UI.Mensagens.Exception;
using System;
using System.Web.Script.Serialization;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.IntegracaoPlugSign.Documentos
{
    public class ExcluirDocumentoSolicitacaoAssinaturaEletronica
    {
        DataBaseEntities db;

        /// <summary>
        /// Exclui o documento na plugsign
        /// </summary>
        public ExcluirDocumentoSolicitacaoAssinaturaEletronica(DataBaseEntities db)
        {
            if (db == null)
                this.db = new DataBaseEntities();
            else
                this.db = db;
        }

        /// <param name="idDocumento">este id representa no plugsign id do documento digitalizado</param>
        /// <param name="token">token de autenticação na api plugsign</param>
        public string Excluir(int idDocumento, string token)
        {
            // Any failure from the service call comes out as RegraDeNegocioException with the same
            // message, so callers only need to catch that type.
            try
            {
                // The service's response text is returned unchanged.
                return new PlugSign().ExcluirDocumentoSolicitacaoAssinatura(idDocumento, token);
            }
            catch (Exception ex)
            {
                throw new RegraDeNegocioException(ex.Message,ex.InnerException);
            }
        }
    }
}
