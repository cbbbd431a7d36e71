using Evvavex.Util;
using Jalritor.Util.API.Entidades;
using System;
using System.IO;
using System.Net;

namespace Jalritor.Integracoes.Agrotoxicos.SISDEV
{
    /// <summary>
    /// Shared pieces of the SISDEV calls: the header each request sends with its Basic
    /// authentication, and the error handling that either throws the message or hands it back
    /// (when a batch records it as the reason of one note or prescription and goes on).
    /// </summary>
    class SISDEVHelper
    {
        /// <summary>
        /// The service answers JSON; the header asks for it.
        /// </summary>
        internal static ParameterHeader RetornaParameterHeader()
        {
            ParameterHeader header = new ParameterHeader();
            header.Name = "Accept";
            header.Value = "application/json";
            return header;
        }

        /// <summary>
        /// An error page keeps only its title; any other text is used as it came. With
        /// geraException the message is thrown, else it is returned.
        /// </summary>
        internal static string TrataErro(string exception, Origem origem, bool geraException = true)
        {
            string mensagem = exception ?? string.Empty;

            if (mensagem.Contains("<title>") && mensagem.Contains("</title>"))
            {
                mensagem = TextoHelper.Substring(mensagem, mensagem.IndexOf("<title>") + 7);
                mensagem = TextoHelper.Substring(mensagem, 0, mensagem.IndexOf("</title>"));
            }

            mensagem = mensagem.Trim();

            if (geraException) throw new Exception(mensagem);
            return mensagem;
        }

        /// <summary>
        /// The body of the server's answer replaces the exception's message when there is one.
        /// </summary>
        internal static string TrataErro(WebException webException, Origem origem, bool geraException = true)
        {
            string exception = webException.Message;

            if (webException.Response != null)
            {
                using (var stream = new StreamReader(webException.Response.GetResponseStream()))
                {
                    string corpo = stream.ReadToEnd();
                    if (!string.IsNullOrWhiteSpace(corpo))
                        exception = corpo;
                }
            }

            return TrataErro(exception, origem, geraException);
        }
    }
}
