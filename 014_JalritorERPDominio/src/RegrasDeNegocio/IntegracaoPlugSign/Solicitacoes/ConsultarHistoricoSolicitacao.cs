/*
 * Fetches a document's signature history from the PlugSign integration, turning any failure during
 * the call into a RegraDeNegocioException with the same message.
 */
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.Integracoes.PlugSign;
using Jalritor.Integracoes.PlugSign.Documentos.Entidades;
using Jalritor.Util.UI.Mensagens.Exception;
using System;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.IntegracaoPlugSign.Solicitacoes
{
    public class ConsultarHistoricoSolicitacao
    {
        DataBaseEntities db;

        /// <summary>
        /// A null argument is replaced by a new DataBaseEntities, so the db field is never null
        /// after construction.
        /// </summary>
        public ConsultarHistoricoSolicitacao(DataBaseEntities db)
        {
            if (db == null)
                this.db = new DataBaseEntities();
            else
                this.db = db;
        }

        /// <summary>
        /// Obtém o histórico de um documento.
        /// </summary>
        public DocumentoHistorico Consultar(string chaveDocumento, string token)
        {
            try
            {
                return new PlugSign().ConsultarHistoricoAssinatura(chaveDocumento, token);
            }
            catch (Exception ex)
            {
                // The caught exception itself is not attached; only its message and its own
                // InnerException are carried into the new exception.
                throw new RegraDeNegocioException(ex.Message, ex.InnerException);
            }
        }
    }
}
