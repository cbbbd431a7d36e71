/*
 * Pushes a product's image changes to a Magento store over its SOAP API. Integrar walks the
 * product's images and, depending on each image's integration code and Excluir flag, calls Create
 * to upload it or Delete to remove it. Both methods fill a request model with the session and
 * product IDs held in the instance, serialize it, wrap it with Magento_2_0Helper.GeraEnvelope,
 * post it through ComunicacaoSOAP and run TrataErro on the reply before writing the new state back
 * onto the image. Failures are caught per image and stored in MensagemErro, so one bad image does
 * not stop the rest.
 */
using System;
using System.Linq;
using System.Xml;
using Evvavex.Serialization.Xml;
using Evvavex.Util;
using Jalritor.Integracoes.ECommerces.Entidades;
using Jalritor.Integracoes.ECommerces.Magento_2_0.Model;
using static Jalritor.Integracoes.ECommerces.Magento_2_0.Model.ImageCreateRequest;
using Jalritor.Integracoes.ECommerces.Magento_2_0.Model.ImageDeleteRequest;
using Jalritor.Util.API;

namespace Jalritor.Integracoes.ECommerces.Magento_2_0.Metodos
{
    /// <summary>
    /// Holds the endpoint, session ID and product ID fixed at construction; every request this
    /// instance sends targets that one product with that one session.
    /// </summary>
    class Imagem
    {
        private readonly string urlComunicacao;
        private readonly string sessionID;
        private readonly string produtoID;

        public Imagem(string urlComunicacao, string sessionID, string produtoID)
        {
            this.urlComunicacao = urlComunicacao;
            this.sessionID = sessionID;
            this.produtoID = produtoID;
        }
        /// <summary>
        /// Changes the images in place and returns the same produto instance it was given.
        /// </summary>
        public Entidades.Produto Integrar(Entidades.Produto produto)
        {
            foreach (ProdutoImagem produtoImagem in produto.Imagens)
            {
                try
                {
                    // A value of 0 means the image is not yet on the store and gets uploaded unless
                    // it is marked Excluir. A positive value marked Excluir gets removed. Anything
                    // else is left untouched.
                    if (produtoImagem.CodigoEcommerceIntegracao == 0 && !produtoImagem.Excluir)
                        Create(produtoImagem);
                    else if(produtoImagem.CodigoEcommerceIntegracao > 0 && produtoImagem.Excluir)
                        Delete(produtoImagem);
                }
                catch(Exception ex)
                {
                    // Only the message is kept; the loop goes on to the next image, and the caller
                    // sees the error on the image itself.
                    produtoImagem.MensagemErro = ex.Message;
                }
            }

            return produto;
       }
        public void Create(ProdutoImagem produtoImagem)
        {
            XmlDocument xmlDocument = new XmlDocument();

            catalogProductAttributeMediaCreate imageCreateRequest = new catalogProductAttributeMediaCreate();
            Model.ImageCreateResponse.Envelope imageCreateResponseEnvelope = new Model.ImageCreateResponse.Envelope();

            imageCreateRequest.sessionId = sessionID;
            imageCreateRequest.product = produtoID;
            // exclude is sent as "0", and the image is given all three roles added below, at the
            // position taken from Posicao.
            imageCreateRequest.data.exclude = "0";
            imageCreateRequest.data.position = produtoImagem.Posicao.ToString();
            imageCreateRequest.data.types.Add("thumbnail");
            imageCreateRequest.data.types.Add("small_image");
            imageCreateRequest.data.types.Add("image");
            imageCreateRequest.data.file.content = produtoImagem.Base64;
            // The name is reduced with SomenteLetras so it matches the name Delete rebuilds for
            // the store path.
            imageCreateRequest.data.file.name = TextoHelper.SomenteLetras(produtoImagem.NomeDoArquivo, "");
            imageCreateRequest.data.file.mime = produtoImagem.Mime;

            try
            {
                xmlDocument = XmlHelper.Serialize(imageCreateRequest);

                xmlDocument = Magento_2_0Helper.GeraEnvelope(xmlDocument);

                xmlDocument = new ComunicacaoSOAP(urlComunicacao).Comunicar(xmlDocument);

                Magento_2_0Helper.TrataErro(xmlDocument);

                imageCreateResponseEnvelope = XmlHelper.Deserialize<Model.ImageCreateResponse.Envelope>(xmlDocument);

                // The marker is 1, not an ID from the reply; any positive value lets Integrar
                // route the image to Delete once it is marked Excluir.
                produtoImagem.CodigoEcommerceIntegracao = 1;
            }
            catch (Exception ex)
            {
                // Rewrapping keeps the original message, which is what Integrar stores.
                throw new Exception(ex.Message, ex);
            }

        }
        public void Delete(ProdutoImagem produtoImagem)
        {
            XmlDocument xmlDocument = new XmlDocument();
            catalogProductAttributeMediaRemove imageDeleteRequest = new catalogProductAttributeMediaRemove();
            Model.ImageDeleteResponse.Envelope imageDeleteResponseEnvelope = new Model.ImageDeleteResponse.Envelope();

            imageDeleteRequest.sessionId = sessionID;
            imageDeleteRequest.product = produtoID;
            // The store path is built from the name as uploaded (letters only) and the extension the
            // store adds for its type, for example "ab1.jpg" becomes "/a/b/abjpg.jpg". A name with
            // fewer than two letters throws here, outside the try.
            string nomeEnviado = TextoHelper.SomenteLetras(produtoImagem.NomeDoArquivo, "");
            imageDeleteRequest.file = "/" + nomeEnviado.Substring(0, 1)
                                    + "/"
                                    + nomeEnviado.Substring(1, 1)
                                    + "/"
                                    + nomeEnviado
                                    + System.IO.Path.GetExtension(produtoImagem.NomeDoArquivo).ToLower().Replace(".jpeg", ".jpg");
        
            try
            {
                xmlDocument = XmlHelper.Serialize(imageDeleteRequest);

                xmlDocument = Magento_2_0Helper.GeraEnvelope(xmlDocument);

                xmlDocument = new ComunicacaoSOAP(urlComunicacao).Comunicar(xmlDocument);

                Magento_2_0Helper.TrataErro(xmlDocument);

                imageDeleteResponseEnvelope = XmlHelper.Deserialize<Model.ImageDeleteResponse.Envelope>(xmlDocument);

                // A removed image goes back to code 0 with no URL, and MensagemErro carries the
                // marker "EXCLUIR" instead of an error.
                produtoImagem.CodigoEcommerceIntegracao = 0;
                produtoImagem.URLImagem = string.Empty;
                produtoImagem.MensagemErro="EXCLUIR";
            }
            catch (Exception ex)
            {
                // TrataErro throws this text, with a trailing period and newline, for fault code
                // 101; Contains still matches it, and the image gets the "EXCLUIR" marker but
                // keeps its code and URL.
                if (ex.Message.Contains("Produto não associado ao cadastro do E-commerce"))
                {
                    produtoImagem.MensagemErro = "EXCLUIR";
                }
                else
                {
                    throw new Exception(ex.Message, ex);
                }
            }
        }
    }
}
