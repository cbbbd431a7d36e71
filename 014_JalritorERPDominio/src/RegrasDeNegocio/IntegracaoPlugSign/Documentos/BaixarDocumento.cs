/*
 * Downloads a document's bytes from the PlugSign integration using the document key and token. Any
 * failure is rethrown as a RegraDeNegocioException carrying the original message and inner
 * exception.
 */
using System;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.Integracoes.PlugSign.Solicitacoes.Entidades;
using Jalritor.Util.UI.Mensagens.Exception;
namespace Jalritor.ERP.Dominio.RegrasDeNegocio.IntegracaoPlugSign.Documentos
{
    using Integracoes = Jalritor.Integracoes;
    public class BaixarDocumento
    {
        private DataBaseEntities db;

        public BaixarDocumento(DataBaseEntities db)
        {
            if (db == null)
                this.db = new DataBaseEntities();
            else
                this.db = db;
        }

        public byte[] Baixar(string chaveDocumento, string token)
        {
            try
            {
                return new Integracoes.PlugSign.PlugSign().BaixarDocumento(chaveDocumento, token);
            }
            catch (Exception err)
            {
                // The caught exception itself is dropped; only its message and its inner exception
                // are passed on.
                throw new RegraDeNegocioException(err.Message, err.InnerException);
            }
        }
    }
}
