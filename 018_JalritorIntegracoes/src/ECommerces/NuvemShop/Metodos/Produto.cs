/*
 * Creates, updates or deletes one product on the NuvemShop store by turning the ERP product and
 * its variants into ProductNew JSON and sending it over HTTP through Comunicacao. Integrar picks
 * the operation from the product's stored store id and its Excluir flag, then calls Post, Put or
 * Delete. The base URL, the auth headers and the ECommerceConfiguracao flags set in the
 * constructor are shared by every request. Each flag decides whether a field such as description,
 * brand, price, stock, weight or dimensions is sent. Results go back into the same product object:
 * the new ids, a cleared id after deletion, or a marker or error text in MensagemErro.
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
    internal class Produto
    {
        /// <summary>
        /// Kept without a trailing slash, because every request path added later starts with "/".
        /// </summary>
        private string urlComunicacao;
        private List<ParameterHeader> listaParameterHeader;
        private ECommerceConfiguracao eCommerceConfiguracao;
        public Produto(string urlComunicacao, string token, string userAgent, ECommerceConfiguracao configuracao)
        {
            // Only one trailing slash is removed; for example "host/api/" becomes "host/api",
            // while "host/api" is kept as it is.
            if (urlComunicacao.LastIndexOf("/").Equals(urlComunicacao.Length - 1))
                this.urlComunicacao = urlComunicacao.Remove(urlComunicacao.LastIndexOf("/"));
            else
                this.urlComunicacao = urlComunicacao;

            // Built once here and passed to every request of this instance; the token is sent
            // after a "bearer " prefix in the Authentication header.
            this.listaParameterHeader = new List<ParameterHeader>();
            listaParameterHeader.Add(new ParameterHeader { Name = "Authentication", Value = "bearer " + token });
            listaParameterHeader.Add(new ParameterHeader { Name = "User-Agent", Value = userAgent });
            eCommerceConfiguracao = configuracao;
        }
        /// <summary>
        /// Returns the same product instance it receives, changed in place: ids,
        /// CodigoProdutoIntegracao or MensagemErro may have been set by Post, Put or Delete.
        /// </summary>
        public Integracoes.ECommerces.Entidades.Produto Integrar(Integracoes.ECommerces.Entidades.Produto produto)
        {
            try
            {
                // An id that converts to 0 means the product is not yet on the store, so it is
                // created; a positive id means it is updated; Excluir always leads to Delete,
                // whatever the id. A negative id with Excluir false does nothing.
                if (ConversorHelper.Int(produto.CodigoProdutoIntegracao).Equals(0) && !produto.Excluir)
                    this.Post(produto);
                else if (ConversorHelper.Int(produto.CodigoProdutoIntegracao) > 0 && !produto.Excluir)
                    this.Put(produto);
                else if (produto.Excluir)
                    this.Delete(produto);
            }
            catch (Excecao.TokenException tex)
            {
                // Token failures are rethrown, wrapped around the original, so the caller can stop
                // the whole run instead of recording the error on a single product.
                throw new Excecao.TokenException(tex.Message, tex);
            }
            catch (Exception ex)
            {
                // Any other failure is stored as text on the product and not thrown, so the caller
                // has to check MensagemErro to find it.
                produto.MensagemErro = ex.Message;
            }

            return produto;
        }
        /// <summary>
        /// Builds the full product with all its variants in a single POST, so one request creates
        /// both the product and its variants.
        /// </summary>
        public void Post(Entidades.Produto produto)
        {
            ProductNew productNew = new ProductNew();
            Variant variant;
            ProductResponse productResponse = new ProductResponse();

            productNew.name = new Language { pt = produto.Nome };
            if (eCommerceConfiguracao.EnviarTextoProduto)
                productNew.description = new Language { pt = produto.Texto };
            // The product name is also used as the handle.
            productNew.handle = new Language { pt = produto.Nome };
            productNew.published = produto.Ativo;

            if (eCommerceConfiguracao.EnviarMarcaProduto)
                productNew.brand = produto.Marca;


            if (produto.Variantes.Count() > 0)
            {
                // Each distinct non-empty DescricaoGrade becomes one product attribute; for
                // example, variants with "Cor", "Cor" and "Tamanho" give two attributes.
                List<string> variacoes = produto.Variantes.Where(var => var.DescricaoGrade != string.Empty).Select(var => var.DescricaoGrade).Distinct().ToList();
                
                if (variacoes.Count() > 0)
                {
                    productNew.attributes = new List<Language>();

                    foreach (string variacao in variacoes)
                    {
                        productNew.attributes.Add(new Language { pt = variacao });
                    }
                }
                // The variant list is built only when the product has variants; otherwise no
                // variants are added here.
                productNew.variants = new List<Variant>();
                foreach (ProdutoVariante produtoVariante in produto.Variantes)
                {
                    variant = new Variant();
                    if (eCommerceConfiguracao.EnviarPrecoProduto)
                    {
                        // Zero or negative prices are left null instead of being sent as a number.
                        // The decimal text has its comma changed to a dot, so a price of 12,5
                        // under a comma culture is sent as "12.5".
                        variant.price = produtoVariante.Preco > 0 ? produtoVariante.Preco.ToString().Replace(",", ".") : null;
                        variant.promotional_price = produtoVariante.PrecoPromocao > 0 ? produtoVariante.PrecoPromocao.ToString().Replace(",", ".") : null;
                    }
                    variant.barcode = produtoVariante.CodigoBarra;
                    // Stock management is always turned on, even when EnviarEstoqueProduto is
                    // false and no stock figure is set.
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
                    // The variant value joins Linha and Coluna with a hyphen, for example "Azul"
                    // and "M" give "Azul-M"; an empty Coluna gives only "Azul".
                    if (!string.IsNullOrEmpty(produtoVariante.DescricaoGrade))
                        variant.values.Add(new Language { pt = produtoVariante.Linha + (string.IsNullOrEmpty(produtoVariante.Coluna) ? "" : "-" + produtoVariante.Coluna) });

                    productNew.variants.Add(variant);
                }
            }

            try
            {
                string json = JsonHelper.SerializeObject(productNew);
                // The serialized product is posted to the products collection with the shared
                // headers; the response body is the created product.
                string result = new Comunicacao(urlComunicacao, "/products/").asParameterHeader(listaParameterHeader).PostJsonAsync(json);

                productResponse = JsonHelper.DeserializeObject<ProductResponse>(result);
                // The store id is saved on the product, so the next Integrar call takes the Put
                // path.
                produto.CodigoProdutoIntegracao = productResponse.id.ToString();
                foreach (ProdutoVariante produtoVariante in produto.Variantes)
                {
                    // Store variant ids are matched back to local variants by sku, so each
                    // variant's Cod has to match a sku in the response.
                    produtoVariante.CodigoVarianteIntegracao = productResponse.variants.Find(x => x.sku == produtoVariante.Cod).id.ToString();
                }                    
            }
            catch (WebException ex)
            {
                // Uses the HTTP response body when there is one, because it carries the store's
                // JSON error text; otherwise only the exception message is passed on.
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
        /// Sends only product-level fields and attributes to /products/{id}; the variants are left
        /// out of this request, so their prices and stock do not change here.
        /// </summary>
        public void Put(Integracoes.ECommerces.Entidades.Produto produto)
        {
            ProductNew productNew = new ProductNew();
            ProductResponse productResponse = new ProductResponse();

            productNew.name = new Language { pt = produto.Nome };
            if (eCommerceConfiguracao.EnviarTextoProduto)
                productNew.description = new Language { pt = produto.Texto };
            productNew.handle = new Language { pt = produto.Nome };
            productNew.published = produto.Ativo;

            if (eCommerceConfiguracao.EnviarMarcaProduto)
                productNew.brand = produto.Marca;

            if (produto.Variantes.Count() > 0)
            {
                List<string> variacoes = produto.Variantes.Where(var => var.DescricaoGrade != string.Empty).Select(var => var.DescricaoGrade).Distinct().ToList();

                if (variacoes.Count() > 0)
                {
                    productNew.attributes = new List<Language>();

                    foreach (string variacao in variacoes)
                    {
                        productNew.attributes.Add(new Language { pt = variacao });
                    }
                }
            }

            try
            {
                string json = JsonHelper.SerializeObject(productNew);
                string result = new Comunicacao(urlComunicacao, "/products/" + produto.CodigoProdutoIntegracao.ToString()).asParameterHeader(listaParameterHeader).PutJsonAsync(json);

                productResponse = JsonHelper.DeserializeObject<ProductResponse>(result);
                // The id from the response overwrites the stored one.
                produto.CodigoProdutoIntegracao = productResponse.id.ToString();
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
                // The exception message is read as the store's JSON error; if it cannot be parsed,
                // the bare catch passes the original exception to TrataErro.
                try
                {
                    Error error = JsonHelper.DeserializeObject<Error>(ex.Message);

                    // When the store reports that the product id no longer exists, the product is
                    // marked "Excluir" and the method returns without calling TrataErro.
                    if(error.description.Equals("Product with such id does not exist"))
                    {
                        produto.MensagemErro = "Excluir";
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
        /// Clears the product's store link and marks it "EXCLUIR". The DELETE request is sent only
        /// when ExcluirProdutoComMultiplasAssociacoes is true; otherwise only the local link is
        /// cleared.
        /// </summary>
        public void Delete(Integracoes.ECommerces.Entidades.Produto produto)
        {
            try
            {
                string result = string.Empty;
                if(produto.ExcluirProdutoComMultiplasAssociacoes)
                    result= new Comunicacao(urlComunicacao, "/products/" + produto.CodigoProdutoIntegracao.ToString()).asParameterHeader(listaParameterHeader).DeleteAsync();
                // Runs only if no exception was thrown above, so a failed DELETE leaves the stored
                // id in place.
                produto.CodigoProdutoIntegracao = string.Empty;
                produto.MensagemErro = "EXCLUIR";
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

                    // Same check as in Put: a product id that is already gone on the store is
                    // marked "Excluir" and is not treated as an error.
                    if (error.description.Equals("Product with such id does not exist"))
                    {
                        produto.MensagemErro = "Excluir";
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
