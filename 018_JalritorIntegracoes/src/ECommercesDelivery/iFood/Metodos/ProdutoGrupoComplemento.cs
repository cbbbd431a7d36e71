/*
 * Manages iFood option groups, the complement groups such as pizza flavours, crusts, edges and
 * add-ons. It creates them, links them to a parent product and deletes them. Integrar creates a
 * group named after its TipoOpcional and returns the new id. VincularGrupoComplementoProdutoPai
 * then attaches that group to a product with index, min and max chosen per type. Deletar fetches
 * the merchant's groups with their options and deletes the option products through Produto. It
 * then deletes the groups themselves. All calls use the merchant id, web service and bearer token
 * from the shared configuration.
 */
using Evvavex.Serialization.Json;
using System;
using System.Collections.Generic;
using Jalritor.Integracoes.ECommercesDelivery.Entidades;
using Jalritor.Integracoes.ECommercesDelivery.Excecao;
using System.Linq;
using System.Net;
using Newtonsoft.Json;
using Jalritor.Integracoes.ECommercesDelivery.iFood.Model;
using Jalritor.Util.API;
using Jalritor.Util.UI.Mensagens.Exception;

namespace Jalritor.Integracoes.ECommercesDelivery.iFood.Metodos
{
    internal class ProdutoGrupoComplemento
    {
        private ECommerceDeliveryConfiguracao _configuracao;

        public ProdutoGrupoComplemento(ECommerceDeliveryConfiguracao configuracao)
        {
            _configuracao = configuracao;
        }

        /// <summary>
        /// Returns the id of the created group. If a business error occurs, it returns an empty
        /// string and stores the message on the product.
        /// </summary>
        public string Integrar(Entidades.Produto produto, TipoOpcional tipoOpcional)
        {
            string codigoGrupoComplementoIntegrado = string.Empty;
            try
            {
                codigoGrupoComplementoIntegrado = Cadastrar(tipoOpcional);
            }
            catch (TokenException x)
            {
                throw new TokenException(x.Message, x);
            }
            catch (RegraDeNegocioException ex)
            {
                produto.MensagemErro = ex.Message;
            }

            return codigoGrupoComplementoIntegrado;
        }

        /// <summary>
        /// Only groups whose remote id appears in the product's GruposComplementos CodigoIntegracao
        /// list are touched. Other groups of the merchant are left alone.
        /// </summary>
        public void Deletar(Entidades.Produto produtoDelivery)
        {
            try
            {
                var optionGroups = Get();
                // Nothing is done, and the local list is kept, when the merchant has no option
                // groups.
                if (optionGroups?.Count > 0)
                {
                    List<string> gruposComplementos = produtoDelivery.GruposComplementos.Select(x => x.CodigoIntegracao)
                        .ToList();
                    List<string> productIds = new List<string>();

                    optionGroups = optionGroups.Where(x => gruposComplementos.Contains(x.id)).ToList();

                    if (optionGroups?.Count > 0)
                        productIds = optionGroups.SelectMany(x => x.options.Select(y => y.productId)).ToList();

                    // The groups are deleted only when at least one option product id was found.
                    if (productIds?.Count > 0)
                    {
                        try
                        {
                            ProdutoComplemento produtoComplemento = new ProdutoComplemento(_configuracao);
                            Produto produto = new Produto(_configuracao);
                            foreach (var productId in productIds)
                            {
                                Entidades.Produto produtoVinculo = new Entidades.Produto();
                                produtoVinculo.CodigoProdutoIntegracao = productId;
                                produtoVinculo.Excluir = true;
                                // Each option product is deleted through Produto.Integrar with
                                // Excluir set. That runs Produto.Deletar, which calls back into
                                // this method for the option product.
                                produto.Integrar(produtoVinculo);
                            }
                        }
                        catch (Exception) { }

                        optionGroups.ForEach(x => Delete(x.id));
                    }

                    // The local list is emptied whenever the merchant has groups, even when none
                    // of them matched.
                    produtoDelivery.GruposComplementos = new List<Entidades.ProdutoGrupoComplemento>();
                }
            }
            catch (TokenException x)
            {
                throw new TokenException(x.Message, x);
            }
            catch (Exception) { }
        }

        /// <summary>
        /// Returns an empty string when iFood returns no group. Errors are passed to
        /// iFoodHelper.TrataErro.
        /// </summary>
        private string Cadastrar(TipoOpcional tipoOpcional)
        {
            string codigoGrupoComplementoIntegrado = string.Empty;
            try
            {
                var json = MontaJsonCadastrarAtualizarProdutoGrupoComplemento(tipoOpcional);

                OptionGroup result = PostOptionGroup(json);

                if (result != null)
                    codigoGrupoComplementoIntegrado = result.id;
            }
            catch (WebException e)
            {
                iFoodHelper.TrataErro(e);
            }
            catch (Exception ex)
            {
                iFoodHelper.TrataErro(ex.Message, "");
            }

            return codigoGrupoComplementoIntegrado;
        }


        /// <summary>
        /// The inner block sends request errors through iFoodHelper.TrataErro. The outer block
        /// turns any RegraDeNegocioException into the returned text, so an empty result means none
        /// was caught.
        /// </summary>
        public string VincularGrupoComplementoProdutoPai(Entidades.Produto produto, TipoOpcional tipoOpcional,
            string codigoGrupoComplemento, string codigoProdutoIntegracao)
        {
            string mensagemErro = string.Empty;
            try
            {
                try
                {
                    var json = MontaJsonVincularProdutoGrupoComplementoProduto(produto, tipoOpcional);

                    PostAssociateOptionGroupProduct(codigoGrupoComplemento, codigoProdutoIntegracao, json);
                }
                catch (WebException e)
                {
                    iFoodHelper.TrataErro(e);
                }
                catch (Exception ex)
                {
                    iFoodHelper.TrataErro(ex.Message, "");
                }
            }
            catch (RegraDeNegocioException ex)
            {
                mensagemErro = ex.Message;
            }

            return mensagemErro;
        }

        private string MontaJsonCadastrarAtualizarProdutoGrupoComplemento(TipoOpcional tipoOpcional)
        {
            OptionGroup optionGroup = new OptionGroup();
            // Types outside these four leave name null, which the serializer then leaves out of
            // the body.
            switch (tipoOpcional)
            {
                case TipoOpcional.PizzaSabores:
                    optionGroup.name = "Sabores";
                    break;
                case TipoOpcional.PizzaMassa:
                    optionGroup.name = "Massas";
                    break;
                case TipoOpcional.PizzaBorda:
                    optionGroup.name = "Bordas";
                    break;
                case TipoOpcional.Adicional:
                    optionGroup.name = "Adicionais";
                    break;
            }

            return JsonHelper.SerializeObject(optionGroup, NullValueHandling.Ignore);
        }

        /// <summary>
        /// Sets the group's position and the number of choices per type. For example,
        /// QuantidadeMaximaSabores = 2 gives min = max = 2, so exactly two flavours must be chosen.
        /// Crust takes exactly one. Edge takes 0 up to QuantidadeMaximaBordas. Add-ons take 0 to
        /// 10.
        /// </summary>
        private string MontaJsonVincularProdutoGrupoComplementoProduto(Entidades.Produto produto, TipoOpcional tipoOpcional)
        {
            AssociateOptionGroupProduct associateOptionGroupProduct = new AssociateOptionGroupProduct();
            switch (tipoOpcional)
            {
                case TipoOpcional.PizzaSabores:
                    associateOptionGroupProduct.index = 0;
                    associateOptionGroupProduct.min = produto.QuantidadeMaximaSabores; //todos os sabores
                    associateOptionGroupProduct.max = produto.QuantidadeMaximaSabores;
                    break;
                case TipoOpcional.PizzaMassa:
                    // For these types the position is the enum's numeric value. Flavours are fixed
                    // at position 0.
                    associateOptionGroupProduct.index = (int)tipoOpcional;
                    associateOptionGroupProduct.min = 1;
                    associateOptionGroupProduct.max = 1;
                    break;
                case TipoOpcional.PizzaBorda:
                    associateOptionGroupProduct.index = (int)tipoOpcional;
                    associateOptionGroupProduct.min = 0;
                    associateOptionGroupProduct.max = produto.QuantidadeMaximaBordas;
                    break;
                case TipoOpcional.Adicional:
                    associateOptionGroupProduct.index = (int)tipoOpcional;
                    associateOptionGroupProduct.min = 0;
                    associateOptionGroupProduct.max = 10;
                    break;
            }

            return JsonHelper.SerializeObject(associateOptionGroupProduct, NullValueHandling.Ignore);
        }

        /// <summary>
        /// includeOptions=true makes the response carry each group's options with their productId,
        /// which Deletar needs.
        /// </summary>
        private List<OptionGroup> Get()
        {
            var response = new Comunicacao(_configuracao.WebService, "/catalog/v1.0/merchants/" + _configuracao.MerchantIDiFood + "/optionGroups?includeOptions=true")
                .asAuthenticationHeaderBaerer(_configuracao.TokenAcessoiFood).GetAsync();
            return JsonHelper.DeserializeObjectList<OptionGroup>(response);
        }

        private OptionGroup PostOptionGroup(string json)
        {
            var response = new Comunicacao(_configuracao.WebService, "/catalog/v1.0/merchants/" + _configuracao.MerchantIDiFood + "/optionGroups")
                .asAuthenticationHeaderBaerer(_configuracao.TokenAcessoiFood)
                .PostJsonAsync(json);
            return JsonHelper.DeserializeObject<OptionGroup>(response);
        }

        /// <summary>
        /// Attaches the group to the parent product. The response is deserialized as an
        /// OptionGroup.
        /// </summary>
        private OptionGroup PostAssociateOptionGroupProduct(string optionGroupId, string productId, string json)
        {
            var response = new Comunicacao(_configuracao.WebService, "/catalog/v1.0/merchants/" + _configuracao.MerchantIDiFood + "/optionGroups/" + optionGroupId + "/products/" + productId)
                .asAuthenticationHeaderBaerer(_configuracao.TokenAcessoiFood)
                .PostJsonAsync(json);
            return JsonHelper.DeserializeObject<OptionGroup>(response);
        }

        /// <summary>
        /// Has no handler of its own. Failures rise to the catch blocks in Deletar.
        /// </summary>
        private void Delete(string optionGroupId)
        {
            new Comunicacao(_configuracao.WebService, "/catalog/v1.0/merchants/" + _configuracao.MerchantIDiFood + "/optionGroups/" + optionGroupId)
                .asAuthenticationHeaderBaerer(_configuracao.TokenAcessoiFood)
                .DeleteAsync();
        }
    }
}
