/*
 * Requests freight quotes from the Melhor Envio API. The constructor stores a required token.
 * CalcularFrete validates a Frete through ValidaCampos, maps it to a ShipmentCalculate body in
 * either single-package or per-product form, posts it with bearer authentication, and deserializes
 * a list of ShipmentCalculateResponse. Each failure on the request path is turned into
 * RegraDeNegocioException. The result keeps only options without an error and with a custom price,
 * rewritten with a decimal comma.
 */
using Jalritor.Integracoes.MelhorEnvio.Entidades;
using Jalritor.Integracoes.MelhorEnvio.Model;
using Jalritor.Util.API;
using Jalritor.Util.API.Entidades;
using Jalritor.Util.API.Exceptions;
using Jalritor.Util.UI.Mensagens.Exception;
using System;
using System.Collections.Generic;
using System.Linq;
using System.Net;

namespace Jalritor.Integracoes.MelhorEnvio
{
    public class MelhorEnvio
    {
        private string Token;

        /// <summary>
        /// A null or empty token fails here, so no instance exists without one.
        /// </summary>
        public MelhorEnvio(Entidades.Configuracao configuracao)
        {
            if (string.IsNullOrEmpty(configuracao.Token))
                throw new RegraDeNegocioException("Token obrigatório para comunicação não informado. Verifique!");

            Token = configuracao.Token;
        }

        public List<Model.ShipmentCalculateResponse> CalcularFrete(Entidades.Frete frete)
        {
            var parameterAccept = new ParameterHeader();

            var response = new List<Model.ShipmentCalculateResponse>();

            // Fixed service address; the token is the only per-instance setting.
            var baseURL = "https://www.melhorenvio.com.br";
            var endpoint = "/api/v2/me/shipment/calculate";

            try
            {

                // Runs inside the try, so its RegraDeNegocioException reaches the matching catch
                // below and is rethrown with the same message.
                ValidaCampos(frete);

                var shipmentCalculateRequest = new Model.ShipmentCalculate();

                shipmentCalculateRequest.from.postal_code = frete.CEPOrigem;
                shipmentCalculateRequest.to.postal_code = frete.CEPDestino;
                shipmentCalculateRequest.options.receipt = frete.AvisoRecebimento;
                shipmentCalculateRequest.options.own_hand = frete.MaoPropria;

                // Package mode applies only when a Pacote exists and the product list is empty,
                // and the package's total value becomes the insurance value. If Pacote is null and
                // there are no products, neither package nor products is set.
                if (frete.Pacote != null && frete.Produtos.Count() == 0)
                {
                    shipmentCalculateRequest.options.insurance_value = frete.Pacote.ValorTotalProdutos;
                    shipmentCalculateRequest.package = new Model.Package();
                    shipmentCalculateRequest.package.height = frete.Pacote.Altura;
                    shipmentCalculateRequest.package.width = frete.Pacote.Largura;
                    shipmentCalculateRequest.package.length = frete.Pacote.Comprimento;
                    shipmentCalculateRequest.package.weight = frete.Pacote.Peso;
                }
                else if (frete.Produtos.Count() > 0)
                {
                    shipmentCalculateRequest.products = new List<Model.Product>();
                    foreach (var produto in frete.Produtos)
                    {
                        var productShipment = new Model.Product();

                        productShipment.id = produto.ID.ToString();
                        productShipment.height = produto.Altura;
                        productShipment.width = produto.Largura;
                        productShipment.length = produto.Comprimento;
                        productShipment.weight = produto.Peso;
                        productShipment.quantity = produto.Quantidade;
                        productShipment.insurance_value = produto.ValorTotal;

                        shipmentCalculateRequest.products.Add(productShipment);
                    }
                }
                var requestBody = Evvavex.Serialization.Json.JsonHelper.SerializeObject(shipmentCalculateRequest);

                parameterAccept.Name = "Accept";
                parameterAccept.Value = "application/json";
                // Adds an Accept: application/json header alongside the bearer token.
                var request = new Comunicacao(baseURL, endpoint, "").asAuthenticationHeaderBaerer(Token).asParameterHeader(parameterAccept);
                var responseAPI = request.PostJsonAsync(requestBody, null);
                response = Evvavex.Serialization.Json.JsonHelper.DeserializeObject<List<ShipmentCalculateResponse>>(responseAPI);
            }
            catch (WebException ex)
            {
                var responseWebException = ex.Message;
                if (ex.Response != null)
                {
                    using (var reader = new System.IO.StreamReader(ex.Response.GetResponseStream()))
                    {
                        responseWebException = reader.ReadToEnd();
                    }
                }
                throw new RegraDeNegocioException(responseWebException);
            }
            catch (RegraDeNegocioException ex)
            {
                throw new RegraDeNegocioException(ex.Message);
            }
            catch (RequestException ex)
            {
                if (ex.StatusCode == HttpStatusCode.Unauthorized)
                    throw new RegraDeNegocioException("Não autenticado! Seu token de acesso expirou ou é inválido! Para gerar um novo token acesse o painel de controle do Melhor Envio (Menu Gerenciar/Tokens/Novo Token). Ao gerar o token deve ser marcada a opção Cotação de fretes (shipping-calculate).");

                throw new RegraDeNegocioException(ex.Message);
            }
            catch (Exception ex)
            {
                throw new RegraDeNegocioException(ex.Message);
            }

            // Drops entries that carry an error or have no custom_price.
            response = response.Where(x => string.IsNullOrEmpty(x.error) && !string.IsNullOrEmpty(x.custom_price)).ToList();
            // Swaps each dot for a comma, so "23.45" becomes "23,45".
            response.ForEach(x => x.custom_price = x.custom_price.Replace(".", ","));

            return response;
        }

        /// <summary>
        /// Public, so a Frete can be checked without calling the API. Throws on the first failing
        /// rule, in the order written.
        /// </summary>
        public void ValidaCampos(Entidades.Frete frete)
        {
            if (string.IsNullOrEmpty(frete.CEPOrigem))
                throw new RegraDeNegocioException("CEP de origem não informado.");

            if (string.IsNullOrEmpty(frete.CEPDestino))
                throw new RegraDeNegocioException("CEP de destino não informado.");

            // Pacote fields are checked only in package mode, matching the branch in
            // CalcularFrete, and each must be greater than zero.
            if (frete.Pacote != null && frete.Produtos.Count() == 0)
            {
                if (frete.Pacote.Altura <= 0)
                    throw new RegraDeNegocioException("Altura do pacote não informada.");

                if (frete.Pacote.Largura <= 0)
                    throw new RegraDeNegocioException("Largura do pacote não informada.");

                if (frete.Pacote.Comprimento <= 0)
                    throw new RegraDeNegocioException("Comprimento do pacote não informado.");

                if (frete.Pacote.Peso <= 0)
                    throw new RegraDeNegocioException("Peso do pacote não informado.");

                if (frete.Pacote.ValorTotalProdutos <= 0)
                    throw new RegraDeNegocioException("Valor total dos produtos do pacote não informado.");
            }

            // Each product must have a positive ID, quantity, dimensions, weight and total value.
            // Messages name the product by its ID.
            if (frete.Produtos != null && frete.Produtos.Count() > 0)
            {
                foreach (var produto in frete.Produtos)
                {
                    if (produto.ID <= 0)
                        throw new RegraDeNegocioException("Código do produto não informado.");

                    if (produto.Quantidade <= 0)
                        throw new RegraDeNegocioException($"Quantidade do produto [{produto.ID}] não informada.");

                    if (produto.Altura <= 0)
                        throw new RegraDeNegocioException($"Altura do produto [{produto.ID}] não informada.");

                    if (produto.Largura <= 0)
                        throw new RegraDeNegocioException($"Largura do produto [{produto.ID}] não informada.");

                    if (produto.Comprimento <= 0)
                        throw new RegraDeNegocioException($"Comprimento do produto [{produto.ID}] não informado.");

                    if (produto.Peso <= 0)
                        throw new RegraDeNegocioException($"Peso do produto [{produto.ID}] não informado.");

                    if (produto.ValorTotal <= 0)
                        throw new RegraDeNegocioException($"Valor Total do produto [{produto.ID}] não informado.");
                }
            }
        }
    }
}
