/*
 * Keeps each variant of one store product in sync, using the product id given to the constructor
 * to build every /products/{id}/variants path. Integrar goes through the product's variants and
 * sends each one to Post, Put or Delete based on its stored variant id and its Excluir flag. A
 * failure is recorded on that single variant, so the remaining variants are still processed; token
 * failures stop the whole loop. Post and Put build the same Variant payload from the configuration
 * flags. Put also copies the variant's current values from the store when the local variant has no
 * grade description.
 */
using Evvavex.Serialization.Json;
using Evvavex.Util;
using Jalritor.Util.API;
using Jalritor.Util.API.Entidades;
using Jalritor.Integracoes.ECommerces.Entidades;
using Jalritor.Integracoes.ECommerces.NuvemShop.Model;
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Net;

namespace Jalritor.Integracoes.ECommerces.NuvemShop.Metodos
{
    internal class Variante
    {
        private string urlComunicacao;
        private List<ParameterHeader> listaParameterHeader;
        /// <summary>
        /// The store id of the parent product, fixed for the lifetime of this instance; every
        /// request is made under that product.
        /// </summary>
        private int codProdutoIntegracao;
        private ECommerceConfiguracao eCommerceConfiguracao;
        public Variante(string urlComunicacao, string token, string userAgent, int codProdutoIntegracao, ECommerceConfiguracao configuracao)
        {
            // Removes a single trailing slash so the later "/products/..." paths do not produce a
            // double slash.
            if (urlComunicacao.LastIndexOf("/").Equals(urlComunicacao.Length - 1))
                this.urlComunicacao = urlComunicacao.Remove(urlComunicacao.LastIndexOf("/"));
            else
                this.urlComunicacao = urlComunicacao;

            // Auth and User-Agent headers shared by every request; the token is sent as "bearer "
            // plus the token.
            this.listaParameterHeader = new List<ParameterHeader>();
            listaParameterHeader.Add(new ParameterHeader { Name = "Authentication", Value = "bearer " + token });
            listaParameterHeader.Add(new ParameterHeader { Name = "User-Agent", Value = userAgent });
            this.codProdutoIntegracao = codProdutoIntegracao;
            eCommerceConfiguracao = configuracao;
        }
        /// <summary>
        /// Returns the same product; the results are written onto each of its variants.
        /// </summary>
        public Integracoes.ECommerces.Entidades.Produto Integrar(Integracoes.ECommerces.Entidades.Produto produto)
        {
            foreach (Integracoes.ECommerces.Entidades.ProdutoVariante produtoVariante in produto.Variantes)
            {
                try
                {
                    // Unlike product deletion, a variant is deleted only when it already has a
                    // positive store id; a variant with id 0 and Excluir true is skipped.
                    if (ConversorHelper.Int(produtoVariante.CodigoVarianteIntegracao).Equals(0) && !produtoVariante.Excluir)
                        this.Post(produtoVariante);
                    else if (ConversorHelper.Int(produtoVariante.CodigoVarianteIntegracao) > 0 && !produtoVariante.Excluir)
                        this.Put(produtoVariante);
                    else if (ConversorHelper.Int(produtoVariante.CodigoVarianteIntegracao) > 0 && produtoVariante.Excluir)
                        this.Delete(produtoVariante);
                }
                catch (Excecao.TokenException tex)
                {
                    // Rethrowing stops the loop, so the variants after this one are not processed
                    // in this call.
                    throw new Excecao.TokenException(tex.Message, tex);
                }
                catch (Exception ex)
                {
                    // Any other error is stored on that variant, and the loop moves on to the next
                    // one.
                    produtoVariante.MensagemErro = ex.Message;
                }
            }

            return produto;
        }
        /// <summary>
        /// Creates one variant under the parent product and saves the id the store returns.
        /// </summary>
        public void Post(Integracoes.ECommerces.Entidades.ProdutoVariante produtoVariante)
        {
            Variant variant = new Variant();

            if (eCommerceConfiguracao.EnviarPrecoProduto)
            {
                // Zero or negative prices are sent as null; a comma decimal separator is changed
                // to a dot, for example 9,9 becomes "9.9".
                variant.price = produtoVariante.Preco > 0 ? produtoVariante.Preco.ToString().Replace(",", ".") : null;
                variant.promotional_price = produtoVariante.PrecoPromocao > 0 ? produtoVariante.PrecoPromocao.ToString().Replace(",", ".") : null;
            }
            variant.barcode = produtoVariante.CodigoBarra;
            variant.stock_management = true;
            if (eCommerceConfiguracao.EnviarEstoqueProduto)
                variant.stock = ConversorHelper.Int(produtoVariante.QuantidadeEstoque);
            if (eCommerceConfiguracao.EnviarPesoProduto)
                variant.weight = produtoVariante.Peso.ToString().Replace(",", ".");
            if (eCommerceConfiguracao.EnviarDimensoesProduto)
            {
                variant.width = produtoVariante.Largura.ToString().Replace(",", ".");
                variant.height = produtoVariante.Altura.ToString().Replace(",", ".");
                variant.depth = produtoVariante.Comprimento.ToString().Replace(",", ".");
            }
            variant.sku = produtoVariante.Cod;
            if (!string.IsNullOrEmpty(produtoVariante.DescricaoGrade))
            {
                // The value joins Linha and Coluna, for example "Preto" and "G" give "Preto-G";
                // when Coluna is empty only Linha is used.
                variant.values.Add(new Language { pt = produtoVariante.Linha + (string.IsNullOrEmpty(produtoVariante.Coluna) ? "" : "-" + produtoVariante.Coluna) });
            }


            try
            {
                string json = JsonHelper.SerializeObject(variant);
                string result = new Comunicacao(urlComunicacao, "/products/" + codProdutoIntegracao.ToString() + "/variants").asParameterHeader(listaParameterHeader).PostJsonAsync(json);

                VariantResponse variantResponse = JsonHelper.DeserializeObject<VariantResponse>(result);
                // Saving the id lets the next Integrar call update this variant instead of
                // creating it again.
                produtoVariante.CodigoVarianteIntegracao = variantResponse.id.ToString();
            }
            catch (WebException ex)
            {
                // Uses the response body when there is one, because it holds the store's JSON
                // error; otherwise only the exception message is passed to TrataErro.
                string strJsonErro = ex.Message;
                if (ex.Response != null)
                    using (StreamReader reader = new StreamReader(ex.Response.GetResponseStream()))
                        strJsonErro = reader.ReadToEnd();

                NuvemShopHelper.TrataErro(strJsonErro);
            }
            catch (Exception ex)
            {
                NuvemShopHelper.TrataErro(ex);
            }
        }
        /// <summary>
        /// Updates an existing variant at /products/{id}/variants/{variantId}.
        /// </summary>
        public void Put(Integracoes.ECommerces.Entidades.ProdutoVariante produtoVariante)
        {
            Variant variant = new Variant();

            if (eCommerceConfiguracao.EnviarPrecoProduto)
            {
                // Unlike Post, zero is sent as "0" here and a negative price is sent as "0"; for
                // example -5 becomes "0" and 0 stays "0".
                variant.price = produtoVariante.Preco < 0 ? "0" : produtoVariante.Preco.ToString().Replace(",", ".");
                variant.promotional_price = produtoVariante.PrecoPromocao < 0 ? "0" : produtoVariante.PrecoPromocao.ToString().Replace(",", ".");
            }
            variant.barcode = produtoVariante.CodigoBarra;
            variant.stock_management = true;

            if (eCommerceConfiguracao.EnviarEstoqueProduto)
                variant.stock = ConversorHelper.Int(produtoVariante.QuantidadeEstoque) < 0 ? 0 : ConversorHelper.Int(produtoVariante.QuantidadeEstoque);
            if (eCommerceConfiguracao.EnviarPesoProduto)
                variant.weight = produtoVariante.Peso.ToString().Replace(",", ".");
            if (eCommerceConfiguracao.EnviarDimensoesProduto)
            {
                variant.width = produtoVariante.Largura.ToString().Replace(",", ".");
                variant.height = produtoVariante.Altura.ToString().Replace(",", ".");
                variant.depth = produtoVariante.Comprimento.ToString().Replace(",", ".");
            }
            variant.sku = produtoVariante.Cod;
            if (!string.IsNullOrEmpty(produtoVariante.DescricaoGrade))
            {
                variant.values.Add(new Language { pt = produtoVariante.Linha + (string.IsNullOrEmpty(produtoVariante.Coluna) ? "" : "-" + produtoVariante.Coluna) });
            }
            else
            {
                // When the variant has no grade description, its current values are read from the
                // store and sent back unchanged, so the PUT keeps them. This GET is outside the
                // try below, so a failure here reaches Integrar and is recorded on the variant.
                VariantProduct variantResult = new VariantProduct();
                string resultVariant = new Comunicacao(urlComunicacao, "/products/" + codProdutoIntegracao.ToString() + "/variants/" + produtoVariante.CodigoVarianteIntegracao.ToString()).asParameterHeader(listaParameterHeader).GetAsync();
                variantResult = JsonHelper.DeserializeObject<VariantProduct>(resultVariant);
                List<string> lista = variantResult.values.Select(x => x.pt).ToList();
                foreach (string item in lista)
                {
                    variant.values.Add(new Language { pt = item });
                }                
            }

            try
            {
                string json = JsonHelper.SerializeObject(variant);
                string result = new Comunicacao(urlComunicacao, "/products/" + codProdutoIntegracao.ToString() + "/variants/" + produtoVariante.CodigoVarianteIntegracao.ToString()).asParameterHeader(listaParameterHeader).PutJsonAsync(json);

                // The id from the response overwrites the stored variant id.
                VariantResponse variantResponse = JsonHelper.DeserializeObject<VariantResponse>(result);
                produtoVariante.CodigoVarianteIntegracao = variantResponse.id.ToString();
            }
            catch (WebException ex)
            {
                string strJsonErro = ex.Message;
                if (ex.Response != null)
                    using (StreamReader reader = new StreamReader(ex.Response.GetResponseStream()))
                        strJsonErro = reader.ReadToEnd();

                NuvemShopHelper.TrataErro(strJsonErro);
            }
            catch (Exception ex)
            {
                try
                {
                    // The exception message is read as the store's JSON error; if it cannot be
                    // parsed, the original exception goes to TrataErro.
                    Error error = JsonHelper.DeserializeObject<Error>(ex.Message);

                    // When the variant no longer exists on the store, it is marked "EXCLUIR" and
                    // the method returns without calling TrataErro.
                    if (error.description.Equals("Product_Variant with such id does not exist"))
                    {
                        produtoVariante.MensagemErro = "EXCLUIR";
                        return;
                    }
                    else
                    {
                        NuvemShopHelper.TrataErro(ex);
                    }
                }
                catch
                {
                    NuvemShopHelper.TrataErro(ex);
                }
                NuvemShopHelper.TrataErro(ex);
            }
        }
        /// <summary>
        /// Sends DELETE for the variant. Only when that call does not throw is the local store id
        /// cleared and the variant marked "EXCLUIR".
        /// </summary>
        public void Delete(Integracoes.ECommerces.Entidades.ProdutoVariante produtoVariante)
        {
            try
            {
                string result = new Comunicacao(urlComunicacao, "/products/" + codProdutoIntegracao.ToString() + "/variants/" + produtoVariante.CodigoVarianteIntegracao.ToString()).asParameterHeader(listaParameterHeader).DeleteAsync();
                produtoVariante.CodigoVarianteIntegracao = string.Empty;
                produtoVariante.MensagemErro = "EXCLUIR";
            }
            catch (WebException ex)
            {
                string strJsonErro = ex.Message;
                if (ex.Response != null)
                    using (StreamReader reader = new StreamReader(ex.Response.GetResponseStream()))
                        strJsonErro = reader.ReadToEnd();

                NuvemShopHelper.TrataErro(strJsonErro);
            }
            catch (Exception ex)
            {
                try
                {
                    Error error = JsonHelper.DeserializeObject<Error>(ex.Message);

                    // A variant that is already missing on the store gets the same "EXCLUIR"
                    // marker as a successful delete, but its stored id is not cleared.
                    if (error.description.Equals("Product_Variant with such id does not exist"))
                    {
                        produtoVariante.MensagemErro = "EXCLUIR";
                        return;
                    }
                    else
                    {
                        NuvemShopHelper.TrataErro(ex);
                    }
                }
                catch
                {
                    NuvemShopHelper.TrataErro(ex);
                }
                NuvemShopHelper.TrataErro(ex);
            }
        }
    }
}
