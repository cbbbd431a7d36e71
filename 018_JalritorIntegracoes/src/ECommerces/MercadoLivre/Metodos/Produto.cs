/*
 * Creates, updates or deletes one local product as a Mercado Livre listing and writes the outcome
 * back onto the same product object. Integrar picks the path from CodigoProdutoIntegracao and
 * Excluir. Cadastrar and Atualizar validate the product and build a JSON body through the
 * MontaJson methods, which use RetornaGarantiaProduto, RetornaCategoriaAtributos and
 * RetornaProdutoVariante, then send it through the Post/Put helpers. Deletar closes the listing
 * and then deletes it, retrying the delete step. The class's own request helpers all go through
 * Comunicacao with the configuration's WebService base and the ParameterHeader given to the
 * constructor. Results come back as the listing code, status, variant codes and MensagemErro on
 * the product and its variants.
 */
using Newtonsoft.Json;
using Jalritor.Integracoes.ECommerces.Excecao;
using Jalritor.Integracoes.ECommerces.MercadoLivre.Model;
using static Jalritor.Integracoes.ECommerces.MercadoLivre.Model.CategoryAttributes;
using Jalritor.Util.API;
using Jalritor.Util.API.Entidades;
using Jalritor.Util.API.Exceptions;
using Jalritor.Util.UI.Mensagens.Exception;
using System;
using System.Collections.Generic;
using System.Linq;
using System.Net;
using System.Threading;
using Attribute = Jalritor.Integracoes.ECommerces.MercadoLivre.Model.CategoryAttributes.Attribute;

namespace Jalritor.Integracoes.ECommerces.MercadoLivre.Metodos
{
    /// <summary>
    /// Holds only the configuration and the request header, so after construction its methods can
    /// be called in any order without setting up further state.
    /// </summary>
    internal class Produto
    {
        /// <summary>
        /// Supplies the WebService base address and the Enviar* switches that decide which product
        /// fields are validated and which are sent.
        /// </summary>
        private Integracoes.ECommerces.Entidades.ECommerceConfiguracao _eCommerceConfiguracao;
        /// <summary>
        /// Overwritten by the constructor's argument. The same header object goes to every
        /// Comunicacao call here and to Categoria.
        /// </summary>
        private ParameterHeader _parameterHeader = new ParameterHeader();

        public Produto(Integracoes.ECommerces.Entidades.ECommerceConfiguracao eCommerceConfiguracao, ParameterHeader parameterHeader)
        {
            _eCommerceConfiguracao = eCommerceConfiguracao;
            _parameterHeader = parameterHeader;
        }
        /// <summary>
        /// A blank CodigoProdutoIntegracao with Excluir false means create, a filled code with
        /// Excluir false means update, and Excluir true means delete whatever the code holds. It
        /// returns the instance it was given, mutated in place.
        /// </summary>
        public Integracoes.ECommerces.Entidades.Produto Integrar(Integracoes.ECommerces.Entidades.Produto produto)
        {
            try
            {
                if (string.IsNullOrWhiteSpace(produto.CodigoProdutoIntegracao) && !produto.Excluir) //INSERT
                    Cadastrar(produto);
                else if (!string.IsNullOrWhiteSpace(produto.CodigoProdutoIntegracao) && !produto.Excluir) //UPDATE
                    Atualizar(produto);
                else if (produto.Excluir) //DELETE
                    Deletar(produto);
            }
            catch (TokenException ex)
            {
                // Token failures escape to the caller. Every other exception is caught below and
                // stored on the product instead.
                throw new TokenException(ex.Message, ex);
            }
            catch (Exception ex)
            {
                // The method still returns normally after storing the message. If the code is
                // still blank and the product was not a delete, the failed operation was a create,
                // so each variant flagged GradeAtualizacao is also marked "EXCLUIR".
                produto.MensagemErro = ex.Message;
                if (string.IsNullOrWhiteSpace(produto.CodigoProdutoIntegracao) && !produto.Excluir)
                {
                    foreach (var item in produto.Variantes)
                    {
                        if (item.GradeAtualizacao)
                            item.MensagemErro = "EXCLUIR";
                    }
                }
            }
            return produto;
        }
        /// <summary>
        /// Validates the product, posts the new listing, optionally posts its description, then
        /// copies the returned ids onto the product. CodigoProdutoIntegracao is written only after
        /// both calls return, so a failure in either one leaves it blank.
        /// </summary>
        private void Cadastrar(Integracoes.ECommerces.Entidades.Produto produto)
        {
            try
            {
                ValidaCampos(produto);

                string json = MontaJsonCadastrarProduto(produto);

                ProductResponse productResponse = PostItems(json);

                // The description is a second call to items/{id}/description, using the id the
                // POST just returned.
                if (_eCommerceConfiguracao.EnviarTextoProduto && !string.IsNullOrWhiteSpace(produto.Texto))
                    PostItemsDescription(productResponse.id, produto.Texto);

                produto.CodigoProdutoIntegracao = productResponse.id;
                // The status is set locally and is not read from the response.
                produto.StatusAnuncioIntegracao = "active";

                foreach (Integracoes.ECommerces.Entidades.ProdutoVariante prodVariante in produto.Variantes)
                {
                    prodVariante.CodigoVarianteIntegracao = productResponse.variations.Select(x => x.id).FirstOrDefault().ToString();
                }

            }
            catch (WebException webException)
            {
                // A WebException reaches MercadoLivreHelper.TratarErro as the exception itself;
                // any other error reaches it only as its message.
                MercadoLivreHelper.TratarErro(webException);
            }
            catch (Exception exception)
            {
                MercadoLivreHelper.TratarErro(exception.Message);
            }
        }
        /// <summary>
        /// Validates the product, PUTs the rebuilt listing, then adjusts the listing type,
        /// description and variant codes from the response. MontaJsonAtualizarProduto never sets
        /// listing_type_id, so a changed type needs the separate call below.
        /// </summary>
        private void Atualizar(Integracoes.ECommerces.Entidades.Produto produto)
        {
            try
            {
                ValidaCampos(produto);

                string json = string.Empty;
                // When per-listing names exist, the entry keyed by this listing's code replaces
                // Nome before the body is built.
                if (produto.NomesProdutosEcommerce?.Count > 0)
                    produto.Nome = produto.NomesProdutosEcommerce.FirstOrDefault(x => x.Key.Equals(produto.CodigoProdutoIntegracao)).Value;

                json = MontaJsonAtualizarProduto(produto);

                ProductResponse productResponse = PutItems(produto.CodigoProdutoIntegracao, json);

                // Unlike on create, the status here comes from the platform's reply.
                produto.StatusAnuncioIntegracao = productResponse.status;

                // Only a difference between the reported listing type and TipoAnuncioIntegracao
                // triggers the extra POST to items/{id}/listing_type.
                if (!productResponse.listing_type_id.Equals(produto.TipoAnuncioIntegracao))
                {
                    json = MontaJsonAtualizarTipoAnuncio(produto.TipoAnuncioIntegracao);
                    PostItemsListingType(produto.CodigoProdutoIntegracao, json);
                }

                if (_eCommerceConfiguracao.EnviarTextoProduto && !string.IsNullOrWhiteSpace(produto.Texto))
                    PutItemsDescription(productResponse.id, produto.Texto);

                foreach (Integracoes.ECommerces.Entidades.ProdutoVariante prodVariante in produto.Variantes)
                {
                    // A variant without a code takes the first response variation id that no
                    // variant in the list holds yet. The list is rebuilt on every pass, so ids
                    // assigned earlier in this loop are skipped. Example: the response has A, B, C
                    // and the variants hold A, blank, blank; the first blank gets B and the second
                    // gets C.
                    if (string.IsNullOrWhiteSpace(prodVariante.CodigoVarianteIntegracao))
                        prodVariante.CodigoVarianteIntegracao = productResponse.variations.Where(x => !produto.Variantes.Select(y => y.CodigoVarianteIntegracao).ToList().Contains(x.id)).Select(x => x.id).FirstOrDefault();


                    // Variants flagged Excluir were left out of the PUT body, so their code is
                    // cleared and they are marked "EXCLUIR" for the caller.
                    if (prodVariante.Excluir)
                    {
                        prodVariante.CodigoVarianteIntegracao = string.Empty;
                        prodVariante.MensagemErro = "EXCLUIR";
                    }
                }
            }
            catch (WebException webException)
            {
                MercadoLivreHelper.TratarErro(webException);
            }
            catch (Exception exception)
            {
                MercadoLivreHelper.TratarErro(exception.Message);
            }
        }
        /// <summary>
        /// Makes two PUTs on the same item. The first sets status closed and is not retried, so a
        /// failure there goes straight to the outer catch. The second sets deleted and runs inside
        /// the retry loop.
        /// </summary>
        private void Deletar(Integracoes.ECommerces.Entidades.Produto produto)
        {
            try
            {
                int tentativasEnvio = 0;
                ProductPutRequest productPutRequest = new ProductPutRequest();
                productPutRequest.status = "closed";
                DeleteItems(produto.CodigoProdutoIntegracao, productPutRequest);//Fechar Anuncio

                // Each failed try goes to TratarExcecaoDeletarProduto, which waits and increments
                // the counter. After the fifth failure the loop ends with the product's code
                // untouched, unless the handler throws first.
                do
                {
                    try
                    {
                        productPutRequest = new ProductPutRequest();
                        productPutRequest.deleted = "true";
                        DeleteItems(produto.CodigoProdutoIntegracao, productPutRequest);//Deletar Anuncio

                        // Only a successful delete clears the code and marks the product
                        // "EXCLUIR". The break leaves the loop at once.
                        produto.CodigoProdutoIntegracao = string.Empty;
                        produto.MensagemErro = "EXCLUIR";
                        break;
                    }
                    catch (WebException webException)
                    {
                        TratarExcecaoDeletarProduto(webException, string.Empty, ref tentativasEnvio);
                    }
                    catch (RequestException requestException)
                    {
                        // RequestException and other errors pass only their message. The handler
                        // uses that text in place of the WebException whenever the text is not
                        // blank.
                        TratarExcecaoDeletarProduto(null, requestException.Message, ref tentativasEnvio);
                    }
                    catch (Exception exception)
                    {
                        TratarExcecaoDeletarProduto(null, exception.Message, ref tentativasEnvio);
                    }

                } while (tentativasEnvio < 5);
            }
            catch (WebException webException)
            {
                MercadoLivreHelper.TratarErro(webException);
            }
            catch (Exception exception)
            {
                MercadoLivreHelper.TratarErro(exception.Message);
            }
        }
        /// <summary>
        /// Builds the full create body: fixed currency, buying mode and condition, then title,
        /// category, listing type, price, stock, warranty terms, attributes and one variation per
        /// variant. It is serialised with NullValueHandling.Ignore, so any member left null is
        /// absent from the JSON.
        /// </summary>
        private string MontaJsonCadastrarProduto(Integracoes.ECommerces.Entidades.Produto produto)
        {
            ProductPostRequest productPostRequest = new ProductPostRequest();
            // Only the video switch is copied onto ProprieadesSerializar here; its other flags
            // keep whatever ProductPostRequest starts with.
            productPostRequest.ProprieadesSerializar.SerializarVideo_id = _eCommerceConfiguracao.EnviarVideoProduto;
            // Takes at most the first six image paths. The same list is reused as picture_ids on
            // every variation.
            List<string> imagensProduto = produto.Imagens.Select(x => x.CaminhoImagem).Take(6).ToList();
            string urlVideoFormatada = string.Empty;
            if (_eCommerceConfiguracao.EnviarVideoProduto && (produto.UrlVideoProdutosECommerce != null || !string.IsNullOrWhiteSpace(produto.UrlVideoProdutosECommerce)))
            {
                // The video id is what follows "v=" or else the last path segment. Example:
                // "watch?v=abc123&t=10" is cut at '&' to "watch?v=abc123", which contains "V="
                // when upper-cased, so the text after '=' gives "abc123"; "path/abc123" yields
                // "abc123" from the last segment.
                urlVideoFormatada = produto.UrlVideoProdutosECommerce.Split('&')[0];
                if (urlVideoFormatada.ToUpper().Contains("V="))
                    urlVideoFormatada = urlVideoFormatada.Split('=')[1];
                else
                    urlVideoFormatada = urlVideoFormatada.Split('/').Last();
            }

            productPostRequest.title = produto.Nome;
            productPostRequest.category_id = produto.CodigoCategoriasIntegracao;
            productPostRequest.listing_type_id = produto.TipoAnuncioIntegracao;
            productPostRequest.currency_id = "BRL";
            productPostRequest.buying_mode = "buy_it_now";
            productPostRequest.condition = "new";
            productPostRequest.video_id = urlVideoFormatada;
            productPostRequest.price = produto.Preco;
            // Stock is floored before conversion, so 7.9 units are sent as 7.
            productPostRequest.available_quantity = Evvavex.Util.ConversorHelper.Int(Math.Floor(produto.QuantidadeEstoque));
            productPostRequest.seller_custom_field = produto.Cod.ToString();
            productPostRequest = RetornaGarantiaProduto(productPostRequest, produto);

            // Product-level pictures are set only when there are no variants. Otherwise the images
            // travel on each variation.
            if (produto.Variantes.Count == 0)
            {
                productPostRequest.pictures = produto.Imagens.Select(imgProd => new Picture
                {
                    source = imgProd.CaminhoImagem
                }).Take(6).ToList(); ;
            }
            // When TipoAmbienteMercadoLivre is false, the real name is replaced by a fixed test
            // title.
            if (!_eCommerceConfiguracao.TipoAmbienteMercadoLivre)
                productPostRequest.title = "Item de teste - Por Favor, Não Ofertar!";

            // Passing false applies the creation rules: brand, dimensions and weight are required
            // whatever the Enviar* switches say.
            productPostRequest.attributes = RetornaCategoriaAtributos(produto, false);

            foreach (var variante in produto.Variantes)
            {
                productPostRequest.variations.Add(RetornaProdutoVariante(variante, imagensProduto));
            }
            var json = Evvavex.Serialization.Json.JsonHelper.SerializeObject(productPostRequest, NullValueHandling.Ignore);
            return json;
        }
        /// <summary>
        /// Builds the update body after first reading the current listing. If the listing has
        /// sales, this method refuses to change its title or category and throws instead.
        /// </summary>
        private string MontaJsonAtualizarProduto(Integracoes.ECommerces.Entidades.Produto produto)
        {
            ProductPostRequest productPostRequest = new ProductPostRequest();
            // Each Enviar* switch is copied onto the request's matching Serializar flag, covering
            // title, price, stock, video and pictures.
            productPostRequest.ProprieadesSerializar = new ProprieadesSerializar { SerializarTitle = _eCommerceConfiguracao.EnviarDescricaoProduto,
                                                                                   SerializarPrice = _eCommerceConfiguracao.EnviarPrecoProduto,
                                                                                   SerializarAvaliable_Quantity = _eCommerceConfiguracao.EnviarEstoqueProduto,
                                                                                   SerializarVideo_id = _eCommerceConfiguracao.EnviarVideoProduto,
                                                                                   SerializarPictures = _eCommerceConfiguracao.EnviarImagemProduto
                                                                                 };
            string nome = produto.Nome;
            // This is used only to fetch the current listing by its code. If GetItems returns
            // nothing, Dados is null and the listing is treated as having no sales.
            MercadoLivre mercadoLivre = new MercadoLivre(_eCommerceConfiguracao);
            List<string> imagensProduto = produto.Imagens.Select(x => x.CaminhoImagem).Take(6).ToList();
            string urlVideoFormatada = string.Empty;
            if (produto.UrlVideoProdutosECommerce != null || !string.IsNullOrWhiteSpace(produto.UrlVideoProdutosECommerce))
            {
                urlVideoFormatada = produto.UrlVideoProdutosECommerce.Split('&')[0];
                if (urlVideoFormatada.ToUpper().Contains("V="))
                    urlVideoFormatada = urlVideoFormatada.Split('=')[1];
                else
                    urlVideoFormatada = urlVideoFormatada.Split('/').Last();
            }

            if (!_eCommerceConfiguracao.TipoAmbienteMercadoLivre)
                nome = "Item de teste - Por Favor, Não Ofertar!";

            var parameter = mercadoLivre.MontaDicionarioConsultarDadosProdutos(new List<string> { produto.CodigoProdutoIntegracao });
            var Dados = mercadoLivre.GetItems(parameter).FirstOrDefault();

            productPostRequest.seller_custom_field = produto.Cod.ToString();
            productPostRequest.video_id = urlVideoFormatada;
            productPostRequest = RetornaGarantiaProduto(productPostRequest, produto);

            // With sales, the title is checked only when EnviarDescricaoProduto is set, and the
            // comparison ignores case. The category must match exactly. On this path neither value
            // is set on the body.
            if (Dados != null && Dados.body.sold_quantity > 0)
            {
                if (_eCommerceConfiguracao.EnviarDescricaoProduto && !Dados.body.title.Equals(nome, StringComparison.OrdinalIgnoreCase))
                    throw new RegraDeNegocioException("Produto possui vendas. Não é possível alterar o título do mesmo!");

                if (!Dados.body.category_id.Equals(produto.CodigoCategoriasIntegracao))
                    throw new RegraDeNegocioException("Produto possui vendas. Não é possível alterar a categoria do mesmo!");
            }
            else
            {
                // Without sales, or when no data came back, the title (possibly the test title)
                // and the category are sent.
                productPostRequest.title = nome;
                productPostRequest.category_id = produto.CodigoCategoriasIntegracao;
            }

            // A listing without variants carries price, stock and pictures on the item itself.
            // With variants, the product-level pictures are nulled so they drop out of the JSON,
            // and each variation gets its own values.
            if (produto.Variantes.Count == 0)
            {
                productPostRequest.price = produto.Preco;
                productPostRequest.available_quantity = Evvavex.Util.ConversorHelper.Int(produto.QuantidadeEstoque);
                productPostRequest.pictures = produto.Imagens.Select(imgProd => new Picture
                {
                    source = imgProd.CaminhoImagem
                }).Take(6).ToList();
            }
            else
            {
                productPostRequest.pictures = null;
                foreach (var variante in produto.Variantes)
                {
                    // Variants flagged Excluir are left out of the variations sent; Atualizar then
                    // clears their codes.
                    if (!variante.Excluir)
                        productPostRequest.variations.Add(RetornaProdutoVariante(variante, imagensProduto, Dados));
                }
            }

            // Passing true applies the update rules, under which each Enviar* switch decides
            // whether its attribute is required or skipped.
            productPostRequest.attributes = RetornaCategoriaAtributos(produto, true);

            var json = Evvavex.Serialization.Json.JsonHelper.SerializeObject(productPostRequest, NullValueHandling.Ignore);
            return json;
        }
        /// <summary>
        /// The text is passed through TextoHelper.RetirarTagHtml into plain_text. The same body
        /// serves the POST on create and the PUT on update.
        /// </summary>
        private string MontaJsonAtualizarDescricaoProduto(string descricao)
        {
            ProductPutRequest productPostRequest = new ProductPutRequest
            {
                plain_text = Evvavex.Util.TextoHelper.RetirarTagHtml(descricao)
            };
            var json = Evvavex.Serialization.Json.JsonHelper.SerializeObject(productPostRequest, NullValueHandling.Ignore);
            return json;
        }
        /// <summary>
        /// The listing type id travels in the request's id member, the only member set here.
        /// </summary>
        private string MontaJsonAtualizarTipoAnuncio(string tipoAnuncioIntegracao)
        {
            ProductPutRequest productPostRequest = new ProductPutRequest
            {
                id = tipoAnuncioIntegracao
            };
            var json = Evvavex.Serialization.Json.JsonHelper.SerializeObject(productPostRequest, NullValueHandling.Ignore);
            return json;
        }
        /// <summary>
        /// tentativasEnvio counts failures so far. At 4, which is the fifth failure, the error goes
        /// to MercadoLivreHelper.TratarErro, using the text message if it is not blank and the
        /// WebException otherwise. Every call then sleeps 3000 ms and increments the counter
        /// through ref, which is what ends the loop in Deletar.
        /// </summary>
        private void TratarExcecaoDeletarProduto(WebException webException, string exception, ref int tentativasEnvio)
        {
            if (tentativasEnvio == 4)
            {
                if (!string.IsNullOrWhiteSpace(exception))
                    MercadoLivreHelper.TratarErro(exception);
                else
                    MercadoLivreHelper.TratarErro(webException);
            }
            Thread.Sleep(3000);
            tentativasEnvio = tentativasEnvio + 1;
        }
        private List<Attribute> RetornaCategoriaAtributos(Integracoes.ECommerces.Entidades.Produto produto, bool atualizandoProduto)
        {
            Attribute attribute;
            List<Attribute> attributes = new List<Attribute>();
            string validacao = string.Empty;

            // Only attributes that do not allow variations are handled here, taken from the
            // product's stored JSON; variation attributes are built in RetornaProdutoVariante. The
            // category's attribute list from Categoria is loaded for the GTIN check at the end.
            List<Integracoes.ECommerces.Entidades.CategoriaAtributos> categoriaAtributos = Evvavex.Serialization.Json.JsonHelper.DeserializeObject<List<Integracoes.ECommerces.Entidades.CategoriaAtributos>>(produto.JsonAtributosCategoria).Where(x => !x.PermiteVariacoes).ToList();
            List<Integracoes.ECommerces.Entidades.CategoriaAtributosRetorno> categoriaAtributosRetorno = new Categoria(_eCommerceConfiguracao, _parameterHeader).RetornaCategoriasAtributos(produto.CodigoCategoriasIntegracao);

            foreach (Integracoes.ECommerces.Entidades.CategoriaAtributos categoriaAtributo in categoriaAtributos)
            {
                attribute = new Attribute();
                attribute.id = categoriaAtributo.Cod;
                switch (categoriaAtributo.Cod.ToUpper())
                {
                    case "BRAND":
                        // When creating, a blank brand always throws. When updating with
                        // EnviarMarcaProduto set, a blank brand also throws. When updating with
                        // the switch off, the continue skips the attribute entirely, so the brand
                        // is neither checked nor sent.
                        if (string.IsNullOrWhiteSpace(produto.Marca) && (!atualizandoProduto || (_eCommerceConfiguracao.EnviarMarcaProduto & atualizandoProduto)))
                            throw new RegraDeNegocioException("Marca é obrigatória e não foi informada no cadastro do produto.");
                        if (!_eCommerceConfiguracao.EnviarMarcaProduto & atualizandoProduto)
                            continue;
                        attribute.value_name = produto.Marca;
                        break;
                    case "HEIGHT":
                    case "PACKAGE_HEIGHT":
                        // Dimensions follow the same rule under EnviarDimensoesProduto, and a
                        // value of 0 counts as missing.
                        if (produto.Altura == 0 && (!atualizandoProduto || (_eCommerceConfiguracao.EnviarDimensoesProduto & atualizandoProduto)))
                            throw new RegraDeNegocioException("Altura é obrigatória e não foi informada no cadastro do produto.");
                        if (!_eCommerceConfiguracao.EnviarDimensoesProduto & atualizandoProduto)
                            continue;
                        attribute.value_name = produto.Altura.ToString();
                        break;
                    case "LENGTH":
                    case "PACKAGE_LENGTH":
                        if (produto.Comprimento == 0 && (!atualizandoProduto || (_eCommerceConfiguracao.EnviarDimensoesProduto & atualizandoProduto)))
                            throw new RegraDeNegocioException("Comprimento é obrigatório e não foi informado no cadastro do produto.");
                        if (!_eCommerceConfiguracao.EnviarDimensoesProduto & atualizandoProduto)
                            continue;
                        attribute.value_name = produto.Comprimento.ToString();
                        break;
                    case "WIDTH":
                    case "PACKAGE_WIDTH":
                        if (produto.Largura == 0 && (!atualizandoProduto || (_eCommerceConfiguracao.EnviarDimensoesProduto & atualizandoProduto)))
                            throw new RegraDeNegocioException("Largura é obrigatória e não foi informada no cadastro do produto.");
                        if (!_eCommerceConfiguracao.EnviarDimensoesProduto & atualizandoProduto)
                            continue;
                        attribute.value_name = produto.Largura.ToString();
                        break;
                    case "WEIGHT":
                    case "PACKAGE_WEIGHT":
                        // Weight follows the same rule under EnviarPesoProduto, with 0 counting as
                        // missing.
                        if (produto.Peso == 0 && (!atualizandoProduto || (_eCommerceConfiguracao.EnviarPesoProduto & atualizandoProduto)))
                            throw new RegraDeNegocioException("Peso é obrigatório e não foi informado no cadastro do produto.");
                        if (!_eCommerceConfiguracao.EnviarPesoProduto & atualizandoProduto)
                            continue;
                        attribute.value_name = produto.Peso.ToString();
                        break;
                    case "GTIN":
                        // With variants, the product-level GTIN is skipped because each variation
                        // adds its own GTIN from the variant's barcode.
                        if (produto.Variantes.Count > 0)
                            continue;
                        attribute.value_name = produto.CodigoBarra;                 
                        break;
                    case "EMPTY_GTIN_REASON":
                        // A stored ValorID of "0" becomes empty. With no value_name set, the check
                        // below then drops the attribute.
                        attribute.value_id = categoriaAtributo.ValorID == "0" ? "" : categoriaAtributo.ValorID;
                        break;
                    default:
                        // Any other attribute copies both the stored name and the stored id.
                        attribute.value_name = categoriaAtributo.ValorNome;
                        attribute.value_id = categoriaAtributo.ValorID;
                        break;
                }

                // An attribute is kept if its value_id converts to a positive integer or its
                // value_name is not blank. Example: value_id "0" with a blank name is dropped;
                // value_id "0" with name "Azul" is kept.
                if (!(string.IsNullOrWhiteSpace(attribute.value_id) || Evvavex.Util.ConversorHelper.Int(attribute.value_id) <= 0) || !string.IsNullOrWhiteSpace(attribute.value_name))
                    attributes.Add(attribute);
            }

            // This check runs only when there are no variants, the category lists GTIN and no GTIN
            // survived above. Example: GTIN is in the stored JSON but CodigoBarra is blank, so its
            // blank value_name fails the check at 395, and this block handles it.
            if (produto.Variantes.Count == 0 && categoriaAtributosRetorno.Select(x => x.Cod.ToUpper()).Contains("GTIN") && !attributes.Select(x => x.id.ToUpper()).Contains("GTIN"))
            {
                var gtin = categoriaAtributosRetorno.Where(x => x.Cod.ToUpper() == "GTIN").FirstOrDefault();
                // A blank barcode is accepted only if the category does not require GTIN in any of
                // the three ways, or an EMPTY_GTIN_REASON attribute was kept.
                if (string.IsNullOrWhiteSpace(produto.CodigoBarra) && (gtin.TipoObrigatoriedade.Obrigatorio || gtin.TipoObrigatoriedade.ObrigatorioCatalogo || gtin.TipoObrigatoriedade.NovoObrigatorio) && !attributes.Select(x => x.id.ToUpper()).Contains("EMPTY_GTIN_REASON"))
                {
                    throw new RegraDeNegocioException("É necessário informar o Código de Barras para envio. Caso não possua, então deve ser informado o motivo de não possuir.");
                }

                // The barcode is added as it stands, even when blank in the cases the check above
                // allows.
                attributes.Add(new Attribute { id = "GTIN", value_name = produto.CodigoBarra });
            }

            if (!string.IsNullOrWhiteSpace(validacao))
                throw new RegraDeNegocioException(validacao);

            return attributes;
        }
        /// <summary>
        /// Builds one variation from a variant. productsDataResponse is the current listing on
        /// update and null on create.
        /// </summary>
        private Variation RetornaProdutoVariante(Integracoes.ECommerces.Entidades.ProdutoVariante variante, List<string> imagensVariantes, ProductsDataResponse productsDataResponse = null)
        {
            Variation variation = new Variation();
            // An existing, non-deleted variant sends its id; a new variant goes without one.
            if (!string.IsNullOrWhiteSpace(variante.CodigoVarianteIntegracao) && !variante.Excluir)
                variation.id = variante.CodigoVarianteIntegracao;
            // A null price is left out of the JSON, so price changes are sent only when
            // EnviarPrecoProduto is set.
            if (_eCommerceConfiguracao.EnviarPrecoProduto)
                variation.price = variante.Preco;
            else
                variation.price = null;
            // Variants without GradeAtualizacao send only id and price; stock, combinations and
            // pictures are nulled.
            if (variante.GradeAtualizacao)
            {
                bool gradeLinha = !string.IsNullOrWhiteSpace(variante.Linha);
                bool gradeColuna = !string.IsNullOrWhiteSpace(variante.Coluna);
                if (_eCommerceConfiguracao.EnviarEstoqueProduto)
                    variation.available_quantity = Evvavex.Util.ConversorHelper.Int(Math.Floor(variante.QuantidadeEstoque));
                else
                    variation.available_quantity = null;
                if (_eCommerceConfiguracao.EnviarImagemProduto)
                    variation.picture_ids = imagensVariantes;
                else
                    variation.picture_ids = null;
                // Each filled line or column becomes an attribute combination named by its Mercado
                // Livre description field, and a blank description throws. The variant's GTIN is
                // added only when a line or column exists.
                if (gradeLinha || gradeColuna)
                {
                    if (gradeLinha)
                    {
                        if (string.IsNullOrWhiteSpace(variante.DescricaoLinhaMercadoLivreGrade))
                            throw new RegraDeNegocioException("Não foi informado o campo \"Descrição Linha Mercado Livre\" no cadastro da grade.");
                        variation.attribute_combinations.Add(new AttributeCombination
                        {
                            id = variante.DescricaoLinhaMercadoLivreGrade,
                            value_name = variante.Linha
                        });
                    }
                    if (gradeColuna)
                    {
                        if (string.IsNullOrWhiteSpace(variante.DescricaoColunaMercadoLivreGrade))
                            throw new RegraDeNegocioException("Não foi informado o campo \"Descrição Coluna Mercado Livre\" no cadastro da grade.");
                        variation.attribute_combinations.Add(new AttributeCombination
                        {
                            id = variante.DescricaoColunaMercadoLivreGrade,
                            value_name = variante.Coluna
                        });
                    }

                    if (!string.IsNullOrWhiteSpace(variante.CodigoBarra))
                    {
                        variation.attributes.Add(new AttributeCombination
                        {
                            id = "GTIN",
                            value_name = variante.CodigoBarra
                        });
                    }
                }
                else
                {
                    // Without line or column, and only when the current listing already has
                    // variations, the combinations are omitted. picture_ids is dropped too if any
                    // existing variation already has pictures. On create productsDataResponse is
                    // null, so nothing changes here.
                    if (productsDataResponse?.body.variations.Count > 0)
                    {
                        variation.attribute_combinations = null;
                        if (productsDataResponse != null ? productsDataResponse.body.variations.Where(x => x.picture_ids?.Count > 0).Count() > 0 : false)
                            variation.picture_ids = null;
                    }
                }
            }
            else
            {
                variation.available_quantity = null;
                variation.attribute_combinations = null;
                variation.picture_ids = null;
            }

            return variation;
        }
        /// <summary>
        /// Replaces sale_terms with a WARRANTY_TYPE term whose value_id is TipoGarantia and whose
        /// label defaults to "Sem garantia". For the two codes handled by the later branches, the
        /// label changes and a WARRANTY_TIME term is added. The first code checked, and any code
        /// not listed, keep only the default term. The same request object is returned.
        /// </summary>
        public ProductPostRequest RetornaGarantiaProduto(ProductPostRequest productPostRequest, Integracoes.ECommerces.Entidades.Produto produto)
        {
            productPostRequest.sale_terms = new List<Sale_Terms>
            {
                new Sale_Terms
                {
                    id = "WARRANTY_TYPE",
                    name = "Tipo de garantia",
                    value_id = produto.TipoGarantia.ToString(),
                    value_name = "Sem garantia"
                }
            };
            if (produto.TipoGarantia == 6150835) { }
            else if (produto.TipoGarantia == 2230280)
            {
                productPostRequest.sale_terms[0].value_name = "Garantia do vendedor";
                // Example: TempoGarantia 12 with TipoGarantiaPeriodo P gives value_name "12 P" and
                // a value_struct of number 12 with unit P.
                productPostRequest.sale_terms.Add(
                new Sale_Terms
                {
                    id = "WARRANTY_TIME",
                    name = "Tempo de garantia",
                    value_name = produto.TempoGarantia.ToString() + " " + produto.TipoGarantiaPeriodo,
                    value_struct = new Value_Struct
                    {
                        number = produto.TempoGarantia,
                        unit = produto.TipoGarantiaPeriodo
                    }
                });
            }
            else if (produto.TipoGarantia == 2230279)
            {
                productPostRequest.sale_terms[0].value_name = "Garantia de fábrica";
                productPostRequest.sale_terms.Add(
                new Sale_Terms
                {
                    id = "WARRANTY_TIME",
                    name = "Tempo de garantia",
                    value_name = produto.TempoGarantia.ToString() + " " + produto.TipoGarantiaPeriodo,
                    value_struct = new Value_Struct
                    {
                        number = produto.TempoGarantia,
                        unit = produto.TipoGarantiaPeriodo
                    }
                });
            }
            return productPostRequest;
        }
        /// <summary>
        /// Runs before any body is built on create and update. Category and listing type are always
        /// required; at least one image is required only when EnviarImagemProduto is set.
        /// </summary>
        private void ValidaCampos(Integracoes.ECommerces.Entidades.Produto produto)
        {
            if (string.IsNullOrWhiteSpace(produto.CodigoCategoriasIntegracao))
                throw new RegraDeNegocioException("Categoria não informada.");
            if (string.IsNullOrWhiteSpace(produto.TipoAnuncioIntegracao))
                throw new RegraDeNegocioException("Tipo de anúncio não informado.");
            if (produto.Imagens.Count == 0 && _eCommerceConfiguracao.EnviarImagemProduto)
                throw new RegraDeNegocioException("Nenhuma imagem cadastrada para o produto.");
        }

        /// <summary>
        /// POSTs to items under WebService with the shared header and maps the reply to
        /// ProductResponse, whose id and variations Cadastrar reads.
        /// </summary>
        private ProductResponse PostItems(string json)
        {
            string responseJson = new Comunicacao(_eCommerceConfiguracao.WebService, "items", "")
                                     .asParameterHeader(_parameterHeader)
                                     .PostJsonAsync(json, null);

            return Evvavex.Serialization.Json.JsonHelper.DeserializeObject<ProductResponse>(responseJson);
        }
        private void PostItemsDescription(string produtoID, string texto)
        {
            new Comunicacao(_eCommerceConfiguracao.WebService, "items/" + produtoID + "/description", "")
                   .asParameterHeader(_parameterHeader)
                   .PostJsonAsync(MontaJsonAtualizarDescricaoProduto(texto), null);
        }
        /// <summary>
        /// Sends the listing-type body built by MontaJsonAtualizarTipoAnuncio; the reply is not
        /// read.
        /// </summary>
        private void PostItemsListingType(string produtoID, string json)
        {
            new Comunicacao(_eCommerceConfiguracao.WebService, "items/" + produtoID + "/listing_type", "")
                   .asParameterHeader(_parameterHeader)
                   .PostJsonAsync(json, null);
        }
        /// <summary>
        /// PUTs the update body to items/{code} and maps the reply, whose status, listing_type_id,
        /// id and variations Atualizar reads.
        /// </summary>
        private ProductResponse PutItems(string codigoProdutoIntegracao, string json)
        {
            string responseJson = new Comunicacao(_eCommerceConfiguracao.WebService, "items/" + codigoProdutoIntegracao, "")
                                   .asParameterHeader(_parameterHeader)
                                   .PutJsonAsync(json, null);
            return Evvavex.Serialization.Json.JsonHelper.DeserializeObject<ProductResponse>(responseJson);
        }
        private void PutItemsDescription(string produtoID, string texto)
        {
            new Comunicacao(_eCommerceConfiguracao.WebService, "items/" + produtoID + "/description", "")
                   .asParameterHeader(_parameterHeader)
                   .PutJsonAsync(MontaJsonAtualizarDescricaoProduto(texto), null);
        }
        /// <summary>
        /// Although it is used for deletion, this is a PUT on items/{code}. Null members are left
        /// out, so the body carries the status or deleted value that Deletar set.
        /// </summary>
        private void DeleteItems(string codigoProdutoIntegracao, ProductPutRequest productPutRequest)
        {
            var json = Evvavex.Serialization.Json.JsonHelper.SerializeObject(productPutRequest, NullValueHandling.Ignore);
            new Comunicacao(_eCommerceConfiguracao.WebService, "items/" + codigoProdutoIntegracao, "")
                                   .asParameterHeader(_parameterHeader)
                                   .PutJsonAsync(json, null);
        }
    }
}
