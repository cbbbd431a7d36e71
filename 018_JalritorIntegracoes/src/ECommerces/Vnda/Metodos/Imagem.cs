/*
 * Pushes a product's image changes to Vnda: each ProdutoImagem is uploaded, deleted or left alone
 * depending on its integration code and Excluir flag. Uploads send the image URL and the variant
 * ids as JSON to the product's images endpoint, then store the returned id and URL on the image.
 * Deletions call the same endpoint with the image id and clear those fields. The constructor fixes
 * the product code, auth header and variant ids for the instance, so one instance serves one
 * product.
 */
using Jalritor.Integracoes.ECommerces.Entidades;
using Jalritor.Integracoes.ECommerces.Vnda.Model;
using Jalritor.Util.API;
using Jalritor.Util.API.Entidades;
using Evvavex.Serialization.Json;
using Newtonsoft.Json;
using System;
using System.Collections.Generic;

namespace Jalritor.Integracoes.ECommerces.Vnda.Metodos
{
    class Imagem
    {
        private ECommerceConfiguracao _eCommerceConfiguracao;
        private string _codProdutoIntegracao;
        private ParameterHeader _parameterHeader = new Util.API.Entidades.ParameterHeader();
        /// <summary>
        /// Variant ids attached to every image uploaded through this instance; a null list leaves
        /// variant_ids out of the JSON because nulls are ignored when serializing.
        /// </summary>
        private List<int> _variantesIds;

        public Imagem(ECommerceConfiguracao eCommerceConfiguracao, ParameterHeader parameterHeader, string codProdutoIntegracao, List<int> variantesIds)
        {
            _eCommerceConfiguracao = eCommerceConfiguracao;
            _parameterHeader = parameterHeader;
            _codProdutoIntegracao = codProdutoIntegracao;
            _variantesIds = variantesIds;
        }

        /// <summary>
        /// Changes the images in place and returns the same product. An exception for one image is
        /// stored in that image's MensagemErro, and the loop goes on with the rest.
        /// </summary>
        public Entidades.Produto Integrar(Entidades.Produto produto)
        {
            foreach (ProdutoImagem img in produto.Imagens)
            {
                try
                {
                    // Images with code 0 that are kept get uploaded, and uploaded images marked
                    // Excluir get removed. Any other mix, such as code 0 marked Excluir, is
                    // skipped.
                    if (img.CodigoEcommerceIntegracao == 0 && img.Excluir == false)
                        Cadastrar(img);

                    else if (img.CodigoEcommerceIntegracao > 0 && img.Excluir)
                        Deletar(img);
                }
                catch (Exception ex)
                {
                    img.MensagemErro = ex.Message;
                }
            }

            return produto;
        }

        private void Cadastrar(ProdutoImagem imagem)
        {
            try
            {
                var json = MontaJsonImagem(imagem.CaminhoImagem);

                var imageResponse = Post(json);

                // A reply without an id stores 1 as the code, and a missing url stores an empty
                // string.
                imagem.CodigoEcommerceIntegracao = imageResponse.id.GetValueOrDefault(1);
                imagem.URLImagem = imageResponse.url ?? string.Empty;
            }
            catch (System.Net.WebException ex)
            {
                VndaHelper.TratarErro(ex);
            }
            catch (Exception ex)
            {
                VndaHelper.TratarErro(ex.Message);
            }
        }

        private void Deletar(ProdutoImagem imagem)
        {
            try
            {
                Delete(imagem.CodigoEcommerceIntegracao);

                // Resetting the code to 0 makes a later Integrar treat the image as not uploaded.
                // MensagemErro carries the marker EXCLUIR instead of an error text.
                imagem.CodigoEcommerceIntegracao = 0;
                imagem.URLImagem = string.Empty;
                imagem.MensagemErro = "EXCLUIR";
            }
            catch (System.Net.WebException ex)
            {
                VndaHelper.TratarErro(ex);

            }

            catch (Exception ex)
            {

                try
                {
                    // The exception text is read as a Vnda error body. If its error is "not
                    // found", the image counts as already deleted: only the EXCLUIR marker is set,
                    // and the code and URL are kept.
                    var error = JsonHelper.DeserializeObject<Error>(ex.Message);

                    if (error.error.Equals("not found"))
                    {
                        imagem.MensagemErro = "EXCLUIR";
                        return;
                    }

                    VndaHelper.TratarErro(ex.Message);
                }
                catch { VndaHelper.TratarErro(ex.Message); }

                VndaHelper.TratarErro(ex.Message);
            }
        }

        private string MontaJsonImagem(string url)
        {
            var imgRequest = new ImageRequest()
            {
                file_url = url,
                variant_ids = _variantesIds
            };

            return JsonHelper.SerializeObject(imgRequest, NullValueHandling.Ignore);
        }

        private ImageResponse Post(string json)
        {

            // POST to /api/v2/products/{product code}/images; the reply body is read as an
            // ImageResponse.
            var response = new Comunicacao(_eCommerceConfiguracao.WebService, "/api/v2/products/" + _codProdutoIntegracao + "/images", "")
                .asParameterHeader(_parameterHeader).PostJsonAsync(json, null);

            return JsonHelper.DeserializeObject<ImageResponse>(response);
        }

        private void Delete(int id)
        {

            new Comunicacao(_eCommerceConfiguracao.WebService, $"/api/v2/products/{_codProdutoIntegracao}/images/{id}", "")
                .asParameterHeader(_parameterHeader).DeleteAsync();
        }

        /// <summary>
        /// Lists the product's current images from the same endpoint, read as a JSON array.
        /// </summary>
        private List<ImageResponse> Get()
        {
            var response = new Comunicacao(_eCommerceConfiguracao.WebService, "/api/v2/products/" + _codProdutoIntegracao + "/images", "")
                .asParameterHeader(_parameterHeader).GetAsync();

            return JsonHelper.DeserializeObjectList<ImageResponse>(response);
        }
    }
}
