/*
 * Shared helpers for the store integration. They turn a failed call's text into a thrown
 * exception, resolve a product reference to its numeric id, and flatten shipping and payment lists
 * into display strings. TrataErro is the common error exit of the Post and Put methods in Estoque,
 * Grade, Imagem and Preco. The three list methods share one pattern: they start from an empty
 * string and join the entries with " - ".
 */
using Evvavex.Serialization.Json;
using Jalritor.Integracoes.ECommerces.LojaIntegrada.Model;
using Jalritor.Util.API;
using System;
using System.Collections.Generic;
using System.Linq;

namespace Jalritor.Integracoes.ECommerces.LojaIntegrada.Metodos
{
    internal class LojaIntegradaHelper
    {
        public static void TrataErro(Exception exception)
        {
            TrataErro(exception.Message);
        }

        /// <summary>
        /// This method always throws. It first checks for the duplicate SKU or external id text and
        /// throws a specific message. Otherwise it throws the error field of a parsed ErroResponse,
        /// or the raw text when that text does not parse. The caller's catch then turns the message
        /// into the returned or recorded error.
        /// </summary>
        public static void TrataErro(string exception)
        {
            //captura de possíveis validações do usuario
            if (exception.Contains("Erro de integridade, verifique se o SKU ou ID Externo estão duplicados"))
                throw new Exception("Existe um produto com mesmo ID Externo ou SKU na sua Loja Integrada. Vincule o produto pela" +
                    " ferramenta de associação ou exclua o produto de sua Loja Integrada.");

            ErroResponse responseError;

            try
            {
                responseError = JsonHelper.DeserializeObject<ErroResponse>(exception);
            }
            catch
            {
                throw new Exception(exception);
            }

            throw new Exception(responseError.error);
        }

        public static int RetornaCodigoIntegracaoItem(string produto, string urlComunicacao, string chaveApi, string chaveAplicacao)
        {
            // A string that contains "id_externo" is treated as product JSON and resolved by a GET
            // on "/produto/" plus its id_externo, returning the id from the reply. Any other
            // string is treated as a path whose last segment is the id, so "/api/v1/produto/456"
            // gives 456.
            if (produto.Contains("id_externo"))
            {
                var produtoObj = JsonHelper.DeserializeObject<Model.Produto>(produto);

                var dictionary = new Dictionary<string, object>();
                dictionary = new Dictionary<string, object>();
                dictionary.Add("id_externo", "1");
                dictionary.Add("format", "json");
                dictionary.Add("chave_api", chaveApi);
                dictionary.Add("chave_aplicacao", chaveAplicacao);

                var produtoResponse = new ProdutoResponse();
                string responseJson = new Comunicacao(urlComunicacao, "/produto/" + produtoObj.id_externo.ToString()).GetAsync(dictionary);

                produtoResponse = JsonHelper.DeserializeObject<ProdutoResponse>(responseJson);

                return produtoResponse.id;
            }
            else
            {
                return Evvavex.Util.ConversorHelper.Int(produto.Split('/').Last());
            }
        }

        /// <summary>
        /// Each entry with a forma_envio adds "nome Prazo: N dias", and a missing prazo prints as
        /// zero. For example, two entries give "A Prazo: 5 dias - B Prazo: 0 dias". An empty list
        /// gives an empty string, and a null list throws when iterated.
        /// </summary>
        public static string RetornaFormaDeEnvio(List<Envio> listaEnvios)
        {
            string ret = string.Empty;

            foreach (Envio envio in listaEnvios)
            {
                if (!string.IsNullOrEmpty(ret))
                    ret += " - ";

                if (envio.forma_envio != null)
                    ret += envio.forma_envio.nome + " Prazo: " + envio.prazo.GetValueOrDefault() + " dias";
            }

            return ret;
        }

        public static string RetornaFormaDePagamento(List<Pagamento> listaPagamentos)
        {
            string ret = string.Empty;

            foreach (Pagamento pagamento in listaPagamentos)
            {
                if (!string.IsNullOrEmpty(ret))
                    ret += " - ";

                // Each entry with a forma_pagamento adds its name followed by " Tipo: " and
                // pagamento_tipo.
                if (pagamento.forma_pagamento != null)
                    ret += pagamento.forma_pagamento.nome + " Tipo: " + pagamento.pagamento_tipo;
            }

            return ret;
        }

        public static string RetornaBandeiraCartao(List<Pagamento> listaPagamentos)
        {
            string ret = string.Empty;

            foreach (Pagamento pagamento in listaPagamentos)
            {
                if (!string.IsNullOrEmpty(ret))
                    ret += " - ";

                // A null bandeira concatenates as empty text, so a leading null adds nothing.
                ret += pagamento.bandeira;
            }

            return ret;
        }
    }
}
