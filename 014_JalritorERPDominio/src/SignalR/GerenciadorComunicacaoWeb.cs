/*
 * Sends connection tests, print jobs and TEF transactions to a remote client through the shared
 * SignalR communication manager, with a TipoComunicacao value choosing the kind of request. Each
 * async method builds its request from a token plus content and a printer name or path, awaits
 * Conecta, and treats a reply of kind Erro as failure. Results come back as a plain string or as a
 * Retorno pair, where an empty Erro means success. Only the byte-array print passes the stored
 * HttpContext on; the test and TEF calls pass null in that slot.
 */
using Jalritor.Util.UI.SignalR;
using System;
using System.Threading.Tasks;
using System.Web;
using static Jalritor.Util.UI.SignalR.GerenciadorComunicacaoWeb;

namespace Jalritor.ERP.Dominio.SignalR
{
    /// <summary>
    /// Thin wrapper over the same-named class in Jalritor.Util.UI.SignalR; every call builds a
    /// fresh connection object and turns failures into a message instead of throwing.
    /// </summary>
    public class GerenciadorComunicacaoWeb
    {
        /// <summary>
        /// Used only by the byte-array print, which is the only call that hands a context to the
        /// manager.
        /// </summary>
        private HttpContext CurrentContext;

        public GerenciadorComunicacaoWeb(HttpContext currentContext = null)
        {
            // HttpContext.Current is read once, here, so the object keeps the context of the
            // thread that builds it; outside a request this can be null.
            if (currentContext == null)
                currentContext = HttpContext.Current;

            CurrentContext = currentContext;
        }

        /// <summary>
        /// An empty string means the reply was not of kind Erro; otherwise the reply's message or
        /// the exception's message comes back.
        /// </summary>
        public async Task<string> TesteConexao(string Token, string NomeImpressora)
        {
            try
            {
                // A connection test sends empty content, only the printer name.
                var Conexao = new Util.UI.SignalR.GerenciadorComunicacaoWeb(
                    Token, TipoComunicacao.TesteConexao, string.Empty, NomeImpressora, null, null);
                var Retorno = await Conexao.Conecta();
                if (Retorno.TipoComunicacao == TipoComunicacao.Erro)
                    return Retorno.Mensagem;
                else
                    return string.Empty;
            }
            catch (Exception ex)
            {
                return ex.Message;
            }
        }

        /// <summary>
        /// The caller picks the request kind, so the same path serves receipt and other print
        /// types; on success the reply's Conteudo is passed back.
        /// </summary>
        public async Task<Retorno> Imprimir(byte[] Conteudo, string Token, string NomeImpressora, TipoComunicacao TipoComunicacao)
        {
            try
            {
                var Conexao = new Util.UI.SignalR.GerenciadorComunicacaoWeb(
                    Token, TipoComunicacao, Conteudo, NomeImpressora, null, CurrentContext);
                var Retorno = await Conexao.Conecta();
                if (Retorno.TipoComunicacao == TipoComunicacao.Erro)
                    return new Retorno { Erro = Retorno.Mensagem, Conteudo = string.Empty };
                else
                    return new Retorno { Erro = string.Empty, Conteudo = Retorno.Conteudo};
            }
            catch (Exception ex)
            {
                return new Retorno { Erro = ex.Message, Conteudo = string.Empty };
            }
        }

        /// <summary>
        /// Prints a receipt report as PDF on the receipt printer of the TEF settings through the
        /// manager. Returns an empty string on success and the error message otherwise.
        /// </summary>
        public string Imprimir(RegrasDeNegocio.Financeiro.TEF.Entidades.TransacaoTEFParametrosControle parametros, Microsoft.Reporting.WebForms.ReportViewer reportViewer)
        {
            var conteudo = reportViewer.LocalReport.Render("PDF");
            // Blocks until the async print ends and keeps only Erro, so an empty result means the
            // PDF bytes went out without an Erro reply.
            return Imprimir(conteudo, parametros.Token, parametros.NomeImpressoraCupom, TipoComunicacao.Cupom).GetAwaiter().GetResult().Erro;
        }

        public async Task<Retorno> TransacaoTef(string Conteudo, string Token, string Caminho, int codUsuarios = 0)
        {
            try
            {
                // Caminho goes in the slot where the print calls put the printer name.
                var Conexao = new Util.UI.SignalR.GerenciadorComunicacaoWeb(
                    Token, TipoComunicacao.TEF, Conteudo, Caminho, null, null);
                // The user's code only names the TEF log lines; 0 writes none.
                var Retorno = await Conexao.Conecta(codUsuarios);
                if (Retorno.TipoComunicacao == TipoComunicacao.Erro)
                    return new Retorno { Erro = Retorno.Mensagem, Conteudo = string.Empty };
                else
                    return new Retorno { Erro = string.Empty, Conteudo = Retorno.Conteudo };
            }
            catch (Exception ex)
            {
                return new Retorno { Erro = ex.Message, Conteudo = string.Empty };
            }
        }
    }

    /// <summary>
    /// On failure Erro holds the message and Conteudo is empty; on success Erro is empty.
    /// </summary>
    public class Retorno
    {
        public string Erro { get; set; }

        public string Conteudo { get; set; }
    }
}
