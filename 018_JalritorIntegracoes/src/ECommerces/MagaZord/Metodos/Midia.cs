/*
 * Keeps a product's images on the store in step with the local ones. New images are found by file
 * name or uploaded, then linked to the product, and images marked for deletion are unlinked and
 * removed. Integrar picks the path for each image, and Cadastrar and Deletar do the work through
 * small request helpers. All requests share the Basic authorization header and the product code
 * given to the constructor. Results are written back on each ProdutoImagem: the store media id
 * goes in CodigoEcommerceIntegracao and any error in MensagemErro.
 */
using Evvavex.Util;
using Jalritor.Integracoes.ECommerces.Entidades;
using Jalritor.Util.API;
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Net;
using Evvavex.Serialization.Json;
using static Jalritor.Integracoes.ECommerces.MagaZord.Model.MediaGetResponse;
using Jalritor.Integracoes.ECommerces.MagaZord.Model;
using Jalritor.Integracoes.ECommerces.Excecao;
using Jalritor.Integracoes.ECommerces.MagaZord.Metodos;
using Jalritor.Util.API.Entidades;

namespace Jalritor.Integracoes.ECommerces.MagaZord.Metodos
{
    sealed class Midia
    {
        private string urlComunicacao;
        private List<ParameterHeader> listaParameterHeader;
        private string codProdutoIntegracao;

        internal Midia(string urlComunicacao, string token, string codProdutoIntegracao)
        {
            this.urlComunicacao = urlComunicacao;
            listaParameterHeader = new List<ParameterHeader>
            {
                new ParameterHeader
                {
                    Name = "Authorization",
                    Value = "Basic " + token
                }
            };
            this.codProdutoIntegracao = codProdutoIntegracao;
        }

        /// <summary>
        /// Code 0 and not deleted means upload, and code above 0 and deleted means removal; the
        /// other two combinations are left untouched. An error on one image is stored on it and the
        /// loop goes on. The exception is TokenException, which is rethrown and ends the loop.
        /// </summary>
        internal void Integrar(Entidades.Produto produto)
        {

            foreach (var imagem in produto.Imagens)
            {
                try
                {
                    if (imagem.CodigoEcommerceIntegracao == 0 && !imagem.Excluir)
                    {
                        Cadastrar(imagem);
                    }
                    else if (imagem.CodigoEcommerceIntegracao > 0 && imagem.Excluir)
                    {
                        Deletar(imagem, produto.Excluir);
                    }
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
        }

        private void Cadastrar(ProdutoImagem imagem)
        {
            // The media record is built before any request but is sent only when no media with the
            // same name exists; it targets all platforms as a product image.
            var media = new Media
            {
                midiaFile = imagem.Base64,
                nomeArquivo = imagem.NomeDoArquivo,
                plataforma = Media.Plataforma.Todas,
                tipo = Media.Tipo.Produto,
                tipoMidia = Media.TipoMidia.Imagem
            };

            try
            {
                // The lookup name is normalised first: lower case, then underscores to hyphens,
                // then spaces to underscores, so "Foto_Azul 1.JPG" becomes "foto-azul_1.jpg".
                // Replacing underscores first keeps the underscores made from spaces.
                var retornoMidia = GetMidia(imagem.NomeDoArquivo.ToLower().Replace("_", "-").Replace(" ", "_"));
                var midiaRetornada = JsonHelper.DeserializeObject<MediaGetResponse>(retornoMidia);

                // An existing media with that name is reused by taking the first match's id, which
                // avoids uploading the same file twice. Otherwise the Base64 content is uploaded
                // and the new id is taken from the reply.
                if (midiaRetornada != null && midiaRetornada.data.items.Count > 0)
                {
                    imagem.CodigoEcommerceIntegracao = ConversorHelper.Int(midiaRetornada.data?.items[0]?.id);
                }
                else
                {
                    retornoMidia = PostMidia(JsonHelper.SerializeObject(media));
                    var midiaRetornoCadastrar = JsonHelper.DeserializeObject<MediaPostResponse>(retornoMidia);
                    imagem.CodigoEcommerceIntegracao = ConversorHelper.Int(midiaRetornoCadastrar?.data?.id);
                }

                #region Relacionar a midia com o produto
                // A linking failure clears the store code so a later sync links the image again,
                // and the error is passed on.
                try
                {
                    CadastrarRelacaoMidia(imagem.CodigoEcommerceIntegracao);
                }
                catch (Exception)
                {
                    imagem.CodigoEcommerceIntegracao = 0;
                    throw;
                }
                #endregion
            }
            catch (WebException ex)
            {
                // When present, the server's response body replaces the exception message, so
                // TrataErro gets the API's own error text.
                var exceptionText = ex.Message;
                if (ex.Response != null)
                {
                    using (var stream = new StreamReader(ex.Response.GetResponseStream()))
                    {
                        exceptionText = stream.ReadToEnd(); //Response from server
                    }
                }
                MagaZordHelper.TrataErro(exceptionText);
            }
            catch (Exception ex)
            {
                // Errors rethrown by the linking step were already formatted by TrataErro inside
                // CadastrarRelacaoMidia and go through it once more here.
                MagaZordHelper.TrataErro(ex);
            }
        }

        private string GetMidia(string nomeArquivo)
        {
            // ServicePointManager.SecurityProtocol is process-wide, so setting TLS 1.2 here
            // affects every later connection in the process, not just this request.
            ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls12;

            return new Comunicacao(urlComunicacao, "/api/v2/site/midia", "")
                .asParameterHeader(listaParameterHeader).GetAsync(new Dictionary<string, object> { { "nomeArquivo", nomeArquivo } });
        }
        private string PostMidia(string json)
        {
            ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls12;

            return new Comunicacao(urlComunicacao, "/api/v2/site/midia/upload", "")
                .asParameterHeader(listaParameterHeader).PostJsonAsync(json);
        }

        private void Deletar(ProdutoImagem imagem, bool produtoExcluir)
        {
            try
            {
                ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls12;

                #region RemoverRelacaoMidiaProduto
                // The product link is removed only while the product itself stays; when the whole
                // product is being deleted, this step is skipped. Any failure here is ignored so
                // that the media delete below still runs.
                try
                {
                    if (!produtoExcluir)
                        DeletetarRelacaoMidia(imagem.CodigoEcommerceIntegracao);
                }
                catch (Exception)
                {
                }

                #endregion
                DeleteMidia(imagem.CodigoEcommerceIntegracao);
                // After a successful delete, the image is reset to its unsent state and
                // MensagemErro is set to the marker "EXCLUIR". If DeleteMidia throws, these lines
                // are skipped and the code stays.
                imagem.CodigoEcommerceIntegracao = 0;
                imagem.URLImagem = string.Empty;
                imagem.MensagemErro = "EXCLUIR";
            }
            catch (WebException ex)
            {
                var exceptionText = ex.Message;
                if (ex.Response != null)
                {
                    using (var stream = new StreamReader(ex.Response.GetResponseStream()))
                    {
                        exceptionText = stream.ReadToEnd(); //Response from server
                    }
                }
                MagaZordHelper.TrataErro(exceptionText);
            }
            catch (Exception ex)
            {
                MagaZordHelper.TrataErro(ex);
            }
        }

        private void DeleteMidia(int codImagemIntegracao)
        {
            // Issues a DELETE for the media id; the reply body is discarded.
            new Comunicacao(urlComunicacao, $"/api/v2/site/midia/{codImagemIntegracao}", "")
                .asParameterHeader(listaParameterHeader).DeleteAsync();
        }

        private void CadastrarRelacaoMidia(int codImagemIntegracao)
        {
            try
            {
                // The API takes a list of media ids; each call sends one id.
                var mediaRelation = new MediaRelation
                {
                    midiaId = new List<int> { codImagemIntegracao }
                };
                var json = JsonHelper.SerializeObject(mediaRelation);

                PostRelacionarMidia(json);
            }
            catch (WebException ex)
            {
                var exceptionText = ex.Message;
                if (ex.Response != null)
                {
                    using (var stream = new StreamReader(ex.Response.GetResponseStream()))
                    {
                        exceptionText = stream.ReadToEnd(); //Response from server
                    }
                }
                MagaZordHelper.TrataErro(exceptionText);
            }
            catch (Exception ex)
            {
                MagaZordHelper.TrataErro(ex);
            }
        }
        private void PostRelacionarMidia(string json)
        {
            ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls12;

            // The same product code fills both the product segment and the derivacao segment of
            // the path.
            new Comunicacao(urlComunicacao, "/api/v2/site/produto/" + codProdutoIntegracao + "/derivacao/" + codProdutoIntegracao + "/midia", "")
                .asParameterHeader(listaParameterHeader).PostJsonAsync(json);
        }

        private void DeletetarRelacaoMidia(int codImagemIntegracao)
        {
            try
            {
                var mediaRelation = new MediaRelation
                {
                    midiaId = new List<int> { codImagemIntegracao }
                };
                var json = JsonHelper.SerializeObject(mediaRelation);
                DeleteRelacaoMidia(json);
            }
            catch (WebException ex)
            {
                var exceptionText = ex.Message;
                if (ex.Response != null)
                {
                    using (var stream = new StreamReader(ex.Response.GetResponseStream()))
                    {
                        exceptionText = stream.ReadToEnd(); //Response from server
                    }
                }
                MagaZordHelper.TrataErro(exceptionText);
            }
            catch (Exception ex)
            {
                MagaZordHelper.TrataErro(ex);
            }
        }
        private void DeleteRelacaoMidia(string json)
        {
            ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls12;

            // Removing the link uses DELETE with the same id-list body that the link request
            // posts.
            var finalResult = new Comunicacao(urlComunicacao, "/api/v2/site/produto/" + codProdutoIntegracao + "/derivacao/" + codProdutoIntegracao + "/midia", "")
                .asParameterHeader(listaParameterHeader).DeleteWithBodyAsync(json);
        }
    }
}
