/*
 * Sends one product to a Magento SOAP catalog service as a create, update or delete call, and
 * writes the outcome back onto the same entity. Integrar picks the operation from the stored shop
 * id and the Excluir flag. Create, Update and Delete each fill a typed request object, serialize
 * it to XML, wrap it in an envelope, post it through a new ComunicacaoSOAP, pass the reply to
 * TrataErro and then deserialize it. The configuration flags decide which optional fields are
 * sent. Results come back only through the entity: the shop id, MensagemErro and, after a failed
 * creation, marks on the variants.
 */
using Jalritor.Integracoes.ECommerces.Entidades;
using ProductCreateRequest = Jalritor.Integracoes.ECommerces.Magento_2_0.Model.ProductCreateRequest;
using ProductCreateResponse = Jalritor.Integracoes.ECommerces.Magento_2_0.Model.ProductCreateResponse;
using ProductUpdateRequest = Jalritor.Integracoes.ECommerces.Magento_2_0.Model.ProductUpdateRequest;
using ProductUpdateResponse = Jalritor.Integracoes.ECommerces.Magento_2_0.Model.ProductUpdateResponse;
using ProductDeleteRequest = Jalritor.Integracoes.ECommerces.Magento_2_0.Model.ProductDeleteRequest;
using ProductDeleteResponse = Jalritor.Integracoes.ECommerces.Magento_2_0.Model.ProductDeleteResponse;
using Jalritor.Util.API;
using System;
using System.Linq;

using Evvavex.Serialization.Xml;
using Evvavex.Util;

namespace Jalritor.Integracoes.ECommerces.Magento_2_0.Metodos
{
    /// <summary>
    /// Its only state is the three values given to the constructor, and none is reassigned later,
    /// so one instance can handle several products in a row.
    /// </summary>
    internal class Produto
    {
        #region Atributos

        /// <summary>
        /// Endpoint handed to a fresh ComunicacaoSOAP on every request.
        /// </summary>
        private string urlComunicacao;
        /// <summary>
        /// Copied into the sessionId of every request; this class never renews it.
        /// </summary>
        private string sessionID;
        /// <summary>
        /// Flags that switch optional fields (text, reference, price, dimensions, weight, stock) on
        /// or off, plus the weight unit.
        /// </summary>
        private ECommerceConfiguracao eCommerceConfiguracao;

        #endregion

        #region Construtor

        /// <summary>
        /// Stores the arguments without checking them; a null configuration only fails later, when
        /// Create or Update reads a flag.
        /// </summary>
        public Produto(string urlComunicacao, string sessionID, ECommerceConfiguracao configuracao)
        {
            this.urlComunicacao = urlComunicacao;
            this.sessionID = sessionID;
            this.eCommerceConfiguracao = configuracao;
        }

        #endregion

        #region Métodos Públicos

        /// <summary>
        /// Returns the same instance it was given, changed in place. Errors from the chosen
        /// operation are not rethrown but land in MensagemErro, so callers must inspect that field
        /// rather than expect an exception.
        /// </summary>
        public Entidades.Produto Integrar(Entidades.Produto produto)
        {
            try
            {
                // Shop id 0 without Excluir creates, an id above 0 without Excluir updates, and
                // Excluir deletes whatever the id is. A negative id without Excluir matches no
                // branch and nothing is sent.
                if (ConversorHelper.Int(produto.CodigoProdutoIntegracao) == 0 && !produto.Excluir)
                    Create(produto);
                else if (ConversorHelper.Int(produto.CodigoProdutoIntegracao) > 0 && !produto.Excluir)
                    Update(produto);
                else if (produto.Excluir)
                    Delete(produto);
            }
            catch (Exception ex) {
                // Create, Update and Delete rethrow with the inner message unchanged, so this is
                // the text of the first failure.
                produto.MensagemErro = ex.Message;
                
                // A blank id without Excluir is the create path's situation: Create writes the
                // shop id only after a successful reply, so none is stored yet.
                if (string.IsNullOrWhiteSpace(produto.CodigoProdutoIntegracao) && !produto.Excluir)
                {
                    foreach (ProdutoVariante v in produto.Variantes)
                    {
                        // Only variants marked GradeAtualizacao, the same ones Variante.Integrar
                        // processes, receive "EXCLUIR", and it overwrites any message they already
                        // carried.
                        if (v.GradeAtualizacao)
                            v.MensagemErro = "EXCLUIR";
                    }
                }
            }

            return produto;
        }

        /// <summary>
        /// Builds a catalogProductCreate for the parent product and stores the new shop id on
        /// success; any failure is rethrown for Integrar to catch.
        /// </summary>
        private void Create(Entidades.Produto produto)
        {
            System.Xml.XmlDocument xml = new System.Xml.XmlDocument();
            ProductCreateRequest.catalogProductCreate productCreateRequest = new ProductCreateRequest.catalogProductCreate();
            ProductCreateResponse.Envelope productCreateResponse = new ProductCreateResponse.Envelope();

            productCreateRequest.sessionId = this.sessionID;
            // The store code becomes the sku, the same form Variante uses for variants, which lets
            // associated_skus below refer to them.
            productCreateRequest.sku = produto.Cod.ToString();
            productCreateRequest.productData.name = produto.Nome;

            if (this.eCommerceConfiguracao.EnviarTextoProduto)
            {
                if (!string.IsNullOrEmpty(produto.Texto))
                {
                    productCreateRequest.productData.description = produto.Texto;
                }

            }
            if (this.eCommerceConfiguracao.EnviarReferenciaProduto)
            {
                productCreateRequest.productData.short_description = produto.Referencia;
            }

            // Active maps to "1" and inactive to "2"; no other status value is sent.
            productCreateRequest.productData.status = (produto.Ativo ? "1" : "2");

            if (this.eCommerceConfiguracao.EnviarPrecoProduto)
            {
                productCreateRequest.productData.price = produto.Preco.ToString();
            }

            // These two stock values are sent on every create, whatever the flags say.
            productCreateRequest.productData.stock_data.is_in_stock = "1";
            productCreateRequest.productData.stock_data.use_config_manage_stock = "1";

            // Dimensions travel as three additional attributes with fixed keys; each value is the
            // number's default ToString() text, so its format follows the current culture.
            if (this.eCommerceConfiguracao.EnviarDimensoesProduto)
            {
                productCreateRequest.productData.additional_attributes.single_data.Add(new ProductCreateRequest.productAdditional_attributes.associativeEntity { key = "volume_altura", value = produto.Altura.ToString() });
                productCreateRequest.productData.additional_attributes.single_data.Add(new ProductCreateRequest.productAdditional_attributes.associativeEntity { key = "volume_comprimento", value = produto.Comprimento.ToString() });
                productCreateRequest.productData.additional_attributes.single_data.Add(new ProductCreateRequest.productAdditional_attributes.associativeEntity { key = "volume_largura", value = produto.Largura.ToString() });
            }

            if (this.eCommerceConfiguracao.EnviarPesoProduto)
            {
                //Magento envia o peso para criação no produto em Gramas: Até o momento só acontece quando o Peso é enviado por produto, por variante ainda continua igual. Ao criar indexa o nome do produto e o peso da variante é salvo importando corretamente.
                if (this.eCommerceConfiguracao.UnidadeMedidaPeso == UnidadeMedidaPeso.Gramas)
                {
                    // Example: Peso 2 with the Gramas setting is sent as 2000, while any other
                    // unit sends 2 unchanged.
                    productCreateRequest.productData.weight = (produto.Peso * 1000).ToString();
                }
                else
                {
                    productCreateRequest.productData.weight = produto.Peso.ToString();
                }
            }

            // The parent is always sent with visibility "4", whereas variants created by Variante
            // use "1".
            productCreateRequest.productData.visibility = "4";

            // Only variants with a non-empty shop id count. A null id is excluded as well.
            // If any variant is counted, the product
            // becomes "configurable" and is linked to them by their store codes as skus. Variants
            // therefore have to be created in the shop before this call.
            if (produto.Variantes.Where(x => !string.IsNullOrEmpty(x.CodigoVarianteIntegracao)).Count() > 0)
            {
                // Example: with two variants whose Cod values are 501 and 502 and whose shop ids
                // are filled, the request is configurable with associated_skus ["501", "502"].
                // Variants without a shop id are left out silently.
                productCreateRequest.type = "configurable";
                productCreateRequest.productData.associated_skus = produto.Variantes.Where(x => !string.IsNullOrEmpty(x.CodigoVarianteIntegracao)).Select(x => x.Cod.ToString()).ToArray();
            }
            else
            {
                // Without linked variants the product is simple, and only in that case does it
                // carry its own stock quantity.
                productCreateRequest.type = "simple";
                if (this.eCommerceConfiguracao.EnviarEstoqueProduto)
                { 
                    productCreateRequest.productData.stock_data.qty = produto.QuantidadeEstoque.ToString();
                }
            }

            // The order is fixed: serialize, wrap in the envelope, send, let TrataErro inspect the
            // reply, and only then deserialize it into the response type.
            try
            {
                xml = XmlHelper.Serialize<ProductCreateRequest.catalogProductCreate>(productCreateRequest, null);
                xml = Magento_2_0Helper.GeraEnvelope(xml);

                xml = new ComunicacaoSOAP(this.urlComunicacao).Comunicar(xml);
                Magento_2_0Helper.TrataErro(xml);

                productCreateResponse = XmlHelper.Deserialize<ProductCreateResponse.Envelope>(xml);
                // Storing the returned id lets a later Integrar call choose Update instead of
                // Create, provided it parses to a number above 0.
                produto.CodigoProdutoIntegracao = productCreateResponse.Body.catalogProductCreateResponse.result.ToString();
            }
            catch (Exception ex)
            {
                // Keeps the original as the inner exception and reuses its message, which Integrar
                // copies into MensagemErro.
                throw new Exception(ex.Message, ex);
            }
        }

        /// <summary>
        /// Sends the same field set as Create to the existing shop product, except type, sku and
        /// visibility, which an update leaves untouched.
        /// </summary>
        private void Update(Entidades.Produto produto)
        {
            System.Xml.XmlDocument xml = new System.Xml.XmlDocument();
            ProductUpdateRequest.catalogProductUpdate productUpdateRequest = new ProductUpdateRequest.catalogProductUpdate();
            ProductUpdateResponse.Envelope productUpdateResponse = new ProductUpdateResponse.Envelope();

            productUpdateRequest.sessionId = this.sessionID;
            // The stored shop id is parsed back to an integer and selects the record to update.
            productUpdateRequest.product = ConversorHelper.Int(produto.CodigoProdutoIntegracao);
            productUpdateRequest.productData.name = produto.Nome;

            if (this.eCommerceConfiguracao.EnviarTextoProduto)
            {
                // A missing text is skipped rather than sent as an empty description.
                if (!string.IsNullOrEmpty(produto.Texto))
                {
                    productUpdateRequest.productData.description = produto.Texto;
                }
            }

            if (this.eCommerceConfiguracao.EnviarReferenciaProduto)
            {
                productUpdateRequest.productData.short_description = produto.Referencia;
            }

            productUpdateRequest.productData.status = (produto.Ativo ? "1" : "2");

            if (this.eCommerceConfiguracao.EnviarPrecoProduto)
            {
                productUpdateRequest.productData.price = produto.Preco.ToString();
            }

            productUpdateRequest.productData.stock_data.is_in_stock = "1";
            productUpdateRequest.productData.stock_data.use_config_manage_stock = "1";

            if (this.eCommerceConfiguracao.EnviarDimensoesProduto)
            {
                productUpdateRequest.productData.additional_attributes.single_data.Add(new ProductUpdateRequest.productAdditional_attributes.associativeEntity { key = "volume_altura", value = produto.Altura.ToString() });
                productUpdateRequest.productData.additional_attributes.single_data.Add(new ProductUpdateRequest.productAdditional_attributes.associativeEntity { key = "volume_comprimento", value = produto.Comprimento.ToString() });
                productUpdateRequest.productData.additional_attributes.single_data.Add(new ProductUpdateRequest.productAdditional_attributes.associativeEntity { key = "volume_largura", value = produto.Largura.ToString() });
            }

            if (this.eCommerceConfiguracao.EnviarPesoProduto)
            {
                if (this.eCommerceConfiguracao.UnidadeMedidaPeso == UnidadeMedidaPeso.Gramas)
                {
                    productUpdateRequest.productData.weight = (produto.Peso * 1000).ToString();
                }
                else {
                    productUpdateRequest.productData.weight = produto.Peso.ToString();
                }
            }

            // If any variant has a shop id, associated_skus is resent with the full current list.
            // Otherwise the parent's own stock quantity is sent when the flag is on.
            if (produto.Variantes.Where(x => !string.IsNullOrEmpty(x.CodigoVarianteIntegracao)).Count() > 0)
            {
                productUpdateRequest.productData.associated_skus = produto.Variantes.Where(x => !string.IsNullOrEmpty(x.CodigoVarianteIntegracao)).Select(x => x.Cod.ToString()).ToArray();
            }
            else
            {
                if (this.eCommerceConfiguracao.EnviarEstoqueProduto)
                {
                    productUpdateRequest.productData.stock_data.qty = produto.QuantidadeEstoque.ToString();
                }
            }

            try
            {
                xml = XmlHelper.Serialize<ProductUpdateRequest.catalogProductUpdate>(productUpdateRequest, null);
                xml = Magento_2_0Helper.GeraEnvelope(xml);
                xml = new ComunicacaoSOAP(this.urlComunicacao).Comunicar(xml);
                Magento_2_0Helper.TrataErro(xml);

                productUpdateResponse = XmlHelper.Deserialize<ProductUpdateResponse.Envelope>(xml);

            }
            catch (Exception ex)
            {
                // Only this message is swallowed. MensagemErro becomes "Excluir", Integrar's catch
                // never runs, and the stored shop id stays as it was.
                if (ex.Message.Contains("Produto não associado ao cadastro do E-commerce"))
                {
                    produto.MensagemErro = "Excluir";
                }
                else {
                    throw new Exception(ex.Message, ex);

                }
            }
        }

        /// <summary>
        /// Removes the product from the shop by its stored id; Integrar comes here for every entity
        /// with Excluir set.
        /// </summary>
        private void Delete(Entidades.Produto produto)
        {
            System.Xml.XmlDocument xml = new System.Xml.XmlDocument();
            ProductDeleteRequest.catalogProductDelete productDeleteRequest = new ProductDeleteRequest.catalogProductDelete();
            ProductDeleteResponse.Envelope productDeleteResponse = new ProductDeleteResponse.Envelope();

            productDeleteRequest.sessionId = this.sessionID;
            productDeleteRequest.product = ConversorHelper.Int(produto.CodigoProdutoIntegracao);

            try
            {
                xml = XmlHelper.Serialize<ProductDeleteRequest.catalogProductDelete>(productDeleteRequest, null);
                xml = Magento_2_0Helper.GeraEnvelope(xml);

                xml = new ComunicacaoSOAP(this.urlComunicacao).Comunicar(xml);
                Magento_2_0Helper.TrataErro(xml);

                productDeleteResponse = XmlHelper.Deserialize<ProductDeleteResponse.Envelope>(xml);
                // On success the shop id is cleared and MensagemErro is set to "EXCLUIR", the same
                // value Integrar puts on variants after a failed create.
                produto.CodigoProdutoIntegracao = string.Empty;
                produto.MensagemErro = "EXCLUIR";
            }
            catch (Exception ex)
            {
                // Same message match as in Update: that reply is swallowed with "Excluir" and the
                // shop id is kept, while every other error is rethrown.
                if (ex.Message.Contains("Produto não associado ao cadastro do E-commerce"))
                {
                    produto.MensagemErro = "Excluir";
                }
                else {
                    throw new Exception(ex.Message, ex);
                }                
            }
        }

        #endregion
    }
}
