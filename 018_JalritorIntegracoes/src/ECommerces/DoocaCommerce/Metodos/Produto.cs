/*
 * Creates, updates or deletes one product in the DoocaCommerce REST API from an Entidades.Produto
 * and writes the remote ids back into it. Integrar picks the call from the product's remote code,
 * read as an int, and from its Excluir flag. Post and Put build the same Model.Product body, and
 * text, reference, price, weight and dimensions are each sent only when the matching
 * ECommerceConfiguracao flag is on. Post also carries every variant in the body and afterwards
 * matches the returned variations to local variants by SKU. Errors become a message on the
 * product, except TokenException, which propagates to the caller.
 */
using Evvavex.Serialization.Json;
using Evvavex.Util;
using Newtonsoft.Json;
using Jalritor.Integracoes.ECommerces.DoocaCommerce.Model;
using Jalritor.Integracoes.ECommerces.Entidades;
using System;
using System.Collections.Generic;
using System.Linq;
using System.Net;

namespace Jalritor.Integracoes.ECommerces.DoocaCommerce.Metodos
{
    internal class Produto
    {

        private string urlComunicacao;
        /// <summary>
        /// One Authorization header, "Bearer " plus the token, reused for every request from this
        /// instance.
        /// </summary>
        private System.Collections.Generic.List<Util.API.Entidades.ParameterHeader> listaParameterHeader;
        private ECommerceConfiguracao eCommerceConfiguracao;

        public Produto(string urlComunicacao, string token, ECommerceConfiguracao configuracao)
        {
            this.urlComunicacao = urlComunicacao;
            this.listaParameterHeader = new System.Collections.Generic.List<Util.API.Entidades.ParameterHeader>();
            this.listaParameterHeader.Add(new Util.API.Entidades.ParameterHeader { Name = "Authorization", Value = "Bearer " + token });
            this.eCommerceConfiguracao = configuracao;
        }
        public Entidades.Produto Integrar(Entidades.Produto produto)
        {
            try
            {
                // CodigoProdutoIntegracao is text read through ConversorHelper.Int. No remote code
                // and no Excluir creates the product; a positive code without Excluir updates it.
                if (ConversorHelper.Int(produto.CodigoProdutoIntegracao) == 0 && !produto.Excluir)
                {
                    Post(produto);
                }
                else if (ConversorHelper.Int(produto.CodigoProdutoIntegracao) > 0 && !produto.Excluir)
                {
                    Put(produto);
                }
                else if (produto.Excluir)
                {
                    Delete(produto);
                }
            }
            catch (Excecao.TokenException ex)
            {
                // Rethrown wrapped, so a token failure reaches the caller instead of being stored
                // on the product.
                throw new Excecao.TokenException(ex.Message, ex);
            }
            catch (System.Exception ex)
            {
                // Whatever Post, Put or Delete throw, including anything raised from
                // DoocaCommerceHelper.TrataErro, ends up as text on the product. The product is
                // still returned.
                produto.MensagemErro = ex.Message;
            }

            return produto;
        }


        public void Post(Entidades.Produto produto)
        {
            Model.Product product = new Model.Product();
            Model.ProductResponse produtoReponse = new Model.ProductResponse();

            product.name = produto.Nome;
            // Ativo goes through ConversorHelper.Int and is sent as the text of that number.
            product.active = ConversorHelper.Int(produto.Ativo).ToString();
            if (this.eCommerceConfiguracao.EnviarTextoProduto)
                product.description = produto.Texto;
            if (this.eCommerceConfiguracao.EnviarReferenciaProduto)
                product.short_description = produto.Referencia;
            if (this.eCommerceConfiguracao.EnviarPrecoProduto)
            {
                // With no promotion, price is the normal price and price_compare is "0". With a
                // promotion, price is the promotional value and price_compare the normal one. For
                // example, Preco 100 and PrecoPromocao 80 send price built from 80 and
                // price_compare from 100, each formatted with 2 decimals and '.' as requested of
                // FormatHelper.
                if (produto.PrecoPromocao == 0)
                {
                    product.price_compare = "0";
                    product.price = FormatHelper.ValorDecimalToString(produto.Preco, 2, '.');
                }
                else
                {
                    product.price = FormatHelper.ValorDecimalToString(produto.PrecoPromocao, 2, '.');
                    product.price_compare = FormatHelper.ValorDecimalToString(produto.Preco, 2, '.');
                }
            }
            if (this.eCommerceConfiguracao.EnviarPesoProduto)
                product.weight = FormatHelper.ValorDecimalToString(produto.Peso, 2, '.');
            if (this.eCommerceConfiguracao.EnviarDimensoesProduto)
            {
                product.height = FormatHelper.ValorDecimalToString(produto.Altura, 2, '.');
                product.width = FormatHelper.ValorDecimalToString(produto.Largura, 2, '.');
                product.depth = FormatHelper.ValorDecimalToString(produto.Comprimento, 2, '.');
            }

            // Every variant is sent inside the product body. Stock is floored to a whole number,
            // so 7.9 units become "7", and it is "0" when stock sending is off. attribute_value_id
            // stays null unless CodigoVariacaoIntegracao is positive.
            foreach (Entidades.ProdutoVariante variante in produto.Variantes)
            {
                product.variations.Add(new Variation()
                {
                    balance = this.eCommerceConfiguracao.EnviarEstoqueProduto ? ConversorHelper.Int(Math.Floor(variante.QuantidadeEstoque)).ToString() : "0",
                    sku = variante.Cod,
                    active = variante.Ativo,
                    attribute_value_id = variante.CodigoVariacaoIntegracao > 0 ? variante.CodigoVariacaoIntegracao.ToString() : null
                });
            }

            try
            {
                string json = JsonHelper.SerializeObject(product);
                ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls12;
                // New products are posted to the products/ collection path, with no id in it.
                string retorno = new Util.API.Comunicacao(this.urlComunicacao, "products/", "").asParameterHeader(this.listaParameterHeader).PostJsonAsync(json, null);
                produtoReponse = JsonHelper.DeserializeObject<Model.ProductResponse>(retorno);
                // The new remote id is stored as text, so a later Integrar reads it as positive
                // and sends Put.
                produto.CodigoProdutoIntegracao = produtoReponse.id.ToString();
                foreach (ProdutoVariante produtoVariante in produto.Variantes)
                {
                    // Each local variant gets the id of the returned variation whose sku equals
                    // its Cod. CodigoVarianteIntegracao holds that remote variation id, while
                    // CodigoVariacaoIntegracao, sent above, is the attribute value. If no returned
                    // sku matches, Find gives null and reading id throws, which lands in the
                    // general catch below.
                    produtoVariante.CodigoVarianteIntegracao = produtoReponse.variations.Find(x => x.sku.ToString() == produtoVariante.Cod).id.ToString();
                }
            }
            catch (WebException webEx)
            {
                // Uses the server's response body as the message when one exists; otherwise it
                // keeps the exception text.
                string mensagemErroDoocaCommerce = webEx.Message;
                if (webEx.Response != null)
                {
                    using (var stream = new System.IO.StreamReader(webEx.Response.GetResponseStream()))
                    {
                        mensagemErroDoocaCommerce = stream.ReadToEnd();
                    }
                }

                DoocaCommerceHelper.TrataErro(mensagemErroDoocaCommerce);
            }
            catch (Exception ex)
            {
                // Non-HTTP failures, including a failed variant match above, go to TrataErro as
                // the exception.
                DoocaCommerceHelper.TrataErro(ex);
            }
        }

        public void Put(Entidades.Produto produto)
        {
            // Builds the same body as Post, with the same configuration flags, but adds no
            // variations.
            Model.Product product = new Model.Product();
            Model.ProductResponse produtoReponse = new Model.ProductResponse();

            product.name = produto.Nome;
            product.active = ConversorHelper.Int(produto.Ativo).ToString();
            if (this.eCommerceConfiguracao.EnviarTextoProduto)
                product.description = produto.Texto;
            if (this.eCommerceConfiguracao.EnviarReferenciaProduto)
                product.short_description = produto.Referencia;
            if (this.eCommerceConfiguracao.EnviarPrecoProduto)
            {
                if (produto.PrecoPromocao == 0)
                {
                    product.price_compare = "0";
                    product.price = FormatHelper.ValorDecimalToString(produto.Preco, 2, '.');
                }
                else
                {
                    product.price = FormatHelper.ValorDecimalToString(produto.PrecoPromocao, 2, '.');
                    product.price_compare = FormatHelper.ValorDecimalToString(produto.Preco, 2, '.');
                }
            }
            if (this.eCommerceConfiguracao.EnviarPesoProduto)
                product.weight = FormatHelper.ValorDecimalToString(produto.Peso, 2, '.');
            if (this.eCommerceConfiguracao.EnviarDimensoesProduto)
            {
                product.height = FormatHelper.ValorDecimalToString(produto.Altura, 2, '.');
                product.width = FormatHelper.ValorDecimalToString(produto.Largura, 2, '.');
                product.depth = FormatHelper.ValorDecimalToString(produto.Comprimento, 2, '.');
            }

            try
            {
                // Null fields are left out of the JSON, so fields whose configuration flag is off
                // are omitted from the request instead of being sent as null.
                string json = JsonHelper.SerializeObject(product, NullValueHandling.Ignore);
                ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls12;
                // Path is products/{remote id}; for example, code "15" gives products/15.
                string retorno = new Util.API.Comunicacao(urlComunicacao, "products/" + produto.CodigoProdutoIntegracao.ToString(), "").asParameterHeader(this.listaParameterHeader).PutJsonAsync(json, null);
                produtoReponse = JsonHelper.DeserializeObject<Model.ProductResponse>(retorno);
                // The id from the response is written back as text over the stored code.
                produto.CodigoProdutoIntegracao = produtoReponse.id.ToString();
            }
            catch (WebException webEx)
            {
                string mensagemErroDoocaCommerce = webEx.Message;
                if (webEx.Response != null)
                {
                    using (var stream = new System.IO.StreamReader(webEx.Response.GetResponseStream()))
                    {
                        mensagemErroDoocaCommerce = stream.ReadToEnd();
                    }
                }

                DoocaCommerceHelper.TrataErro(mensagemErroDoocaCommerce);
            }
            catch (System.Exception ex)
            {
                try
                {
                    // If the exception message parses as a JSON error whose lowercased error field
                    // contains "register not found", the product is marked "Excluir" and the
                    // method returns without calling TrataErro.
                    Model.Error erro = JsonHelper.DeserializeObject<Model.Error>(ex.Message);
                    if (erro.error.ToLower().Contains("register not found"))
                    {
                        produto.MensagemErro = "Excluir";
                        return;
                    }
                    else
                    {
                        DoocaCommerceHelper.TrataErro(ex);
                    }
                }
                catch
                {
                    // A message that is not such JSON is passed to TrataErro as the original
                    // exception.
                    DoocaCommerceHelper.TrataErro(ex);
                }
                DoocaCommerceHelper.TrataErro(ex);
            }
        }

        public void Delete(Entidades.Produto produto)
        {
            try
            {
                ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls12;
                // DELETE on products/{remote id}, with no body.
                string retorno = new Util.API.Comunicacao(urlComunicacao, "products/" + produto.CodigoProdutoIntegracao.ToString(), "").asParameterHeader(this.listaParameterHeader).DeleteAsync();
                // On success the remote code is cleared to an empty string and MensagemErro gets
                // "EXCLUIR", so the product no longer carries a remote id.
                produto.CodigoProdutoIntegracao = string.Empty;
                produto.MensagemErro = "EXCLUIR";
            }
            catch (WebException webEx)
            {
                string mensagemErroDoocaCommerce = webEx.Message;
                if (webEx.Response != null)
                {
                    using (var stream = new System.IO.StreamReader(webEx.Response.GetResponseStream()))
                    {
                        mensagemErroDoocaCommerce = stream.ReadToEnd();
                    }
                }

                DoocaCommerceHelper.TrataErro(mensagemErroDoocaCommerce);
            }
            catch (System.Exception ex)
            {
                try
                {
                    Model.Error erro = JsonHelper.DeserializeObject<Model.Error>(ex.Message);
                    // A "register not found" answer is recorded as "Excluir" rather than reported
                    // through TrataErro.
                    if (erro.error.ToLower().Contains("register not found"))
                    {
                        produto.MensagemErro = "Excluir";
                        return;
                    }
                    else
                    {
                        DoocaCommerceHelper.TrataErro(ex);
                    }
                }
                catch
                {
                    DoocaCommerceHelper.TrataErro(ex);
                }

                DoocaCommerceHelper.TrataErro(ex);
            }
        }
    }
}
