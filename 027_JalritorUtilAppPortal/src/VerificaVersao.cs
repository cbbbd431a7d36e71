/*
 * Queries the portal for application versions: a mobile download URL, the builds a client may
 * access, and the update to apply. Each method generates a token from codigoCliente, builds a
 * Comunicacao on its own endpoint, sends a parameter dictionary, and reads the RetornoApi
 * envelope, turning a non-empty Erro into an exception. The methods differ in what they return for
 * a null Objeto and in how they report failures.
 */
using Jalritor.Util.API;
using Jalritor.Util.API.Entidades;
using Jalritor.Util.API.Exceptions;
using Jalritor.Util.AppPortal.Entidades;
using System;
using System.Collections.Generic;
using Jalritor.Util.AppPortal;

using Evvavex.Serialization.Json;

using Evvavex.Util;

namespace Jalritor.Util.AppPortal
{
    public class VerificaVersao : UrlAppPortal
    {
        public VerificaVersao() : base(true)
        {
        }

        /// <summary>
        /// Converts the enum through EnumHelper.RetornaIdDoEnumerado and ConversorHelper.Int before
        /// delegating. Only this overload defaults extensao to "apk".
        /// </summary>
        public string UrlVersaoMobile(int codigoCliente, Aplicativo aplicativo, string versaoAtual, string extensao = "apk") {
            int codigoAplicativo = ConversorHelper.Int(EnumHelper.RetornaIdDoEnumerado(aplicativo));
            return UrlVersaoMobile(codigoCliente, codigoAplicativo, versaoAtual, extensao);
        }

        /// <summary>
        /// Returns Objeto as text, or an empty string when Objeto is null.
        /// </summary>
        public string UrlVersaoMobile(int codigoCliente, int codAplicativo, string versaoAtual, string extensao)
        {
            try
            {
                string token = new TokenInterno().GerarTokenPortal(codigoCliente);

                Comunicacao comunicacao = new Comunicacao(base.UrlApiAppPortal, base.UrlVersaoMobile).asAuthenticationHeaderBasic(token);

                var parametros = new Dictionary<string, object>();
                parametros.Add("codAplicativo", codAplicativo);
                parametros.Add("versao", versaoAtual);
                parametros.Add("extensao", extensao);

                string jsonRetornado = comunicacao.GetAsync(parametros);

                RetornoApi retorno = JsonHelper.DeserializeObject<RetornoApi>(jsonRetornado);

                if (!string.IsNullOrEmpty(retorno.Erro))
                    throw new Exception(retorno.Erro);

                if (retorno.Objeto != null)
                    return retorno.Objeto.ToString();

                return string.Empty;
            }
            catch (Exception ex)
            {
                // Every failure, including a server Erro, becomes an Exception whose message is
                // this fixed prefix followed by the original message, with no inner exception.
                throw new Exception("Não foi possível comunicar com o servidor para obter a versão. Tente novamente. " + ex.Message);
            }
        }

        /// <summary>
        /// Retorna todas as versões de aplicativos que o cliente tem direito acesso
        /// </summary>
        public List<AplicativoBuild> VersoesDisponiveis(int codigoCliente, string serial, string versaoAtual)
        {
            // Both catch blocks only copy the message here. The throw below then raises a new
            // Exception with it, so a server Erro or a RequestException reaches callers as a plain
            // Exception.
            string msgErro = string.Empty;

            try
            {
                string token = new TokenInterno().GerarTokenPortal(codigoCliente);

                Comunicacao comunicacao = new Comunicacao(base.UrlApiAppPortal, base.UrlVersaoAplicativoBuild).asAuthenticationHeaderBasic(token);
                
                var parametros = new Dictionary<string, object>();
                parametros.Add("serial", serial);
                parametros.Add("versao", versaoAtual);
                
                string jsonRetornado = comunicacao.GetAsync(parametros);

                RetornoApi retorno = JsonHelper.DeserializeObject<RetornoApi>(jsonRetornado);

                if (!String.IsNullOrEmpty(retorno.Erro))
                    throw new Exception(retorno.Erro);

                // A null Objeto returns null; otherwise Objeto's text is deserialized again as a
                // list of AplicativoBuild.
                if (retorno.Objeto != null)
                    return JsonHelper.DeserializeObjectList<AplicativoBuild>(retorno.Objeto.ToString());
                else return null;    
            }
            catch (RequestException ex)
            {                
                msgErro = ex.Message;
            }
            catch (Exception ex)
            {                
                msgErro = ex.Message;
            }

            // Only a caught exception with an empty message reaches this else, which returns null
            // instead of an error.
            if (!String.IsNullOrEmpty(msgErro))
                throw new Exception(msgErro);
            else return null;
        }

        /// <summary>
        /// Unlike UrlVersaoMobile, this casts the enum directly to int. The return type and type
        /// argument name the VersaoAtualizar entity, because type names never resolve to methods.
        /// </summary>
        public VersaoAtualizar VersaoAtualizar(int codigoCliente, Aplicativo aplicativo, string versao, string versaoAtual)
        {
            string msgErro = string.Empty;

            try
            {
                string token = new TokenInterno().GerarTokenPortal(codigoCliente);

                Comunicacao comunicacao = new Comunicacao(base.UrlApiAppPortal, base.UrlVersaoV5).asAuthenticationHeaderBasic(token);

                var parametros = new Dictionary<string, object>();
                // Both versao and versaoAtual are sent as given, with no comparison on this side.
                parametros.Add("codAplicativo", (int)aplicativo);
                parametros.Add("versao", versao);
                parametros.Add("versaoAtual", versaoAtual);

                string jsonRetornado = comunicacao.GetAsync(parametros);

                RetornoApi retorno = JsonHelper.DeserializeObject<RetornoApi>(jsonRetornado);

                if (!String.IsNullOrEmpty(retorno.Erro))
                    throw new Exception(retorno.Erro);

                // A null Objeto gives null; otherwise Objeto is read as one VersaoAtualizar, not a
                // list.
                if (retorno.Objeto != null)
                    return JsonHelper.DeserializeObject<VersaoAtualizar>(retorno.Objeto.ToString());
                else
                    return null;
            }
            catch (RequestException ex)
            {
                msgErro = ex.Message;
            }
            catch (Exception ex)
            {
                msgErro = ex.Message;
            }

            // Caught errors are rethrown as a plain Exception carrying only the message, as in
            // VersoesDisponiveis.
            if (!String.IsNullOrEmpty(msgErro))
                throw new Exception(msgErro);
            else
                return null;
        }
    }
}
