/*
 * Sends one product record from the local catalogue to a Tray Commerce store and writes the
 * store's answer back onto the same object. Integrar picks a create, update or delete call from
 * the stored integration code and the Excluir flag. Post and Put build the same JSON model from
 * the product, filtered by the send flags in the shared configuration, and Delete sends only the
 * stored code. Each call passes the access token held in the shared dictionary. Every failure is
 * routed through TrayCommerceHelper.TrataErro, which always throws, so Integrar ends up either
 * rethrowing token errors or saving the message on the product.
 */
using Evvavex.Serialization.Json;
using Evvavex.Util;
using Newtonsoft.Json;
using Jalritor.Integracoes.ECommerces.Entidades;
using Jalritor.Integracoes.ECommerces.Excecao;
using Jalritor.Integracoes.ECommerces.TrayCommerce.Model;
using Jalritor.Util.API;
using System;
using System.Collections.Generic;
using System.IO;
using System.Net;

namespace Jalritor.Integracoes.ECommerces.TrayCommerce.Metodos
{
    /// <summary>
    /// Each instance is tied to one base URL, one token and one configuration, and all three are
    /// reused for every product passed to Integrar.
    /// </summary>
    class Produto
    {
        private string urlComunicacao;
        /// <summary>
        /// Holds only the access_token entry. The same dictionary is handed to every Comunicacao
        /// call, so each request carries the token.
        /// </summary>
        private Dictionary<string, object> dictionary;
        private ECommerceConfiguracao eCommerceConfiguracao;

        public Produto(string urlComunicacao, string token, ECommerceConfiguracao configuracao)
        {
            this.urlComunicacao = urlComunicacao;
            this.dictionary = new Dictionary<string, object>();
            this.dictionary.Add("access_token", token);
            eCommerceConfiguracao = configuracao;
        }

        /// <summary>
        /// Returns the same object it was given, with CodigoProdutoIntegracao or MensagemErro
        /// updated. Only TokenException reaches the caller; any other error is stored in
        /// MensagemErro.
        /// </summary>
        public Entidades.Produto Integrar(Entidades.Produto produto)
        {
            try
            {
                // A code that converts to 0 means the product is not yet in the store, so it is
                // created, and a positive code means it is updated. Excluir wins over both. A
                // negative code with Excluir false matches no branch, and nothing is sent.
                if (ConversorHelper.Int(produto.CodigoProdutoIntegracao) == 0 && !produto.Excluir)
                    Post(produto);
                else if (ConversorHelper.Int(produto.CodigoProdutoIntegracao) > 0 && !produto.Excluir)
                    Put(produto);
                else if (produto.Excluir)
                    Delete(produto);
            }
            catch (TokenException x)
            {
                // Token errors are rethrown so the caller can renew the token instead of recording
                // the error on each product.
                throw new TokenException(x.Message, x);
            }
            catch (Exception x)
            {
                // The product itself carries the error text back to the caller; no exception
                // escapes for ordinary failures.
                produto.MensagemErro = x.Message;
            }

            return produto;
        }

        /// <summary>
        /// Creates the product in the store. On a 201 answer it stores the new id in
        /// CodigoProdutoIntegracao, so a later Integrar call on this object takes the Put path.
        /// </summary>
        private void Post(Entidades.Produto produto)
        {
            Jalritor.Integracoes.ECommerces.TrayCommerce.Model.Product trayCommerceProduto = new Jalritor.Integracoes.ECommerces.TrayCommerce.Model.Product();
            Jalritor.Integracoes.ECommerces.TrayCommerce.Model.Response response = new Jalritor.Integracoes.ECommerces.TrayCommerce.Model.Response();
            trayCommerceProduto.ean = produto.CodigoBarra;
            trayCommerceProduto.name = produto.Nome;
            // The store expects 1 or 0 here, not a boolean.
            trayCommerceProduto.available = produto.Ativo ? 1 : 0;
            trayCommerceProduto.virtual_product = "0"; //Não é produto virtual e individual.
            if (eCommerceConfiguracao.EnviarTextoProduto) trayCommerceProduto.description = produto.Texto;
            // The text reference takes precedence: Cod is only used as the reference when
            // EnviarReferenciaProduto is off.
            if (eCommerceConfiguracao.EnviarReferenciaProduto) trayCommerceProduto.reference = produto.Referencia;
            else if (eCommerceConfiguracao.EnviarCodigoProdutoReferenciaProduto) trayCommerceProduto.reference = produto.Cod.ToString();
            if (eCommerceConfiguracao.EnviarPrecoProduto)
            {
                trayCommerceProduto.price = produto.Preco;
                // A promotion is sent only when the product has a positive promotional price.
                if (produto.PrecoPromocao > 0)
                {
                    trayCommerceProduto.promotional_price = produto.PrecoPromocao;
                    // Dates still at DateTime.MinValue become null, and NullValueHandling.Ignore
                    // then leaves them out of the JSON. A set date of 5 March 2024 is sent as
                    // "2024/03/05".
                    trayCommerceProduto.start_promotion = eCommerceConfiguracao.DataInicioPromocaoTrayCommerce > DateTime.MinValue ? eCommerceConfiguracao.DataInicioPromocaoTrayCommerce.ToString("yyyy/MM/dd") : null;
                    trayCommerceProduto.end_promotion = eCommerceConfiguracao.DataFimPromocaoTrayCommerce > DateTime.MinValue ? eCommerceConfiguracao.DataFimPromocaoTrayCommerce.ToString("yyyy/MM/dd") : null;
                }
                else if (eCommerceConfiguracao.CodProdutosPrecosTiposPrecoPromocao > 0)
                {
                    // With no promotional price but a promotional price type configured, zero and
                    // empty strings are sent. Because they are not null, the serializer keeps them
                    // in the JSON.
                    trayCommerceProduto.promotional_price = 0;
                    trayCommerceProduto.start_promotion = trayCommerceProduto.end_promotion = "";
                }
            }
            // For example, a Peso of 1.25 kg gives 1250, which ConversorHelper.Int turns into the
            // whole number sent as weight.
            if (eCommerceConfiguracao.EnviarPesoProduto) trayCommerceProduto.weight = ConversorHelper.Int(produto.Peso * 1000); //Necessário converter kg para gramas.
            if (eCommerceConfiguracao.EnviarDimensoesProduto)
            {
                trayCommerceProduto.length = ConversorHelper.Int(produto.Comprimento);
                trayCommerceProduto.width = ConversorHelper.Int(produto.Largura);
                trayCommerceProduto.height = ConversorHelper.Int(produto.Altura);
            }
            if (eCommerceConfiguracao.EnviarEstoqueProduto) trayCommerceProduto.stock = ConversorHelper.Int(produto.QuantidadeEstoque);
            if (eCommerceConfiguracao.EnviarMarcaProduto) trayCommerceProduto.brand = produto.Marca;
            // Maps images in list order onto the fixed fields picture_source_1 to
            // picture_source_15. With 20 images, only the first 15 are sent.
            for (int i = 0; i < produto.Imagens.Count; i++)
            {
                switch (i)
                {
                    case 0:
                        trayCommerceProduto.picture_source_1 = produto.Imagens[0].CaminhoImagem;
                        break;
                    case 1:
                        trayCommerceProduto.picture_source_2 = produto.Imagens[1].CaminhoImagem;
                        break;
                    case 2:
                        trayCommerceProduto.picture_source_3 = produto.Imagens[2].CaminhoImagem;
                        break;
                    case 3:
                        trayCommerceProduto.picture_source_4 = produto.Imagens[3].CaminhoImagem;
                        break;
                    case 4:
                        trayCommerceProduto.picture_source_5 = produto.Imagens[4].CaminhoImagem;
                        break;
                    case 5:
                        trayCommerceProduto.picture_source_6 = produto.Imagens[5].CaminhoImagem;
                        break;
                    case 6:
                        trayCommerceProduto.picture_source_7 = produto.Imagens[6].CaminhoImagem;
                        break;
                    case 7:
                        trayCommerceProduto.picture_source_8 = produto.Imagens[7].CaminhoImagem;
                        break;
                    case 8:
                        trayCommerceProduto.picture_source_9 = produto.Imagens[8].CaminhoImagem;
                        break;
                    case 9:
                        trayCommerceProduto.picture_source_10 = produto.Imagens[9].CaminhoImagem;
                        break;
                    case 10:
                        trayCommerceProduto.picture_source_11 = produto.Imagens[10].CaminhoImagem;
                        break;
                    case 11:
                        trayCommerceProduto.picture_source_12 = produto.Imagens[11].CaminhoImagem;
                        break;
                    case 12:
                        trayCommerceProduto.picture_source_13 = produto.Imagens[12].CaminhoImagem;
                        break;
                    case 13:
                        trayCommerceProduto.picture_source_14 = produto.Imagens[13].CaminhoImagem;
                        break;
                    case 14:
                        trayCommerceProduto.picture_source_15 = produto.Imagens[14].CaminhoImagem;
                        break;
                    default:
                        break;
                }

                // Stops the loop after index 14, the fifteenth image, since the model has no field
                // for later ones.
                if (i >= 14)
                    break;
            }
            if (!string.IsNullOrEmpty(produto.PalavrasChaves))
            {
                // Sends the whole PalavrasChaves string as a single metatag of type "keywords".
                List<ProductMetatag> productMetatag = new List<ProductMetatag>();
                ProductMetatag produtoMetaTag;
                produtoMetaTag = new ProductMetatag();
                produtoMetaTag.type = "keywords";
                produtoMetaTag.content = produto.PalavrasChaves;
                productMetatag.Add(produtoMetaTag);
                trayCommerceProduto.metatag = productMetatag.ToArray();
            }
            if (!string.IsNullOrEmpty(produto.UrlVideoProdutosECommerce))
            {
                trayCommerceProduto.video = produto.UrlVideoProdutosECommerce;
            }
            if (!string.IsNullOrWhiteSpace(produto.CodigoCategoriasIntegracao)) trayCommerceProduto.category_id = ConversorHelper.Int(produto.CodigoCategoriasIntegracao);
            // Additional categories are a comma-separated list of codes, for example "12,40"
            // becomes ["12","40"]. The pieces are not trimmed or converted.
            if (!string.IsNullOrEmpty(produto.CodigoCategoriasIntegracaoAdicionais)) trayCommerceProduto.related_categories = produto.CodigoCategoriasIntegracaoAdicionais == null ? null : new List<string>(produto.CodigoCategoriasIntegracaoAdicionais.Split(','));
            // Null passes this check and is assigned, but null is then dropped by the serializer.
            // Only an empty string is kept out explicitly.
            if (produto.Modelo != string.Empty) trayCommerceProduto.model = produto.Modelo;
            if (produto.ItensInclusos != string.Empty) trayCommerceProduto.included_items = produto.ItensInclusos;

            try
            {
                // NullValueHandling.Ignore means any field left unset above is left out of the
                // request body entirely.
                string request = JsonHelper.SerializeObject(trayCommerceProduto, NullValueHandling.Ignore);
                var content = new Comunicacao(urlComunicacao, "/products/", "").PostJsonAsync(request, this.dictionary);
                // Images are cleared as soon as the request returns, before the response is
                // checked, so the returned product has no images even if the store rejects it.
                produto.Imagens.Clear();
                response = JsonHelper.DeserializeObject<Response>(content);
                if (response.code == 201)
                {
                    produto.CodigoProdutoIntegracao = response.id.ToString();
                }
                else
                {
                    // A non-201 answer is turned into an exception whose text is the code and
                    // message. The catch below hands that text to TrataErro.
                    throw new Exception(response.code.ToString() + " " + response.message);
                }
            }
            catch (WebException x)
            {
                // The response body, when there is one, replaces the generic exception message,
                // because TrataErro reads the store's JSON error from it.
                string content = x.Message;
                if (x.Response != null)
                {
                    using (var data = new System.IO.StreamReader(x.Response.GetResponseStream()))
                    {
                        content = data.ReadToEnd();
                    }
                }
                // TrataErro always throws. An exception thrown inside this catch is not caught by
                // the sibling catch, so it goes straight to Integrar.
                TrayCommerceHelper.TrataErro(content);
            }
            catch (Exception x)
            {
                TrayCommerceHelper.TrataErro(x);
            }
        }

        /// <summary>
        /// Builds the same model as Post but sends it to /products/{code}. Unlike Post, it does not
        /// set virtual_product, and it expects a 200 answer.
        /// </summary>
        private void Put(Entidades.Produto produto)
        {
            Jalritor.Integracoes.ECommerces.TrayCommerce.Model.Product trayCommerceProduto = new Jalritor.Integracoes.ECommerces.TrayCommerce.Model.Product();
            Jalritor.Integracoes.ECommerces.TrayCommerce.Model.Response response = new Jalritor.Integracoes.ECommerces.TrayCommerce.Model.Response();
            trayCommerceProduto.ean = produto.CodigoBarra;
            trayCommerceProduto.name = produto.Nome;
            trayCommerceProduto.available = produto.Ativo ? 1 : 0;
            if (eCommerceConfiguracao.EnviarTextoProduto) trayCommerceProduto.description = produto.Texto;
            if (eCommerceConfiguracao.EnviarReferenciaProduto) trayCommerceProduto.reference = produto.Referencia;
            else if (eCommerceConfiguracao.EnviarCodigoProdutoReferenciaProduto) trayCommerceProduto.reference = produto.Cod.ToString();
            if (eCommerceConfiguracao.EnviarPrecoProduto)
            {
                trayCommerceProduto.price = produto.Preco;
                if (produto.PrecoPromocao > 0)
                {
                    trayCommerceProduto.promotional_price = produto.PrecoPromocao;
                    trayCommerceProduto.start_promotion = eCommerceConfiguracao.DataInicioPromocaoTrayCommerce > DateTime.MinValue ? eCommerceConfiguracao.DataInicioPromocaoTrayCommerce.ToString("yyyy/MM/dd") : null;
                    trayCommerceProduto.end_promotion = eCommerceConfiguracao.DataFimPromocaoTrayCommerce > DateTime.MinValue ? eCommerceConfiguracao.DataFimPromocaoTrayCommerce.ToString("yyyy/MM/dd") : null;
                }
                else if (eCommerceConfiguracao.CodProdutosPrecosTiposPrecoPromocao > 0)
                {
                    trayCommerceProduto.promotional_price = 0;
                    trayCommerceProduto.start_promotion = trayCommerceProduto.end_promotion = "";
                }
            }
            if (eCommerceConfiguracao.EnviarPesoProduto) trayCommerceProduto.weight = ConversorHelper.Int(produto.Peso * 1000); //Necessário converter kg para gramas.
            if (eCommerceConfiguracao.EnviarDimensoesProduto)
            {
                trayCommerceProduto.length = ConversorHelper.Int(produto.Comprimento);
                trayCommerceProduto.width = ConversorHelper.Int(produto.Largura);
                trayCommerceProduto.height = ConversorHelper.Int(produto.Altura);
            }
            if (eCommerceConfiguracao.EnviarEstoqueProduto) trayCommerceProduto.stock = ConversorHelper.Int(produto.QuantidadeEstoque);
            if (eCommerceConfiguracao.EnviarMarcaProduto) trayCommerceProduto.brand = produto.Marca;
            for (int i = 0; i < produto.Imagens.Count; i++)
            {
                switch (i)
                {
                    case 0:
                        trayCommerceProduto.picture_source_1 = produto.Imagens[0].CaminhoImagem;
                        break;
                    case 1:
                        trayCommerceProduto.picture_source_2 = produto.Imagens[1].CaminhoImagem;
                        break;
                    case 2:
                        trayCommerceProduto.picture_source_3 = produto.Imagens[2].CaminhoImagem;
                        break;
                    case 3:
                        trayCommerceProduto.picture_source_4 = produto.Imagens[3].CaminhoImagem;
                        break;
                    case 4:
                        trayCommerceProduto.picture_source_5 = produto.Imagens[4].CaminhoImagem;
                        break;
                    case 5:
                        trayCommerceProduto.picture_source_6 = produto.Imagens[5].CaminhoImagem;
                        break;
                    case 6:
                        trayCommerceProduto.picture_source_7 = produto.Imagens[6].CaminhoImagem;
                        break;
                    case 7:
                        trayCommerceProduto.picture_source_8 = produto.Imagens[7].CaminhoImagem;
                        break;
                    case 8:
                        trayCommerceProduto.picture_source_9 = produto.Imagens[8].CaminhoImagem;
                        break;
                    case 9:
                        trayCommerceProduto.picture_source_10 = produto.Imagens[9].CaminhoImagem;
                        break;
                    case 10:
                        trayCommerceProduto.picture_source_11 = produto.Imagens[10].CaminhoImagem;
                        break;
                    case 11:
                        trayCommerceProduto.picture_source_12 = produto.Imagens[11].CaminhoImagem;
                        break;
                    case 12:
                        trayCommerceProduto.picture_source_13 = produto.Imagens[12].CaminhoImagem;
                        break;
                    case 13:
                        trayCommerceProduto.picture_source_14 = produto.Imagens[13].CaminhoImagem;
                        break;
                    case 14:
                        trayCommerceProduto.picture_source_15 = produto.Imagens[14].CaminhoImagem;
                        break;
                    default:
                        break;
                }

                if (i >= 14)
                    break;
            }
            if (!string.IsNullOrEmpty(produto.PalavrasChaves))
            {
                List<ProductMetatag> productMetatag = new List<ProductMetatag>();
                ProductMetatag produtoMetaTag;
                produtoMetaTag = new ProductMetatag();
                produtoMetaTag.type = "keywords";
                produtoMetaTag.content = produto.PalavrasChaves;
                productMetatag.Add(produtoMetaTag);
                trayCommerceProduto.metatag = productMetatag.ToArray();
            }
            if (!string.IsNullOrEmpty(produto.UrlVideoProdutosECommerce))
            {
                trayCommerceProduto.video = produto.UrlVideoProdutosECommerce;
            }
            if (!String.IsNullOrWhiteSpace(produto.CodigoCategoriasIntegracao)) trayCommerceProduto.category_id = ConversorHelper.Int(produto.CodigoCategoriasIntegracao);
            // Unlike Post, this check lets null through, and null gives null related_categories,
            // which the serializer then omits.
            if (produto.CodigoCategoriasIntegracaoAdicionais != string.Empty) trayCommerceProduto.related_categories = produto.CodigoCategoriasIntegracaoAdicionais == null ? null : new List<string>(produto.CodigoCategoriasIntegracaoAdicionais.Split(','));
            if (produto.Modelo != string.Empty) trayCommerceProduto.model = produto.Modelo;
            if (produto.ItensInclusos != string.Empty) trayCommerceProduto.included_items = produto.ItensInclusos;

            try
            {
                string request = JsonHelper.SerializeObject(trayCommerceProduto, NullValueHandling.Ignore);
                // The stored integration code is the id in the path, so it must already hold the
                // store's id for this product.
                var content = new Comunicacao(urlComunicacao, "/products/" + produto.CodigoProdutoIntegracao.ToString(), "").PutJsonAsync(request, this.dictionary);
                produto.Imagens.Clear();
                response = JsonHelper.DeserializeObject<Response>(content);
                // The id from the answer is written back, which keeps CodigoProdutoIntegracao in
                // step with the store.
                if (response.code == 200)
                {
                    produto.CodigoProdutoIntegracao = response.id.ToString();
                }
                else
                {
                    throw new Exception(response.code.ToString() + " " + response.message);
                }
            }
            catch (WebException x)
            {
                string content = x.Message;
                if (x.Response != null)
                {
                    using (var data = new System.IO.StreamReader(x.Response.GetResponseStream()))
                    {
                        content = data.ReadToEnd();
                    }
                }
                TrayCommerceHelper.TrataErro(content);
            }
            catch (Exception x)
            {
                try
                {
                    // Tries to read the exception text as the store's JSON error. If that fails,
                    // the inner catch falls back to TrataErro.
                    Erro erro = JsonHelper.DeserializeObject<Erro>(x.Message);
                    // An unknown id means the product no longer exists in the store. The method
                    // returns without throwing and leaves "Excluir" in MensagemErro for the caller
                    // to act on.
                    if (erro.causes.ToString().Contains("Invalid parameter id."))
                    {
                        produto.MensagemErro = "Excluir";
                        return;
                    }
                    TrayCommerceHelper.TrataErro(x);
                }
                catch
                {
                    TrayCommerceHelper.TrataErro(x);
                }
                TrayCommerceHelper.TrataErro(x);
            }
        }

        /// <summary>
        /// Removes the product from the store using the stored integration code. A non-200 answer
        /// is handled like the errors in Put.
        /// </summary>
        private void Delete(Entidades.Produto produto)
        {
            Jalritor.Integracoes.ECommerces.TrayCommerce.Model.Response response = new Jalritor.Integracoes.ECommerces.TrayCommerce.Model.Response();
            try
            {
                var content = new Comunicacao(urlComunicacao, "/products/" + produto.CodigoProdutoIntegracao.ToString(), "").DeleteAsync(this.dictionary);
                response = JsonHelper.DeserializeObject<Response>(content);
                if (response.code == 200)
                {
                    // Clearing the code means a later Integrar call with Excluir false would
                    // create the product again through Post.
                    produto.CodigoProdutoIntegracao = string.Empty;
                    // The uppercase "EXCLUIR" marks a completed removal, while the mixed-case
                    // "Excluir" set in the catch below marks an id the store did not recognize.
                    produto.MensagemErro = "EXCLUIR";
                }
                else
                {
                    throw new Exception(response.code.ToString() + " " + response.message);
                }
            }
            catch (WebException x)
            {
                string content = x.Message;
                if (x.Response != null)
                {
                    using (var data = new System.IO.StreamReader(x.Response.GetResponseStream()))
                    {
                        content = data.ReadToEnd();
                    }
                }
                TrayCommerceHelper.TrataErro(content);
            }
            catch (Exception x)
            {
                try
                {
                    // As in Put, an "Invalid parameter id." cause is taken as already removed: the
                    // method returns with MensagemErro set and no exception.
                    Erro erro = JsonHelper.DeserializeObject<Erro>(x.Message);
                    if (erro.causes.ToString().Contains("Invalid parameter id."))
                    {
                        produto.MensagemErro = "Excluir";
                        return;
                    }
                    TrayCommerceHelper.TrataErro(x);
                }
                catch
                {
                    TrayCommerceHelper.TrataErro(x);
                }
                TrayCommerceHelper.TrataErro(x);
            }
        }
    }
}
