/*
 * Brings each variant's stock at the store in line with the local quantity: it reads the current
 * quantity in depot 1 and posts a single movement for the difference. Integrar drives the loop,
 * Post computes the movement, and ConsultaEstoqueVarianteProduto supplies the current value; all
 * three use the Basic authorization header built in the constructor. API errors pass through
 * MagaZordHelper.TrataErro, which throws, and Integrar records them on the product instead of
 * failing the whole call.
 */
using Evvavex.Serialization.Json;
using Evvavex.Util;
using Jalritor.Integracoes.ECommerces.Entidades;
using Jalritor.Integracoes.ECommerces.Excecao;
using Jalritor.Integracoes.ECommerces.MagaZord.Model;
using Jalritor.Util.API;
using Jalritor.Util.API.Entidades;
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Net;

namespace Jalritor.Integracoes.ECommerces.MagaZord.Metodos
{
    class Estoque
    {
        private string urlComunicacao;
        private string token;
        private List<ParameterHeader> listaParameterHeader;

        public Estoque(string urlComunicacao, string token)
        {
            this.urlComunicacao = urlComunicacao;
            this.token = token;

            listaParameterHeader = new List<ParameterHeader>();
            listaParameterHeader.Add(new ParameterHeader
            {
                Name = "Authorization",
                Value = "Basic " + token
            });
        }

        /// <summary>
        /// Only variants that already have a store code and are not marked for deletion are sent. A
        /// TokenException is rethrown so the caller can stop. Any other error stops the loop at
        /// that variant, and its message is kept in produto.MensagemErro.
        /// </summary>
        public Entidades.Produto Integrar(Entidades.Produto produto)
        {
            try
            {
                foreach (var variante in produto.Variantes)
                {
                    if (!string.IsNullOrEmpty(variante.CodigoVarianteIntegracao) && !variante.Excluir)
                        Post(variante);
                }
            }
            catch (TokenException ex)
            {
                throw new TokenException(ex.Message, ex);
            }
            catch (Exception ex)
            {
                produto.MensagemErro = ex.Message;
            }
            return produto;
        }
        
        /// <summary>
        /// Store quantity in depot 1, the last matching entry; null when there is no entry.
        /// </summary>
        public int? ConsultaEstoqueVarianteProduto(string variante)
        {
            int? quantidadeEstoque = null;

            var listaParameterHeader = new List<ParameterHeader>
            {
                new ParameterHeader
                {
                    Name = "Authorization",
                    Value = "Basic " + token
                }
            };
            var listaPrecos = new StockList();
            try
            {
                ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls12;

                var listaParametros = new Dictionary<string, object>();
                listaParametros.Add("produto", variante);

                var finalResult = new Comunicacao(urlComunicacao, "/api/v1/listEstoque", "")
                    .asParameterHeader(listaParameterHeader).GetAsync(listaParametros);

                listaPrecos = JsonHelper.DeserializeObject<StockList>(finalResult);
                // Depot 1 is the same one Post writes movements to, so the read and the write work
                // on one stock.
                if (listaPrecos.data.Count > 0)
                    quantidadeEstoque = listaPrecos.data.LastOrDefault(x => x.deposito == 1)?.quantidadeFisica;
            }
            catch (WebException ex)
            {
                // When present, the server's response body replaces the exception message, so
                // TrataErro can try to read the API's error JSON from it.
                var exceptionText = ex.Message;
                if (ex.Response != null)
                {
                    using (var stream = new StreamReader(ex.Response.GetResponseStream()))
                    {
                        exceptionText = stream.ReadToEnd(); //Response from server
                    }
                }
                MagaZordHelper.TrataErro(exceptionText);
            }
            catch (Exception ex)
            {
                MagaZordHelper.TrataErro(ex);
            }

            return quantidadeEstoque;
        }

        public void Post(ProdutoVariante variante)
        {
            var estoque = new Stock();

            // The current quantity is read before each post, so every call makes two requests, and
            // errors from the read propagate out of Post.
            var estoqueAtual = ConsultaEstoqueVarianteProduto(variante.CodigoVarianteIntegracao.ToString());

            // With no stock entry yet, only a positive local quantity is sent, as an increase of
            // its whole part; zero or less sends nothing.
            if (!estoqueAtual.HasValue)
            {
                if (variante.QuantidadeEstoque > 0)
                {
                    estoque.tipoOperacao = 1;
                    estoque.quantidade = ConversorHelper.Int(Math.Floor(variante.QuantidadeEstoque));
                }
                else
                {
                    return;
                }
            }
            else
            {
                // Type 1 is used for increases and type 2 for decreases, and the quantity is
                // always the whole-unit size of the change. With 10 stored and 7.5 wanted,
                // floor(2.5) removes 2. A local quantity of zero or less removes the whole stored
                // amount, so 10 stored and -3 wanted removes 10.
                if (estoqueAtual > variante.QuantidadeEstoque)
                {
                    estoque.tipoOperacao = 2;
                    if (variante.QuantidadeEstoque > 0)
                    {
                        estoque.quantidade = ConversorHelper.Int(Math.Floor(ConversorHelper.Decimal(estoqueAtual) - variante.QuantidadeEstoque));
                    }
                    else
                    {
                        estoque.quantidade = ConversorHelper.Int(estoqueAtual);
                    }
                }
                else if (estoqueAtual < variante.QuantidadeEstoque)
                {
                    estoque.tipoOperacao = 1;
                    estoque.quantidade = ConversorHelper.Int(Math.Floor(variante.QuantidadeEstoque - ConversorHelper.Decimal(estoqueAtual)));
                }
                else
                {
                    return;
                }
            }

            estoque.produto = variante.CodigoVarianteIntegracao.ToString();
            estoque.deposito = 1;
            estoque.tipo = 1;
            // origemMovimento follows the operation type: 1 for increases, 8 otherwise.
            if (estoque.tipoOperacao == 1)
                estoque.origemMovimento = 1;
            else
                estoque.origemMovimento = 8;
            estoque.valorMovimento = 0;

            try
            {
                var listaStock = JsonHelper.SerializeObject(estoque);
                ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls12;

                var resposta = new Comunicacao(urlComunicacao, "/api/v1/estoque", "")
                    .asParameterHeader(listaParameterHeader).PostJsonAsync(listaStock);

                var response = JsonHelper.DeserializeObject<Response>(resposta);
                // A reply with sucesso false becomes an exception carrying the server's mensagem,
                // which the catch below hands to TrataErro.
                if (!response.sucesso)
                    throw new Exception(response.mensagem);
            }
            catch (WebException ex)
            {
                var exceptionText = ex.Message;
                if (ex.Response != null)
                {
                    using (var stream = new StreamReader(ex.Response.GetResponseStream()))
                    {
                        exceptionText = stream.ReadToEnd(); //Response from server
                    }
                }
                MagaZordHelper.TrataErro(exceptionText);
            }
            catch (Exception ex)
            {
                MagaZordHelper.TrataErro(ex);
            }

        }
    }
}
