/*
 * Sends a product's images to the DoocaCommerce REST API, one request per image, under the product
 * id given to the constructor. Integrar walks the image list and picks Post, Put or Delete for
 * each image. Those methods build the request path from the stored product id and the image's own
 * remote id, and send it with the shared bearer header. They then write the returned id and URL,
 * or a deletion mark, back into the same ProdutoImagem. A failure on one image is kept in its
 * MensagemErro and the loop goes on, except a TokenException, which ends the whole run.
 */
using Evvavex.Serialization.Json;
using Jalritor.Integracoes.ECommerces.DoocaCommerce.Model;
using Jalritor.Integracoes.ECommerces.Entidades;
using System;
using System.Net;

namespace Jalritor.Integracoes.ECommerces.DoocaCommerce.Metodos
{
    internal class Imagem
    {
        /// <summary>
        /// Base address handed to every Comunicacao; each method appends its own request path to
        /// it.
        /// </summary>
        private string urlComunicacao;
        /// <summary>
        /// Holds a single Authorization header, "Bearer " followed by the token. It is built once
        /// here and attached to every request this instance sends.
        /// </summary>
        private System.Collections.Generic.List<Util.API.Entidades.ParameterHeader> listaParameterHeader;
        private ECommerceConfiguracao eCommerceConfiguracao;
        /// <summary>
        /// Remote product id that every image path is nested under; for example, 15 gives
        /// products/15/images.
        /// </summary>
        private int codProdutoIntegracao;
        public Imagem(string urlComunicacao, string token, ECommerceConfiguracao configuracao, int codProdutoIntegracao)
        {
            this.urlComunicacao = urlComunicacao;
            this.listaParameterHeader = new System.Collections.Generic.List<Util.API.Entidades.ParameterHeader>();
            this.listaParameterHeader.Add(new Util.API.Entidades.ParameterHeader { Name = "Authorization", Value = "Bearer " + token });
            this.eCommerceConfiguracao = configuracao;
            this.codProdutoIntegracao = codProdutoIntegracao;
        }
        /// <summary>
        /// The call for each image depends on its remote id. An id of 0 creates it unless Excluir is set. A positive id
        /// updates it, or deletes it when Excluir is set. Any other id is left untouched. The same
        /// product is returned, with ids, URLs and messages written into its images.
        /// </summary>
        public Entidades.Produto Integrar(Entidades.Produto produto)
        {
            foreach (ProdutoImagem imagem in produto.Imagens)
            {
                try
                {
                    if (imagem.CodigoEcommerceIntegracao == 0 && !imagem.Excluir)
                        Post(imagem);
                    else if (imagem.CodigoEcommerceIntegracao > 0 && !imagem.Excluir)
                        Put(imagem);
                    else if (imagem.CodigoEcommerceIntegracao > 0 && imagem.Excluir)
                        Delete(imagem);
                }
                catch (Excecao.TokenException ex)
                {
                    // Token failures are wrapped and rethrown, so they leave the loop and the
                    // remaining images are not sent. Every other exception is caught below and
                    // only recorded on its own image.
                    throw new Excecao.TokenException(ex.Message, ex);
                }
                catch (System.Exception ex)
                {
                    // The loop continues with the next image. This image keeps any fields already
                    // set before the failure.
                    imagem.MensagemErro = ex.Message;
                }
            }

            return produto;
        }

        public void Post(ProdutoImagem produtoImagem)
        {
            // Only the source path is sent: CaminhoImagem becomes src.
            Model.Image image = new Model.Image()
            {
                src = produtoImagem.CaminhoImagem
            };
            try
            {
                string json = JsonHelper.SerializeObject(image);
                // ServicePointManager.SecurityProtocol is a process-wide static, so this sets TLS
                // 1.2 for every later connection in the process, not only this request.
                ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls12;
                string retorno = new Util.API.Comunicacao(urlComunicacao, "/products/" + codProdutoIntegracao.ToString() + "/images", "").asParameterHeader(this.listaParameterHeader).PostJsonAsync(json, null);
                Model.Image objRetorno = JsonHelper.DeserializeObject<Model.Image>(retorno);

                // The id and src returned by the server replace the local values. A later Integrar
                // then sees a positive id and sends Put instead of Post.
                produtoImagem.CodigoEcommerceIntegracao = objRetorno.id;
                produtoImagem.URLImagem = objRetorno.src;
            }
            catch (WebException webEx)
            {
                // Starts with the exception text. When the server sent a response, it is replaced
                // by the raw response body, so TrataErro receives the API's own error text.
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
                // Non-HTTP failures, such as a response that does not deserialize, reach TrataErro
                // as the exception itself.
                DoocaCommerceHelper.TrataErro(ex);
            }
        }

        public void Put(ProdutoImagem produtoImagem)
        {
            Model.Image image = new Model.Image()
            {
                src = produtoImagem.CaminhoImagem
            };

            try
            {
                string json = JsonHelper.SerializeObject(image);
                ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls12;
                // Path is products/{product id}/images/{image id}; for example, product 15 and
                // image 42 give products/15/images/42.
                string retorno = new Util.API.Comunicacao(urlComunicacao, "products/" + codProdutoIntegracao.ToString() + "/images/" + produtoImagem.CodigoEcommerceIntegracao.ToString(), "").asParameterHeader(this.listaParameterHeader).PutJsonAsync(json, null);
                Model.Image objRetorno = JsonHelper.DeserializeObject<Model.Image>(retorno);

                produtoImagem.CodigoEcommerceIntegracao = objRetorno.id;
                produtoImagem.URLImagem = objRetorno.src;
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
                    // The exception message is tried as a JSON error object. If its error field,
                    // lowercased, contains "register not found", the image is marked "Excluir" and
                    // the method returns without calling TrataErro.
                    Model.Error erro = JsonHelper.DeserializeObject<Model.Error>(ex.Message);
                    if (erro.error.ToLower().Contains("register not found"))
                    {
                        produtoImagem.MensagemErro = "Excluir";
                        return;
                    }
                    else
                    {
                        DoocaCommerceHelper.TrataErro(ex);
                    }
                }
                catch
                {
                    // A message that is not such JSON goes to TrataErro as the original exception.
                    DoocaCommerceHelper.TrataErro(ex);
                }
                DoocaCommerceHelper.TrataErro(ex);
            }
        }

        public void Delete(ProdutoImagem produtoImagem)
        {
            try
            {
                ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls12;
                // No body is sent; the image is addressed only by the product id and its remote id
                // in the path.
                string retorno = new Util.API.Comunicacao(urlComunicacao, "products/" + codProdutoIntegracao.ToString() + "/images/" + produtoImagem.CodigoEcommerceIntegracao.ToString(), "").asParameterHeader(this.listaParameterHeader).DeleteAsync();
                // After a successful delete the id goes back to 0 and the URL is emptied.
                // MensagemErro gets "EXCLUIR" in upper case, while the not-found case below writes
                // "Excluir".
                produtoImagem.CodigoEcommerceIntegracao = 0;
                produtoImagem.URLImagem = string.Empty;
                produtoImagem.MensagemErro = "EXCLUIR";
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
                    // Same not-found handling as Put: a "register not found" error marks the image
                    // "Excluir" and returns without reporting it.
                    if (erro.error.ToLower().Contains("register not found"))
                    {
                        produtoImagem.MensagemErro = "Excluir";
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
