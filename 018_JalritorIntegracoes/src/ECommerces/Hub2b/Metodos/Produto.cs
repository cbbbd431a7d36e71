/*
 * Sends local products to the Hub2b API and reads back how a SKU is listed there. Integrar sends
 * each product down one of two paths. CadastrarAtualizar validates the product, builds a one-item
 * JSON list and posts it to setsku. Desconectar finds the SKU's sales channels through its price
 * list and posts a disconnect to each one. RetornaProdutos chains three reads: the price list
 * gives a sales channel, Setup/Systems turns that into a logical name, and the name selects the
 * marketplace SKU listing. Every request goes through Comunicacao and carries the access token
 * that _parameters captured at construction.
 */
using Newtonsoft.Json;
using Newtonsoft.Json.Converters;

using System;
using System.Collections.Generic;
using System.Linq;
using System.Net;
using System.Globalization;
using Jalritor.Integracoes.ECommerces.Hub2b.Model;
using Jalritor.Util.API;
using System.IO;
using Jalritor.Util.UI.Mensagens.Exception;
using Evvavex.Util;
using Jalritor.Integracoes.ECommerces.Entidades;
using Evvavex.Serialization.Json;
using Jalritor.Integracoes.ECommerces.Excecao;

namespace  Jalritor.Integracoes.ECommerces.Hub2b.Metodos
{
    /// <summary>
    /// One instance serves every call for one configuration; because the token dictionary is built
    /// once, the instance keeps sending the token value present when it was constructed.
    /// </summary>
    class Produto
    {
        Jalritor.Integracoes.ECommerces.Entidades.ECommerceConfiguracao _eCommerceConfiguracao;
        Dictionary<string, object> _parameters;
        public Produto(ECommerceConfiguracao configuracao)
        {
            _eCommerceConfiguracao = configuracao;
            // These query parameters are shared by setsku, disconnectsku, listprice and
            // Setup/Systems; GetListSkus copies the token into its own dictionary rather than
            // adding keys to this one.
            _parameters = new Dictionary<string, object>()
            {
                {"access_token", _eCommerceConfiguracao.AccessTokenHub2b}
            };
        }
        /// <summary>
        /// Only TokenException leaves this method; every other exception is stored in MensagemErro
        /// and the same product object is returned, so callers read the outcome from that field.
        /// </summary>
        public Entidades.Produto Integrar(Entidades.Produto produto)
        {
            try
            {
                if (!produto.Excluir)
                    CadastrarAtualizar(produto);
                else if (produto.Excluir)
                    Desconectar(produto);
            }
            catch (TokenException tex)
            {
                // Token failures are rethrown with the original as inner exception, so they reach
                // the caller instead of being recorded on the product like other errors.
                throw new TokenException(tex.Message, tex);
            }
            catch (Exception ex)
            {
                produto.MensagemErro = ex.Message;
            }

            return produto;
        }
        /// <summary>
        /// setsku both creates and updates; which item changes depends on the sku that
        /// MontaJsonIntegrarProduto builds.
        /// </summary>
        public void CadastrarAtualizar(Entidades.Produto produto)
        {
            try
            {
                ValidarCamposProduto(produto);
                ProductResponse jsonResp = PostSetSku(MontaJsonIntegrarProduto(produto));
                // A reply that parses but carries a non-blank error becomes an exception, so it
                // reaches TrataErro through the same catch as other failures.
                if (!string.IsNullOrWhiteSpace(jsonResp.error))
                    throw new Exception(jsonResp.error);

                // Stores the SKU that was just sent, so later updates reuse it: Cod 123 was sent
                // as "123P" and is saved as "123P".
                if (string.IsNullOrWhiteSpace(produto.CodigoProdutoIntegracao))
                    produto.CodigoProdutoIntegracao = $"{produto.Cod}P";
            }
            catch (WebException exe)
            {
                string msg = exe.Message;
                // When the server replied, its body replaces the generic WebException message, so
                // TrataErro receives the API's own text.
                if (exe.Response != null)
                    using (var stream = new StreamReader(exe.Response.GetResponseStream()))
                    {
                        msg = stream.ReadToEnd();
                    }
                Hub2bHelper.TrataErro(msg);
            }
            catch (Exception ex)
            {
                Hub2bHelper.TrataErro(ex);
            }
        }
        /// <summary>
        /// On success CodigoProdutoIntegracao is cleared, so a later Integrar without Excluir
        /// builds the SKU from Cod plus "P" again.
        /// </summary>
        public void Desconectar(Entidades.Produto produto)
        {
            ProductResponse jsonResp = new ProductResponse();
            try
            {
                PostDisconnectProduct(produto.CodigoProdutoIntegracao);
                produto.CodigoProdutoIntegracao = string.Empty;
                // A completed disconnect is recorded in MensagemErro as the fixed text EXCLUIR
                // instead of an error message.
                produto.MensagemErro = "EXCLUIR";
            }
            catch (WebException exe)
            {
                string msg = exe.Message;
                if (exe.Response != null)
                    using (var stream = new StreamReader(exe.Response.GetResponseStream()))
                    {
                        msg = stream.ReadToEnd();
                    }
                Hub2bHelper.TrataErro(msg);
            }
            catch (Exception ex)
            {
                Hub2bHelper.TrataErro(ex);
            }
        }

        /// <summary>
        /// The payload is a JSON array holding one Product; numbers are formatted into strings
        /// here, and optional fields stay null when they have no usable value.
        /// </summary>
        private string MontaJsonIntegrarProduto(Entidades.Produto produto)
        {
            Product product = new Product();

            int garantia = ConversorHelper.Int(produto.Garantia);

            if (string.IsNullOrWhiteSpace(produto.CodigoProdutoIntegracao))
                product.sku = $"{produto.Cod}P";
            else
                product.sku = produto.CodigoProdutoIntegracao;

            product.categoryCode = produto.CodProdutosGrupos.ToString();

            // Stock is sent only when the configuration asks for it; Math.Floor drops the fraction
            // first, so 7.9 units are sent as 7.
            if (_eCommerceConfiguracao.EnviarEstoqueProduto)
                product.stock = ConversorHelper.Int(Math.Floor(produto.QuantidadeEstoque)).ToString();

            product.name = produto.Nome;
            product.brand = produto.Marca;
            product.description = string.IsNullOrWhiteSpace(produto.Texto) ? produto.Nome : produto.Texto;
            // The promotional price is used unless it is zero: Preco 100 with PrecoPromocao 0
            // sends 100 as both prices, and PrecoPromocao 80 sends 80 as priceSale.
            product.priceSale = FormatHelper.ValorDecimalToString((produto.PrecoPromocao == 0 ? produto.Preco : produto.PrecoPromocao), 2, '.');
            product.priceBase = FormatHelper.ValorDecimalToString(produto.Preco, 2, '.');
            product.weightKg = FormatHelper.ValorDecimalToString(produto.Peso, 2, '.');
            // Dimensions are divided by 100, taken as centimetres to metres: 25 becomes 0.25. They
            // are written with the invariant culture, so the decimal separator is always a dot and
            // the result does not depend on the culture.
            product.height_m = ConversorHelper.Decimal(produto.Altura / 100).ToString(CultureInfo.InvariantCulture);
            product.width_m = ConversorHelper.Decimal(produto.Largura / 100).ToString(CultureInfo.InvariantCulture);
            product.length_m = ConversorHelper.Decimal(produto.Comprimento / 100).ToString(CultureInfo.InvariantCulture);
            product.ncm = produto.NCM;

            // A warranty of zero or less leaves warrantyMonths null.
            if (garantia > 0)
                product.warrantyMonths = garantia;

            // Only barcodes exactly 13 characters long are sent as ean13; a 12-character code is
            // left out.
            if (!string.IsNullOrWhiteSpace(produto.CodigoBarra) && produto.CodigoBarra.Length == 13)
                product.ean13 = produto.CodigoBarra;

            // A null Imagens makes the ?. test false, so images stays null rather than becoming an
            // empty list.
            if (produto.Imagens?.Count > 0)
            {
                product.images = new List<Image>();
                product.images.AddRange(
                   produto.Imagens
                    .Select(x => new Image()
                    {
                        url = x.CaminhoImagem
                    }).ToList());
            }

            // Both specifications are always sent: PartCode carries Referencia, which
            // ValidarCamposProduto requires, and Composition has the fixed value UNITARY.
            product.specifications = new List<Specification>()
            {
                new Specification()
                {
                    name = "PartCode",
                    value = produto.Referencia,
                    type = 1
                },
                new Specification()
                {
                    name = "Composition",
                    value = "UNITARY",
                    type = 1
                }
            };

            List<Product> Products = new List<Product>()
            {
                product
            };

            // NullValueHandling.Ignore is requested so that fields left null above, such as stock,
            // warrantyMonths, ean13 and images, can be omitted from the JSON.
            return JsonHelper.SerializeObject(Products, Newtonsoft.Json.NullValueHandling.Ignore);
        }
        /// <summary>
        /// RetornaProdutos and PostDisconnectProduct read totalObjects from this result to detect
        /// an unknown SKU, and read salesChannel to address their later calls.
        /// </summary>
        public ListPrice GetListPrices(string sku)
        {
            string jsonRetorno = new Comunicacao(_eCommerceConfiguracao.WebService, $"catalog/product/listprice/{sku}", "")
                  .GetAsync(_parameters);

            return JsonHelper.DeserializeObject<ListPrice>(jsonRetorno);
        }
        public List<SkusList> GetListSkus(string sku,string marketpalce)
        {
            var parameters = new Dictionary<string, object>()
            {
                {"sourceSKU", sku },
                {"access_token", _parameters["access_token"] }
            };

            // The route takes the marketplace logical name and the tenant id, while sourceSKU goes
            // as a query parameter.
            string jsonRetorno = new Comunicacao(_eCommerceConfiguracao.WebService, $"/catalog/product/{marketpalce}/{_eCommerceConfiguracao.IDTenantHub2b}", "")
                  .GetAsync(parameters);

            return JsonHelper.DeserializeObject<List<SkusList>>(jsonRetorno);
        }

        /// <summary>
        /// If an exception reaches TrataErro and TrataErro returns, the result reports zero
        /// products, because listaProdutos starts empty.
        /// </summary>
        public Entidades.ProdutoIntegradoRetorno RetornaProdutos(ProdutoIntegradoFiltros produtoIntegradoFiltros)
        {
            List<ProdutoIntegrado> listaProdutos = new List<ProdutoIntegrado>();
            try
            {
                ListPrice preco = GetListPrices(produtoIntegradoFiltros.SKU);
                if (preco.totalObjects == 0)
                    throw new Exception("SKU não encontrado no e-commerce");

                // Only the first price entry is used: for salesChannel 5, the code finds the
                // system whose idSystem is 5 and takes that system's logicalName for the SKU
                // route.
                string sistemaVenda = GetSystems().Where(x => x.idSystem == preco.response.FirstOrDefault().salesChannel).Select(x => x.logicalName).FirstOrDefault();
                                
                // Grouping by skus.source merges several entries for one source SKU into a single
                // ProdutoIntegrado. Its name comes from the first entry's name, or from
                // description.sourceDescription when that name is null or empty.
                listaProdutos = GetListSkus(produtoIntegradoFiltros.SKU, sistemaVenda).
                    GroupBy(item => item.skus.source).
                    Select(g => new ProdutoIntegrado
                    {
                        CodigoProdutoIntegracao = g.Key,
                        Produto = string.IsNullOrEmpty(g.Select(x => x.name).FirstOrDefault()) ? g.Select(x => x.description.sourceDescription).FirstOrDefault() : g.Select(x => x.name).FirstOrDefault(),
                        SKU = g.Key
                    }).ToList();

            }
            catch (Exception ex)
            {
                Hub2bHelper.TrataErro(ex);
            }
            ProdutoIntegradoRetorno produtoIntegradoRetorno = new ProdutoIntegradoRetorno
            {
                TotalProdutos = listaProdutos.Count,
                ListaProdutosIntegrados = listaProdutos
            };

            return produtoIntegradoRetorno;
        }
        /// <summary>
        /// The checks run in order and stop at the first failure. Stock may be zero but not
        /// negative, height, width, length and weight must be above zero, and the reference must
        /// not be blank.
        /// </summary>
        private void ValidarCamposProduto(Entidades.Produto produto)
        {
            try
            {
                if (produto.QuantidadeEstoque < 0)
                    throw new RegraDeNegocioException("Estoque não informado para o produto!");

                if (produto.Altura <= 0)
                    throw new RegraDeNegocioException("Altura não informada para o produto!");

                if (produto.Largura <= 0)
                    throw new RegraDeNegocioException("Largura não informada para o produto!");

                if (produto.Comprimento <= 0)
                    throw new RegraDeNegocioException("Comprimento não informado para o produto!");

                if (produto.Peso <= 0)
                    throw new RegraDeNegocioException("Peso não informado para o produto!");

                if (string.IsNullOrWhiteSpace(produto.Referencia))
                    throw new RegraDeNegocioException("Referência não informada para o produto!");
            }
            catch (RegraDeNegocioException ex)
            {
                Hub2bHelper.TrataErro(ex);
            }
        }
        //API
        private ProductResponse PostSetSku(string json)
        {
            // Posts to setsku for the configured tenant; CadastrarAtualizar checks the error field
            // of the parsed reply.
            string jsonRetorno = new Comunicacao(_eCommerceConfiguracao.WebService, $"catalog/product/setsku/{_eCommerceConfiguracao.IDTenantHub2b}", "")
                    .PostJsonAsync(json, _parameters);

            return JsonHelper.DeserializeObject<ProductResponse>(jsonRetorno);
        }
        /// <summary>
        /// If the price list has entries on channels 3 and 7, two disconnectsku posts are sent with
        /// the same body. The first reply with an error throws and ends the loop, so later channels
        /// are not attempted.
        /// </summary>
        private void PostDisconnectProduct(string sku)
        {
            ListPrice priceList = GetListPrices(sku);

            // An unknown SKU fails before any disconnect is posted.
            if (priceList.totalObjects == 0)
                throw new RegraDeNegocioException("Produto não encontrado para desconectar.");

            List<ProductDisconnectRequest> productDisconnectRequest = new List<ProductDisconnectRequest>()
            {
                new ProductDisconnectRequest()
                {
                    sourcesku = sku
                }
            };

            string json = Evvavex.Serialization.Json.JsonHelper.SerializeObject(productDisconnectRequest);

            foreach (ListPrice.Response resp in priceList.response)
            {
                string jsonRetorno = new Comunicacao(_eCommerceConfiguracao.WebService, $"catalog/product/disconnectsku/{resp.salesChannel}", "")
                    .PostJsonAsync(json, _parameters);

                ProductResponse jsonResp = JsonHelper.DeserializeObject<ProductResponse>(jsonRetorno);

                // A reply that deserializes to null counts as success; only a non-blank error
                // stops the loop.
                if (!string.IsNullOrWhiteSpace(jsonResp?.error))
                    throw new Exception(jsonResp.error);
            }
        }
        /// <summary>
        /// RetornaProdutos uses this list to turn a sales channel id into a logical name.
        /// </summary>
        private List<SystemsList> GetSystems()
        {
            string jsonRetorno = new Comunicacao(_eCommerceConfiguracao.WebService, "Setup/Systems", "")
                .GetAsync(_parameters);

            return JsonHelper.DeserializeObject<List<SystemsList>>(jsonRetorno);
        }
    }
}
