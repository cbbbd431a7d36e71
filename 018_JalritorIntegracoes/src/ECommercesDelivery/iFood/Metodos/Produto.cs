/*
 * Sends a local product to the iFood catalog API and keeps the product's integration codes in step
 * with the remote state. Integrar picks create, update or delete from CodigoProdutoIntegracao and
 * Excluir. Vincular places an already integrated product in an integrated category, using POST or
 * PATCH. Each HTTP call builds a path under the merchant from the shared configuration and
 * authenticates with its bearer token. Business errors come back in MensagemErro on the returned
 * product. Token errors are rethrown so the caller can handle authentication.
 */
using Jalritor.Integracoes.ECommercesDelivery.Entidades;
using Jalritor.Integracoes.ECommercesDelivery.Excecao;
using Jalritor.Integracoes.ECommercesDelivery.iFood.Model;
using Jalritor.Util.API;
using System;
using System.Net;
using Evvavex.Serialization.Json;
using Evvavex.Util;
using Newtonsoft.Json;
using Jalritor.Util.UI.Mensagens.Exception;

namespace Jalritor.Integracoes.ECommercesDelivery.iFood.Metodos
{
    /// <summary>
    /// All of its state is the configuration passed in, so one instance can serve any number of
    /// products.
    /// </summary>
    internal class Produto
    {
        private ECommerceDeliveryConfiguracao _configuracao;

        public Produto(ECommerceDeliveryConfiguracao configuracao)
        {
            _configuracao = configuracao;
        }

        /// <summary>
        /// Chooses the operation from two flags. No code and not excluded means Cadastrar. A code
        /// and not excluded means Atualizar. A code and excluded means Deletar. Excluded with no
        /// code matches no branch, so the product comes back unchanged.
        /// </summary>
        public Entidades.Produto Integrar(Entidades.Produto produto)
        {
            try
            {
                if ((string.IsNullOrWhiteSpace(produto.CodigoProdutoIntegracao)) && !produto.Excluir)
                    Cadastrar(produto);
                else if ((!string.IsNullOrWhiteSpace(produto.CodigoProdutoIntegracao)) && !produto.Excluir)
                    Atualizar(produto);
                else if (produto.Excluir && !string.IsNullOrWhiteSpace(produto.CodigoProdutoIntegracao))
                    Deletar(produto);
            }
            catch (TokenException x)
            {
                // Token failures are rethrown and not stored in MensagemErro, so an expired token
                // stops the caller rather than being reported per product.
                throw new TokenException(x.Message, x);
            }
            catch (RegraDeNegocioException ex)
            {
                // Business-rule failures are written onto the product, so a batch caller can go on
                // to the next product.
                produto.MensagemErro = ex.Message;
            }

            return produto;
        }

        /// <summary>
        /// Stores the id returned by iFood as CodigoProdutoIntegracao. Later Integrar calls then
        /// take the update or delete branch for this product.
        /// </summary>
        private void Cadastrar(Entidades.Produto produto)
        {
            try
            {
                var json = MontaJsonCadastrarAtualizarProduto(produto);

                Product result = PostProduct(json);

                // A null response leaves the code empty, so the next Integrar call tries to create
                // the product again.
                if (result != null)
                    produto.CodigoProdutoIntegracao = result.id;
            }
            catch (WebException e)
            {
                iFoodHelper.TrataErro(e);
            }
            catch (RegraDeNegocioException ex)
            {
                iFoodHelper.TrataErro(ex.Message, "");
            }
            catch (Exception ex)
            {
                iFoodHelper.TrataErro(ex.Message, "");
            }
        }

        private void Atualizar(Entidades.Produto produto)
        {
            try
            {
                var json = MontaJsonCadastrarAtualizarProduto(produto);

                PutProduct(produto.CodigoProdutoIntegracao, json);
            }
            catch (WebException e)
            {
                iFoodHelper.TrataErro(e);
            }
            catch (RegraDeNegocioException ex)
            {
                iFoodHelper.TrataErro(ex.Message, "");
            }
            catch (Exception ex)
            {
                iFoodHelper.TrataErro(ex.Message, "");
            }
        }

        /// <summary>
        /// The product's option groups are removed through ProdutoGrupoComplemento before the
        /// product itself. That call may re-enter Integrar for each option product.
        /// </summary>
        private void Deletar(Entidades.Produto produto)
        {
            try
            {
                new ProdutoGrupoComplemento(_configuracao).Deletar(produto);
                DeleteProduct(produto.CodigoProdutoIntegracao);
                // Clearing the code makes the product count as not integrated, so a later Integrar
                // with Excluir unset would create it anew.
                produto.CodigoProdutoIntegracao = string.Empty;
            }
            catch (WebException e)
            {
                iFoodHelper.TrataErro(e);
            }
            catch (RegraDeNegocioException ex)
            {
                iFoodHelper.TrataErro(ex.Message, "");
            }
            catch (Exception ex)
            {
                iFoodHelper.TrataErro(ex.Message, "");
            }
        }

        /// <summary>
        /// Both the product and the category must already carry iFood ids. Otherwise a business
        /// error is stored in MensagemErro and no request is made.
        /// </summary>
        public Entidades.Produto Vincular(Entidades.Produto produto)
        {
            try
            {
                if (string.IsNullOrWhiteSpace(produto.CodigoProdutoIntegracao))
                    throw new RegraDeNegocioException("Produto não integrado para ser vinculado à categoria.");

                if (string.IsNullOrWhiteSpace(produto.CodigoProdutoGrupoIntegracao))
                    throw new RegraDeNegocioException("Categoria não integrada para ser vinculada ao produto.");
                
                var json = MontaJsonCadastrarAtualizarItem(produto);

                // An empty link code, or one for another category, means the product was never placed
                // in this category, so it is created with POST; otherwise it is updated with PATCH.
                if (string.IsNullOrWhiteSpace(produto.CodigoProdutoGrupoVinculo) || produto.CodigoProdutoGrupoVinculo != produto.CodigoProdutoGrupoIntegracao)
                    PostItem(produto.CodigoProdutoGrupoIntegracao, produto.CodigoProdutoIntegracao, json);
                else
                    PatchItem(produto.CodigoProdutoGrupoIntegracao, produto.CodigoProdutoIntegracao, json);

                // Recording the category as the link means the next Vincular call for the same
                // category takes the PATCH branch.
                produto.CodigoProdutoGrupoVinculo = produto.CodigoProdutoGrupoIntegracao;
            }
            catch (TokenException x)
            {
                throw new TokenException(x.Message, x);
            }
            catch (RegraDeNegocioException ex)
            {
                produto.MensagemErro = ex.Message;
            }

            return produto;
        }

        /// <summary>
        /// Builds the catalog product body. Observacoes is required because it becomes the
        /// description.
        /// </summary>
        private string MontaJsonCadastrarAtualizarProduto(Entidades.Produto produto)
        {
            Product itemRequest = new Product();

            string base64Image = string.Empty;

            if (string.IsNullOrWhiteSpace(produto.Observacoes))
                throw new RegraDeNegocioException(string.Format("Texto do produto {0} obrigatório não informado. Acesse Cadastro Produto > guia Geral > campo Observações e defina uma observação para ser enviada como texto.", produto.CodProduto));

            //Pegar imagem como base64
            if (produto.Imagem != null && !string.IsNullOrWhiteSpace(produto.Imagem.CaminhoImagem))
            {
                // The file at CaminhoImagem is read in full and always labelled image/png,
                // whatever its real format.
                Base64Image imagem = new Base64Image()
                {
                    FileContents = System.IO.File.ReadAllBytes(produto.Imagem.CaminhoImagem),
                    ContentType = "image/png"
                };

                base64Image = imagem.ToString();
            }
            // Name and description pass through TextoHelper.Substring with lengths 65 and 2000.
            itemRequest.name = TextoHelper.Substring(produto.Descricao, 0, 65);
            itemRequest.description = TextoHelper.Substring(produto.Observacoes, 0, 2000);
            itemRequest.externalCode = produto.CodProduto.ToString();
            // With no image this is an empty string, not null, so NullValueHandling.Ignore still
            // sends the field.
            itemRequest.image = base64Image;
            itemRequest.serving = "NOT_APPLICABLE";
            itemRequest.price.value = produto.ValorUnitario;

            // Ignoring nulls keeps unset properties out of the request body.
            return JsonHelper.SerializeObject(itemRequest, NullValueHandling.Ignore);
        }

        private string MontaJsonCadastrarAtualizarItem(Entidades.Produto produto)
        {
            ItemRequest itemRequest = new ItemRequest();
            // Availability in the category follows Ativo. An inactive product is linked as
            // UNAVAILABLE rather than left out.
            itemRequest.status = produto.Ativo ? "AVAILABLE" : "UNAVAILABLE";
            itemRequest.index = 0;
            itemRequest.price = new Price()
            {
                value = produto.ValorUnitario
            };

            return JsonHelper.SerializeObject(itemRequest, NullValueHandling.Ignore);
        }

        /// <summary>
        /// The deserialized response supplies the new product id that Cadastrar stores.
        /// </summary>
        private Product PostProduct(string json)
        {
            var response = new Comunicacao(_configuracao.WebService, "/catalog/v1.0/merchants/" + _configuracao.MerchantIDiFood + "/products")
                .asAuthenticationHeaderBaerer(_configuracao.TokenAcessoiFood)
                .PostJsonAsync(json);
            return JsonHelper.DeserializeObject<Product>(response);
        }

        /// <summary>
        /// Errors are handled here, so they pass through iFoodHelper.TrataErro before they reach
        /// Vincular.
        /// </summary>
        private void PostItem(string categoryId, string productId, string json)
        {
            try
            {
                var response = new Comunicacao(_configuracao.WebService, "/catalog/v1.0/merchants/" + _configuracao.MerchantIDiFood + "/categories/" + categoryId + "/products/" + productId)
                .asAuthenticationHeaderBaerer(_configuracao.TokenAcessoiFood)
                .PostJsonAsync(json);
            }
            catch (WebException e)
            {
                iFoodHelper.TrataErro(e);
            }
            catch (RegraDeNegocioException ex)
            {
                iFoodHelper.TrataErro(ex.Message, "");
            }
            catch (Exception ex)
            {
                iFoodHelper.TrataErro(ex.Message, "");
            }
        }

        private Product PutProduct(string productId, string json)
        {
            var response = new Comunicacao(_configuracao.WebService, "/catalog/v1.0/merchants/" + _configuracao.MerchantIDiFood + "/products/" + productId)
                .asAuthenticationHeaderBaerer(_configuracao.TokenAcessoiFood)
                .PutJsonAsync(json);
            return JsonHelper.DeserializeObject<Product>(response);
        }

        /// <summary>
        /// Same path as PostItem. Only the verb differs, since the link already exists.
        /// </summary>
        private void PatchItem(string categoryId, string productId, string json)
        {
            try
            {
                var response = new Comunicacao(_configuracao.WebService, "/catalog/v1.0/merchants/" + _configuracao.MerchantIDiFood + "/categories/" + categoryId + "/products/" + productId)
                        .asAuthenticationHeaderBaerer(_configuracao.TokenAcessoiFood)
                        .PatchJsonAsync(json);
            }
            catch (WebException e)
            {
                iFoodHelper.TrataErro(e);
            }
            catch (RegraDeNegocioException ex)
            {
                iFoodHelper.TrataErro(ex.Message, "");
            }
            catch (Exception ex)
            {
                iFoodHelper.TrataErro(ex.Message, "");
            }
        }

        /// <summary>
        /// Has no handler of its own. Failures reach the catch blocks in Deletar.
        /// </summary>
        private void DeleteProduct(string productId)
        {
                new Comunicacao(_configuracao.WebService, "/catalog/v1.0/merchants/" + _configuracao.MerchantIDiFood + "/products/" + productId)
                .asAuthenticationHeaderBaerer(_configuracao.TokenAcessoiFood)
                .DeleteAsync();
        }
    }
}
