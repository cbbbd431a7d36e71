/*
 * Turns a Hub2b error text into an exception and throws it on every path. Known token errors
 * become TokenException, bad credentials and a null deserialization result become
 * RegraDeNegocioException, and anything else becomes a plain Exception.
 */
using Evvavex.Serialization.Json;
using Jalritor.Integracoes.ECommerces.Excecao;
using Jalritor.Integracoes.ECommerces.Hub2b.Model;
using Jalritor.Util.UI.Mensagens.Exception;
using System;

namespace Jalritor.Integracoes.ECommerces.Hub2b.Metodos
{
    internal class Hub2bHelper
    {
        public static void TrataErro(Exception exception)
        {
            TrataErro(exception.Message);
        }

        public static void TrataErro(string exception)
        {
            Erro erro;
            try 
            { 
                // Text that fails to deserialize as Erro is rethrown unchanged as a plain
                // Exception.
                erro = JsonHelper.DeserializeObject<Erro>(exception); 
            }
            catch 
            { 
                throw new Exception(exception); 
            }

            if (erro == null)
            {            
                throw new RegraDeNegocioException("Erro na desserialização dos dados.");
            }

            if (string.Equals(erro.error, "invalid_token", StringComparison.OrdinalIgnoreCase))
                throw new TokenException("O seu token de acesso expirou! Selecione confirmar para atualizar seu token.");

            if (string.Equals(erro.error, "invalid_request", StringComparison.OrdinalIgnoreCase))
                if (string.Equals(erro.error_description, "The access token is missing", StringComparison.OrdinalIgnoreCase))
                    throw new TokenException("O seu token de acesso expirou! Selecione confirmar para atualizar seu token.");

            if (!string.IsNullOrWhiteSpace(erro.error_description) && erro.error_description.Equals("invalid_credentials", StringComparison.OrdinalIgnoreCase))
                throw new RegraDeNegocioException("Usuário ou senha inválidos.");

            // Example: {"error":["a"],"x":1} becomes Erro: "error":"a",\n"x":1, because a line
            // break is added after each "]," and all brackets and braces are removed.
            throw new Exception($"Erro: {exception.Replace("],", "],\n").Replace("[", "").Replace("]", "").Replace("{", "").Replace("}", "").Replace("/t", "").Trim()}");
        }        
    }
}
