/*
 * Turns error information from the delivery API into RegraDeNegocioException messages for the
 * user, and gives option-less products a default option. The WebException, RequestException and
 * RegraDeNegocioException overloads each reduce their input to a string and pass it to the string
 * overload. The string overload first maps known phrases to fixed messages. Otherwise it throws
 * the Error field of the text read as ErroResponse JSON, or the raw text when that parsing fails.
 * No TrataErro overload returns normally, so callers can treat a call to it as the end of their
 * error path.
 */
using Jalritor.Integracoes.ECommercesDelivery.AnotaMeuPedido.Model;
using Jalritor.Integracoes.ECommercesDelivery.Entidades;
using Jalritor.Util.API.Exceptions;
using Jalritor.Util.UI.Mensagens.Exception;
using System.IO;
using System.Linq;
using System.Net;
using Evvavex.Serialization.Json;
using System;

namespace Jalritor.Integracoes.ECommercesDelivery.AnotaMeuPedido.Metodos
{
    class AnotaMeuPedidoHelper
    {
        /// <summary>
        /// Passing the message back through the string overload means a business message that
        /// contains a known phrase is rewritten into the fuller text as well.
        /// </summary>
        internal static void TrataErro(RegraDeNegocioException exception)
        {
            TrataErro(exception.Message);
        }

        internal static void TrataErro(RequestException exception)
        {
            ConsultarProdutoGrupoResponse response = new ConsultarProdutoGrupoResponse();
            // The exception message is expected to be a JSON body with an erros list, so erros
            // ["a","b"] becomes "a,b"; the substring checks still match a phrase anywhere in the
            // joined text.
            response = JsonHelper.DeserializeObject<ConsultarProdutoGrupoResponse>(exception.Message);
            string erros = string.Join(",", response.erros);
            TrataErro(erros);
        }

        internal static void TrataErro(string exception)
        {
            if (!string.IsNullOrWhiteSpace(exception))
            {
                // Lowercasing makes the match case-insensitive, and the first matching branch
                // wins. The phrases are matched exactly as written, accents included.
                if (exception.ToLower().Contains("erro ao executa a consulta de produtos"))
                    throw new RegraDeNegocioException("Erro ao executar a consulta de produtos. Possível causa: Chave da api não localizada ou incorreta!");
                else if (exception.ToLower().Contains("rota não informada"))
                    throw new RegraDeNegocioException("Rota de integração não informada. Selecione um grupo da sua loja Anota Meu Pedido para fazer a integração.");
                else if (exception.ToLower().Contains("subgrupo não localizado"))
                    throw new RegraDeNegocioException("Subgrupo não localizado. Integre/vincule o grupo do produto para fazer a integração.");
                else if (exception.ToLower().Contains("método ou acesso não permitido"))
                    throw new RegraDeNegocioException("Método ou acesso não permitido. Possível causa: Chave da api não localizada ou incorreta!");
                else if (exception.ToLower().Contains("erro ao executa a consulta de pedidos"))
                    throw new RegraDeNegocioException("Erro ao executar a consulta de pedidos. Possível causa: Chave da api não localizada ou incorreta!");
            }
        
            // Reached when the text is blank or matched no known phrase.
            ErroResponse response;
            try
            {
                response = JsonHelper.DeserializeObject<ErroResponse>(exception);
            }
            catch
            {
                // Text that is not valid ErroResponse JSON becomes the user message verbatim.
                throw new RegraDeNegocioException(exception);
            }
            throw new RegraDeNegocioException(response.Error);
        }

        internal static void TrataErro(WebException webException)
        {
            // Falls back to the exception's own message when there is no HTTP response to read,
            // such as when the connection itself failed.
            var responseErro = webException.Message;
            if (webException.Response != null)
            {
                // The response body usually carries the API's error JSON, so it replaces the
                // generic message; the using block disposes the reader after the body is read.
                using (var stream = new StreamReader(webException.Response.GetResponseStream()))
                {
                    responseErro = stream.ReadToEnd();
                }
            }
            TrataErro(responseErro);
        }

        /// <summary>
        /// A product not marked for deletion that has no complements and no pizzas gets one
        /// zero-price Adicional option named "Único". It reuses the product's own code and stock,
        /// so the product still carries at least one option.
        /// </summary>
        internal static void AjustaProdutoOpcionais(Entidades.Produto produtoDelivery)
        {
            if (!produtoDelivery.Excluir)
            {
                if (produtoDelivery.Complementos.Count == 0 && produtoDelivery.Pizzas.Count == 0)
                {
                    produtoDelivery.Complementos.Add(new ProdutoOpcionais()
                    {
                        CodProdutoOpcional = produtoDelivery.CodProduto,
                        CodProduto = produtoDelivery.CodProduto,
                        Nome = "Único",
                        DescricaoGrupo = "Opções",
                        MensagemErro = string.Empty,
                        TipoOpcional = TipoOpcional.Adicional,
                        ValorUnitario = 0,
                        EstoqueDisponivel = produtoDelivery.EstoqueDisponivel
                    });
                }
            }
        }
    }
}
