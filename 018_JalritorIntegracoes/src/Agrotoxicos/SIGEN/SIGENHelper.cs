/*
 * Converts error text from the SIGEN+ service into a message for the user, and builds the session
 * cookie header used on authenticated calls. The WebException overload takes the response body
 * when there is one and passes it to the string overload. That overload reads the JSON messages,
 * adds hints about which registration lacks data, and then throws or returns the result according
 * to geraException. A body in neither expected JSON shape is cut down to its HTML title, or used
 * as it is.
 */
using Evvavex.Serialization.Json;
using Evvavex.Util;
using Jalritor.Integracoes.Agrotoxicos.SIGEN.Login.Model;
using Jalritor.Integracoes.Agrotoxicos.SIGEN.Model;
using Jalritor.Util.API.Entidades;
using System;
using System.IO;
using System.Linq;
using System.Net;

namespace Jalritor.Integracoes.Agrotoxicos.SIGEN
{
    class SIGENHelper
    {
        /// <summary>
        /// Trata o erro que está vindo no corpo da requisição e retorna a mensagem de exceção tradada.
        /// </summary>
        internal static string TrataErro(string exception, Origem origem = Origem.None, bool geraException = true)
        {
            string retorno = "";
            // Any failure in this block, in either deserialization or in the loop, sends the body
            // to the catch as a non-standard response. The final throw lies outside the try, so
            // the built message is not rerouted there.
            try
            {
                Error erroRetorno = JsonHelper.DeserializeObject<Error>(exception);
                // A null Msg means the body is not in the flat shape, so it is read again as
                // ErrorData and its Data is used. If Msg is still null, the foreach throws and the
                // catch handles the body.
                if (erroRetorno.Msg == null)
                {
                    erroRetorno = JsonHelper.DeserializeObject<ErrorData>(exception).Data;
                }

                foreach (string msgerro in erroRetorno.Msg)
                {
                    // Only IntegrarReceita gets the per-field hints; every other origin, None
                    // included, takes the else branch with its company-registration hints.
                    if (origem == Origem.IntegrarReceita)
                    {
                        // The authentication messages are matched case-insensitively and kept,
                        // with a hint on the next line. The other tests are case-sensitive matches
                        // on the exact server wording, so any change in that wording falls to the
                        // final else, which keeps the message without its double quotes.
                        if (msgerro.ToLower().Contains(@"O valor passado para o parâmetro authToken não está codificado em base64.".ToLower()) || msgerro.ToLower().Contains(@"usuário ou senha inválidos.".ToLower()))
                            retorno += string.Format("{0}{1} Verifique Usuário e Senha da integração SIGEN+ no cadastro do técnico.", msgerro, Environment.NewLine);
                        else if (msgerro.Contains(@"Praga tem que ser informada"))
                            retorno += string.Format("{0}{1}", "Código de integração do SIGEN+ não informado no cadastro do diagnóstico.", Environment.NewLine);
                        else if (msgerro.Contains(@"O campo ""Nome comum da especie Vegetal (Informe apenas números). No máximo 4 caracteres"" tem que ser preenchido."))
                            retorno += string.Format("{0}{1}", "Código de integração do SIGEN+ não informado no cadastro da cultura.", Environment.NewLine);
                        else if (msgerro.Contains(@"O campo ""Código do Agrotóxico utilizado (Apenas números). No máximo 4 caracteres"" tem que ser preenchido."))
                            retorno += string.Format("{0}{1}", "Código de integração do SIGEN+ não informado no cadastro do produto.", Environment.NewLine);
                        else if (msgerro.Contains(@"O campo ""Código da unidade de medida em área (Informe apenas números). No máximo 4 caracteres"" tem que ser preenchido."))
                            retorno += string.Format("{0}{1}", "Código de integração do SIGEN+ não informado no cadastro de unidades de medidas (área a tratar).", Environment.NewLine);
                        else if (msgerro.Contains(@"O campo ""Código da unidade de medida da dosagem aplicada (Informe apenas números). No máximo 4 caracteres"" tem que ser preenchido."))
                            retorno += string.Format("{0}{1}", "Código de integração do SIGEN+ não informado no cadastro de unidades de medidas (dosagem).", Environment.NewLine);
                        else if (msgerro.Contains(@"O campo ""Código da unidade de medida do agrotóxico (Informe apenas números). No máximo 4 caracteres"" tem que ser preenchido."))
                            retorno += string.Format("{0}{1}", "Código de integração do SIGEN+ não informado no cadastro de unidades de medidas (embalagem).", Environment.NewLine);
                        else
                            retorno += string.Format("{0}{1}", msgerro.Replace(@"""", ""), Environment.NewLine);
                    }
                    else
                    {
                        // This test and the next are separate ifs, so each message is checked
                        // against both.
                        if (msgerro.ToLower().Contains(@"O valor passado para o parâmetro authToken não está codificado em base64.".ToLower()) || msgerro.ToLower().Contains(@"usuário ou senha inválidos.".ToLower()))
                            retorno += string.Format("{0}{1} Verifique Usuário e Senha do responável Legal da integração SIGEN+ no cadastro da empresa.", msgerro, Environment.NewLine);

                        if (msgerro.Contains("Nº registro não informado."))
                            retorno += string.Format("{0}{1} Número do registro da empresa no SIGEN+ não informado no cadastro da empresa.", msgerro, Environment.NewLine);
                        else
                            retorno += string.Format("{0}{1}", msgerro.Replace(@"""", ""), Environment.NewLine);
                    }
                }
            }
            catch
            {
                // rotina para trata body do response caso a representação do erro não estaja padrão.            

                if (exception.Contains("<title>"))
                {
                    // Skips the seven characters of the opening tag, then cuts at the closing tag,
                    // so "<html><title>502 Bad Gateway</title>" becomes "502 Bad Gateway".
                    exception = TextoHelper.Substring(exception, exception.IndexOf("<title>") + 7);
                    exception = TextoHelper.Substring(exception, 0, exception.IndexOf("</title>"));
                }

                if (geraException) throw new Exception(exception.Trim());
                return exception;
            }

            // With geraException true the method always ends in an exception, thrown here or in
            // the catch. On the catch path only the thrown text is trimmed, not the returned one.
            if (geraException) throw new Exception(retorno);

            return retorno;
        }

        /// <summary>
        /// Trata o erro que está vindo no corpo da requisição e retorna a mensagem de exceção tradada.
        /// </summary>
        internal static string TrataErro(WebException webException, Origem origem = Origem.None, bool geraException = true)
        {
            // The exception message is the fallback, so a failure with no response at all, such as
            // a connection error, still gives text to parse.
            string exception = webException.Message;

            if (webException.Response != null)
            {
                // Disposing the reader also closes the response stream.
                using (var stream = new StreamReader(webException.Response.GetResponseStream()))
                {
                    exception = stream.ReadToEnd();
                }
            }

            // The body is parsed with the caller's geraException, so this overload throws or
            // returns the message accordingly.
            return TrataErro(exception, origem, geraException);
        }


        /// <summary>
        /// Both session values go into one Cookie header unchanged: SessionID abc and UserAuth xyz
        /// give "SessionID=abc; UserAuth=xyz".
        /// </summary>
        internal static ParameterHeader RetornaParameterHeader(LoginResponse loginResponse)
        {
            ParameterHeader header = new ParameterHeader();
            header.Name = "Cookie";
            header.Value = string.Format("SessionID={0}; UserAuth={1}", loginResponse.SessionID, loginResponse.UserAuth);
            return header;
        }
    }
}
