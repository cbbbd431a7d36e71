/*
 * Turns an error returned by the store into an exception and always throws. Text that is not a
 * readable JSON error is rethrown unchanged, 401 becomes TokenException, and 404 becomes a short
 * message.
 */
using Evvavex.Serialization.Json;
using Newtonsoft.Json;
using Jalritor.Integracoes.ECommerces.Excecao;
using Jalritor.Integracoes.ECommerces.TrayCommerce.Model;
using System;

namespace Jalritor.Integracoes.ECommerces.TrayCommerce.Metodos
{
    class TrayCommerceHelper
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
                erro = JsonHelper.DeserializeObject<Erro>(exception);
            }
            catch
            {
                throw new Exception(exception);
            }
            if (erro.code == 401)
                throw new TokenException("O seu token de acesso expirou! Selecione confirmar para atualizar seu token.");
            if (erro.code == 404)
                throw new Exception("Item não encontrado no ecommerce");
            // Keeps the service name from the URL with its slashes and query removed, and lists
            // the causes without brackets or braces, showing colons as " > ".
            throw new Exception("Erro [" + erro.code + "] - " + erro.name + " ao chamar o serviço " + "\"" + erro.url.Replace("/", "").Split('?')[0] + "\"!" + Environment.NewLine + "Possíveis causas: " + erro.causes.ToString().Replace("[", "").Replace("]", "").Replace("{", "").Replace("}", "").Replace(Environment.NewLine, "").Replace(":", " > ").Trim());
        }
    }
}
