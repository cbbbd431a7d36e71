/*
 * Uploads a product's new images to the store by URL and records each remote image id on the
 * matching local image. Integrar walks produto.Imagens and posts only images that have no remote
 * code yet and are not marked for exclusion. A failure on one image is stored on that image and
 * the loop moves on. Post builds the request, sends it to "/produto_imagem/", waits a second and
 * copies the returned id; its errors go through LojaIntegradaHelper.TrataErro, which always
 * throws.
 */
using Evvavex.Serialization.Json;
using Evvavex.Util;
using Jalritor.Integracoes.ECommerces.Excecao;
using Jalritor.Integracoes.ECommerces.LojaIntegrada.Model;
using Jalritor.Util.API;
using System;
using System.Collections.Generic;
using System.IO;
using System.Net;
using System.Threading;

namespace Jalritor.Integracoes.ECommerces.LojaIntegrada.Metodos
{
    internal class Imagem
    {
        private string urlComunicacao;
        private Dictionary<string, object> dictionary;

        public Imagem(string urlComunicacao, string chaveApi, string chaveAplicacao)
        {
            this.urlComunicacao = urlComunicacao;

            dictionary = new Dictionary<string, object>();
            dictionary.Add("format", "json");
            dictionary.Add("chave_api", chaveApi);
            dictionary.Add("chave_aplicacao", chaveAplicacao);
        }

        /// <summary>
        /// Returns the same product object, with results written onto its image entries. A
        /// TokenException stops the loop and leaves the later images untouched. An empty Imagens
        /// list returns at once.
        /// </summary>
        public Entidades.Produto Integrar(Entidades.Produto produto)
        {
            foreach (Entidades.ProdutoImagem imagem in produto.Imagens)
            {
                try
                {
                    // Images that are already linked (non-zero code) or flagged Excluir are
                    // skipped, so a rerun after a partial failure retries only the images still at
                    // zero.
                    if (imagem.CodigoEcommerceIntegracao == 0 && !imagem.Excluir)
                        Post(ConversorHelper.Int(produto.CodigoProdutoIntegracao), imagem);
                }
                catch (TokenException ex)
                {
                    throw new TokenException(ex.Message, ex);
                }
                catch (Exception ex)
                {
                    imagem.MensagemErro = ex.Message;
                }
            }

            return produto;
        }

        private void Post(int codProdutoIntegracao, Entidades.ProdutoImagem imagem)
        {
            var imagemRequest = new PostProdutoImagemRequest()
            {
                imagem_url = imagem.CaminhoImagem,
                produto = "/api/v1/produto/" + codProdutoIntegracao.ToString(),
                principal = false,
                posicao = ConversorHelper.Int(imagem.Posicao),
                mime = imagem.Mime
            };

            var imagemResponse = new PostProdutoImagemResponse();

            try
            {
                string requestJson = JsonHelper.SerializeObject(imagemRequest);
                string responseJson = new Comunicacao(urlComunicacao, "/produto_imagem/").PostJsonAsync(requestJson, dictionary);

                // Pauses for one second after each upload, which spaces the requests across the
                // image loop.
                Thread.Sleep(1000);

                imagemResponse = JsonHelper.DeserializeObject<PostProdutoImagemResponse>(responseJson);

                // Storing the id is what makes the skip check in Integrar pass over this image the
                // next time.
                imagem.CodigoEcommerceIntegracao = imagemResponse.id;
            }
            catch (WebException ex)
            {
                string details = ex.Message;

                if (ex.Response != null)
                {
                    using (StreamReader reader = new StreamReader(ex.Response.GetResponseStream()))
                    {
                        details = reader.ReadToEnd();
                    }
                }

                LojaIntegradaHelper.TrataErro(details);
            }
            catch (Exception e)
            {
                LojaIntegradaHelper.TrataErro(e);
            }
        }
    }
}
