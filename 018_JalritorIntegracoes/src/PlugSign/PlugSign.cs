/*
 * A stateless entry point to the PlugSign integration. Each method creates a fresh
 * ConfiguracoesPlugSign, passes it to the matching operation class, and forwards the caller's
 * token for that single call. Folders, signature requests, document lookups, signing history, file
 * download and deletion are all reached this way, and results come back exactly as the operation
 * classes produce them. Nothing is cached between calls, so every method can be called on its own
 * in any order.
 */
using Jalritor.Integracoes.POS.Entidades;
using Jalritor.Integracoes.PlugSign.Documentos.Entidades;
using Jalritor.Integracoes.PlugSign.Entidades;
using Jalritor.Integracoes.PlugSign.Pasta.Entidades;
using Jalritor.Integracoes.PlugSign.Solicitacoes.Entidades;

namespace Jalritor.Integracoes.PlugSign
{
    public class PlugSign
    {
        public Pasta.Entidades.Pasta CriarPasta(string descricaoPasta, string token)
        {
            ConfiguracoesPlugSign configuracoesPlugSign = new ConfiguracoesPlugSign();
            Pasta.Entidades.Pasta pasta = new Pasta.CriarPasta(configuracoesPlugSign).CriarPastaIntegracao(descricaoPasta, token);
            return pasta;
        }

        /// <summary>
        /// Returns a new object built from the service response. The SolicitacaoAssinatura passed
        /// in is only read to build the request.
        /// </summary>
        public SolicitacaoAssinatura EnviarSolicitacaoAssinatura(SolicitacaoAssinatura solicitacaoAssinatura, string token)
        {
            ConfiguracoesPlugSign configuracoesPlugSign = new ConfiguracoesPlugSign();
            SolicitacaoAssinatura solicitacao = new Solicitacoes.EnviarSolicitacoes(configuracoesPlugSign).Enviar(solicitacaoAssinatura, token);
            return solicitacao;
        }

        /// <summary>
        /// chaveDocumento is the document key given to the service. The same key is used by the
        /// history and download methods below.
        /// </summary>
        public Documento ConsultarDocumento(string chaveDocumento, string token)
        {
            ConfiguracoesPlugSign configuracoesPlugSign = new ConfiguracoesPlugSign();
            Documento documento = new Documentos.ConsultarDocumento(configuracoesPlugSign).Consultar(chaveDocumento, token);
            return documento;
        }

        public DocumentoHistorico ConsultarHistoricoAssinatura(string chaveDocumento, string token)
        {
            ConfiguracoesPlugSign configuracoesPlugSign = new ConfiguracoesPlugSign();
            DocumentoHistorico documentoHistorico = new Documentos.ConsultarDocumentoHistorico(configuracoesPlugSign).Consultar(chaveDocumento, token);
            return documentoHistorico;
        }

        /// <summary>
        /// Returns the document file as raw bytes.
        /// </summary>
        public byte[] BaixarDocumento(string chaveDocumento, string token)
        {
            ConfiguracoesPlugSign configuracoesPlugSign = new ConfiguracoesPlugSign();
            byte[] arquivo = new Documentos.BaixarDocumento(configuracoesPlugSign).Baixar(chaveDocumento, token);
            return arquivo;
        }

        /// <summary>
        /// This call takes the numeric document id, unlike the other document methods, which take
        /// the key.
        /// </summary>
        public string ExcluirDocumentoSolicitacaoAssinatura(int idDocumento, string token)
        {
            ConfiguracoesPlugSign configuracoesPlugSign = new ConfiguracoesPlugSign();
            string resultado = new Documentos.ExcluirDocumentoSolicitacaoAssinaturaEletronica(configuracoesPlugSign).Excluir(idDocumento, token);
            return resultado;
        }
    }
}
