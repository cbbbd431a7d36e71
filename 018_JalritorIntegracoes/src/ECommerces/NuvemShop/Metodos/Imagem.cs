/*
 * Keeps a product's images in step with the NuvemShop store API. For each image it chooses an
 * upload, an update or a delete from the image's stored store id and its Excluir flag. It calls
 * the /products/{id}/images endpoints with the headers built in the constructor, then writes the
 * returned id and URL back onto the image. The product id in every path is instance state that
 * Integrar overwrites before any image call. Failures go to NuvemShopHelper.TrataErro, which
 * always throws. IntegrarImagemProduto catches that exception into the image's MensagemErro, so
 * one bad image does not stop the rest.
 */
using Evvavex.Util;
using System;
using System.Collections.Generic;
using System.IO;
using System.Net;
using Jalritor.Integracoes.ECommerces.Entidades;
using Jalritor.Integracoes.ECommerces.NuvemShop.Model;
using Jalritor.Util.API.Entidades;
using Comunicacao = Jalritor.Util.API.Comunicacao;
using Evvavex.Serialization.Json;

namespace Jalritor.Integracoes.ECommerces.NuvemShop.Metodos
{
    class Imagem
    {
        /// <summary>
        /// Base URL kept without a trailing slash; every request path below begins with "/", so a
        /// kept slash would produce a double slash.
        /// </summary>
        private string urlComunicacao;
        /// <summary>
        /// The same two headers, bearer token and user agent, are sent with every request.
        /// </summary>
        private List<ParameterHeader> listaParameterHeader;
        /// <summary>
        /// Store product id placed in each image path; Integrar replaces the constructor value with
        /// the product's own code.
        /// </summary>
        private int codProdutoIntegracao;

        public Imagem(string urlComunicacao, string token, string userAgent, int codProdutoIntegracao)
        {
            if (urlComunicacao.LastIndexOf("/") == urlComunicacao.Length - 1)
                this.urlComunicacao = urlComunicacao.Remove(urlComunicacao.LastIndexOf("/"));
            else
                this.urlComunicacao = urlComunicacao;

            listaParameterHeader = new List<ParameterHeader>();
            listaParameterHeader.Add(new ParameterHeader { Name = "Authentication", Value = "bearer " + token });
            listaParameterHeader.Add(new ParameterHeader { Name = "User-Agent", Value = userAgent });

            this.codProdutoIntegracao = codProdutoIntegracao;
        }

        public Entidades.Produto Integrar(Entidades.Produto produto)
        {
            // Set before any image is processed because every later request path reads this field.
            this.codProdutoIntegracao = ConversorHelper.Int(produto.CodigoProdutoIntegracao);

            // Imagem
            foreach (ProdutoImagem imagem in produto.Imagens)
            {
                // The returned product is the same instance, with its images changed in place.
                this.IntegrarImagemProduto(imagem);
            }

            return produto;
        }

        public void IntegrarImagemProduto(ProdutoImagem imagem)
        {
            try
            {
                // A code of 0 means not yet in the shop, so the image is uploaded unless Excluir is
                // set. A positive code is updated, or deleted when Excluir is set. A negative code
                // matches no branch and is left untouched.
                if (imagem.CodigoEcommerceIntegracao == 0 && imagem.Excluir == false)
                    this.Post(imagem);
                else if (imagem.CodigoEcommerceIntegracao > 0 && imagem.Excluir == false)
                    this.Put(imagem);
                else if (imagem.CodigoEcommerceIntegracao > 0 && imagem.Excluir == true)
                    this.Delete(imagem);
            }
            catch (Exception ex)
            {     
                // TrataErro rethrows every failure, so its formatted message usually lands here; a
                // TokenException is caught too and reduced to its message.
                imagem.MensagemErro = ex.Message;
            }
        }

        public void Get(ProdutoImagem produtoImagem)
        {
            try
            {
                ImageResponse imageResponse;

                // Reads one image from the store; only its src is kept.
                string output = new Comunicacao(this.urlComunicacao, "/products/" + this.codProdutoIntegracao.ToString() + "/images/" + produtoImagem.CodigoEcommerceIntegracao.ToString(), "").asParameterHeader(listaParameterHeader).GetAsync();
                imageResponse = JsonHelper.DeserializeObject<ImageResponse>(output);
                produtoImagem.URLImagem = imageResponse.src;
            }
            catch (WebException ex)
            {

                // When the server sent a response body, normally the JSON error, it replaces the
                // exception message so TrataErro can parse its code and description.
                string responseTxt = ex.Message;

                if (ex.Response != null)
                {
                    using (var stream = new StreamReader(ex.Response.GetResponseStream()))
                    {
                        responseTxt = stream.ReadToEnd();
                    }
                }
                // TrataErro always throws, so a WebException never lets Get finish normally.
                NuvemShopHelper.TrataErro(responseTxt);
            }
            catch (Exception ex)
            {
                try
                {
                    // Other failures may carry the JSON error in their message; a missing image
                    // returns silently and leaves URLImagem as it was.
                    Error retorno = JsonHelper.DeserializeObject<Error>(ex.Message);
                    if (retorno.description.Equals("Product_Image with such id does not exist"))
                        return;
                    else
                        NuvemShopHelper.TrataErro(ex);
                }
                catch
                {
                    // Also reached when the else branch's TrataErro throws inside the try; calling
                    // it again with the same exception rethrows an equivalent exception, so the
                    // outcome is unchanged.
                    NuvemShopHelper.TrataErro(ex);
                }
            }
        }

        public void Post(ProdutoImagem produtoImagem)
        {
            ImageUpload imageRequest = new ImageUpload();
            // The file name passes through TextoHelper.SomenteLetras before upload, and the image
            // travels as the Base64 attachment.
            imageRequest.filename = TextoHelper.SomenteLetras(produtoImagem.NomeDoArquivo, "");
            imageRequest.attachment = produtoImagem.Base64;
            imageRequest.position = ConversorHelper.Int(produtoImagem.Posicao.ToString()) ;

            ImageResponse imageResponse;
            try
            {              
                string body = JsonHelper.SerializeObject(imageRequest);
                string output = new Comunicacao(this.urlComunicacao, "/products/" + this.codProdutoIntegracao.ToString() + "/images", "").asParameterHeader(listaParameterHeader).PostJsonAsync(body, null);
             

                imageResponse = JsonHelper.DeserializeObject<ImageResponse>(output);

                // Storing the returned id makes the next run take the Put or Delete branch instead
                // of uploading the image again.
                produtoImagem.CodigoEcommerceIntegracao = imageResponse.id;
                produtoImagem.URLImagem = imageResponse.src;
            }
            catch (WebException ex)
            {
                // Same response-body extraction as in Get.
                string responseTxt = ex.Message;

                if (ex.Response != null)
                {
                    using (var stream = new StreamReader(ex.Response.GetResponseStream()))
                    {
                        responseTxt = stream.ReadToEnd();
                    }
                }
                NuvemShopHelper.TrataErro(responseTxt);
            }
            catch (Exception ex)
            {
                // Unlike Get, Put and Delete, there is no "does not exist" case here; every
                // failure is rethrown.
                NuvemShopHelper.TrataErro(ex);
            }
        }

        public void Put(ProdutoImagem produtoImagem)
        {
            ImageUpdate imageUpdate = new ImageUpdate();
            // Runs outside the try and refreshes URLImagem, so the update resends the store's
            // current src. Its errors reach the caller directly. If the image is gone it returns
            // quietly and the PUT below is still attempted.
            this.Get(produtoImagem);
            imageUpdate.id = produtoImagem.CodigoEcommerceIntegracao;
            imageUpdate.src = produtoImagem.URLImagem;
            imageUpdate.position = ConversorHelper.Int(produtoImagem.Posicao.ToString());
            imageUpdate.product_id = this.codProdutoIntegracao;

            ImageResponse imageResponse;
            try
            {

                string body = JsonHelper.SerializeObject(imageUpdate);

                string output = new Comunicacao(this.urlComunicacao, "/products/" + this.codProdutoIntegracao.ToString() + "/images/" + produtoImagem.CodigoEcommerceIntegracao.ToString(), "").asParameterHeader(listaParameterHeader).PutJsonAsync(body, null);
                imageResponse = JsonHelper.DeserializeObject<ImageResponse>(output);

                produtoImagem.CodigoEcommerceIntegracao = imageResponse.id;
                produtoImagem.URLImagem = imageResponse.src;
            }
            catch (WebException ex)
            {
                string responseTxt = ex.Message;

                if (ex.Response != null)
                {
                    using (var stream = new StreamReader(ex.Response.GetResponseStream()))
                    {
                        responseTxt = stream.ReadToEnd();
                    }
                }
                NuvemShopHelper.TrataErro(responseTxt);
            }
            catch (Exception ex)
            {
                try
                {
                    Error retorno = JsonHelper.DeserializeObject<Error>(ex.Message);
                    // A missing image is not thrown: MensagemErro gets the "ReintegrarImagem"
                    // marker and the stored id stays unchanged.
                    if (retorno.description.Equals("Product_Image with such id does not exist"))
                        produtoImagem.MensagemErro = "ReintegrarImagem";
                    else
                        NuvemShopHelper.TrataErro(ex);
                }
                catch
                {
                    NuvemShopHelper.TrataErro(ex);
                }
            }
        }

        public void Delete(ProdutoImagem produtoImagem)
        {
            try
            {
                string output = new Comunicacao(this.urlComunicacao, "/products/" + this.codProdutoIntegracao.ToString() + "/images/" + produtoImagem.CodigoEcommerceIntegracao.ToString(), "").asParameterHeader(listaParameterHeader).DeleteAsync();

                // After a successful delete the image is reset to the not-in-store state (code 0,
                // empty URL) and tagged "EXCLUIR" in MensagemErro.
                produtoImagem.CodigoEcommerceIntegracao = 0;
                produtoImagem.URLImagem = string.Empty;
                produtoImagem.MensagemErro = "EXCLUIR";
            }
            catch (WebException ex)
            {
                string responseTxt = ex.Message;

                if (ex.Response != null)
                {
                    using (var stream = new StreamReader(ex.Response.GetResponseStream()))
                    {
                        responseTxt = stream.ReadToEnd();
                    }
                }
                NuvemShopHelper.TrataErro(responseTxt);
            }
            catch (Exception ex)
            {
                try
                {
                    Error retorno = JsonHelper.DeserializeObject<Error>(ex.Message);
                    // A missing image returns without that reset, so its code stays positive and
                    // MensagemErro is not set.
                    if (retorno.description.Equals("Product_Image with such id does not exist"))
                        return;
                    else
                        NuvemShopHelper.TrataErro(ex);
                }
                catch
                {
                    NuvemShopHelper.TrataErro(ex);
                }
            }
        }
    }
}
