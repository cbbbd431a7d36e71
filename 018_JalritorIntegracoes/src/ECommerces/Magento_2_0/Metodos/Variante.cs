/*
 * Synchronises the variants of one product with the Magento SOAP catalog, each variant being its
 * own simple catalog entry. Integrar walks the variants flagged GradeAtualizacao and, per variant,
 * chooses Create, Update or Delete from its shop id and Excluir flag. Each operation builds a
 * typed request, serializes it, wraps it in an envelope, posts it through a new ComunicacaoSOAP,
 * checks it with TrataErro and deserializes the reply. Create stores the new shop id in
 * CodigoVarianteIntegracao, which Produto reads to decide whether the parent is configurable and
 * which skus to link. Unlike Produto.Integrar, nothing here catches exceptions at the loop level.
 */
using Jalritor.Integracoes.ECommerces.Entidades;
using VariantCreateRequest = Jalritor.Integracoes.ECommerces.Magento_2_0.Model.VariantCreateRequest;
using VariantCreateResponse = Jalritor.Integracoes.ECommerces.Magento_2_0.Model.VariantCreateResponse;
using VariantUpdateRequest = Jalritor.Integracoes.ECommerces.Magento_2_0.Model.VariantUpdateRequest;
using VariantUpdateResponse = Jalritor.Integracoes.ECommerces.Magento_2_0.Model.VariantUpdateResponse;
using VariantDeleteRequest = Jalritor.Integracoes.ECommerces.Magento_2_0.Model.VariantDeleteRequest;
using VariantDeleteResponse = Jalritor.Integracoes.ECommerces.Magento_2_0.Model.VariantDeleteResponse;
using Jalritor.Util.API;
using System;

using Evvavex.Serialization.Xml;
using Evvavex.Util;
using System.Linq;

namespace Jalritor.Integracoes.ECommerces.Magento_2_0.Metodos
{
    /// <summary>
    /// Same shape as Produto: three values fixed by the constructor and no other state.
    /// </summary>
    internal class Variante
    {
        #region Atributos

        /// <summary>
        /// Endpoint handed to a fresh ComunicacaoSOAP on every request.
        /// </summary>
        private string urlComunicacao;
        /// <summary>
        /// Copied into the sessionId of every request.
        /// </summary>
        private string sessionID;
        /// <summary>
        /// Flags for the optional fields and the weight unit; Create and Update read it, Delete
        /// does not.
        /// </summary>
        private ECommerceConfiguracao eCommerceConfiguracao;

        #endregion

        #region Construtor

        /// <summary>
        /// Stores the arguments without checking them.
        /// </summary>
        public Variante(string urlComunicacao, string sessionID, ECommerceConfiguracao configuracao)
        {
            this.urlComunicacao = urlComunicacao;
            this.sessionID = sessionID;
            this.eCommerceConfiguracao = configuracao;
        }

        #endregion

        #region Métodos Públicos

        /// <summary>
        /// Returns the product it received; all changes land on its variant objects. An exception
        /// from any variant stops the loop, leaving earlier variants already sent and later ones
        /// untouched, and reaches the caller.
        /// </summary>
        public Entidades.Produto Integrar(Entidades.Produto produto)
        {
            // Variants without GradeAtualizacao are skipped entirely and keep their current shop
            // id and message.
            foreach ( ProdutoVariante variante in produto.Variantes.Where(x => x.GradeAtualizacao))
            {
                // Unlike the product, a variant is deleted only when its shop id is above 0. An
                // Excluir variant with id 0 is skipped, and so is any negative id.
                if (ConversorHelper.Int(variante.CodigoVarianteIntegracao) == 0 && !variante.Excluir)
                    Create(variante);
                else if (ConversorHelper.Int(variante.CodigoVarianteIntegracao) > 0 && !variante.Excluir)
                    Update(variante);
                else if (ConversorHelper.Int(variante.CodigoVarianteIntegracao) > 0 && variante.Excluir)
                    Delete(variante);
            }

            return produto;
        }

        /// <summary>
        /// Creates one variant as a simple product and stores the shop id it gets back; being
        /// public, it can also be called for a single variant.
        /// </summary>
        public void Create(ProdutoVariante produtoVariante)
        {
            System.Xml.XmlDocument xml = new System.Xml.XmlDocument();
            VariantCreateRequest.catalogProductCreate variantCreateRequest = new VariantCreateRequest.catalogProductCreate();
            VariantCreateResponse.Envelope variantCreateResponse = new VariantCreateResponse.Envelope();

            variantCreateRequest.sessionId = this.sessionID;
            variantCreateRequest.sku = produtoVariante.Cod.ToString();
            variantCreateRequest.type = "simple";

            // Example: NomeProduto "Camiseta", Linha "Azul" and Coluna "M" give "Camiseta Azul M";
            // with Coluna empty the result is "Camiseta Azul". Linha is always appended after a
            // space, so an empty Linha leaves a trailing space.
            variantCreateRequest.productData.name = produtoVariante.NomeProduto + " " + produtoVariante.Linha + (string.IsNullOrEmpty(produtoVariante.Coluna) ? "" : " " + produtoVariante.Coluna);

            if (this.eCommerceConfiguracao.EnviarPesoProduto)
            {
                if (this.eCommerceConfiguracao.UnidadeMedidaPeso == UnidadeMedidaPeso.Gramas)
                    variantCreateRequest.productData.weight = (produtoVariante.Peso * 1000).ToString();
                else
                    variantCreateRequest.productData.weight = produtoVariante.Peso.ToString();
            }

            variantCreateRequest.productData.status = (produtoVariante.Ativo ? "1" : "2");

            // Variants always go out with visibility "1", while the parent product uses "4".
            variantCreateRequest.productData.visibility = "1";

            if (this.eCommerceConfiguracao.EnviarPrecoProduto)
            {
                // Preco 100 with PrecoPromocao 80 sends price 100 and special_price 80. Preco 0
                // with PrecoPromocao 80 sends price 80 and no special price. Preco 100 with
                // PrecoPromocao 0 sends price 100. The two prices are never compared with each
                // other.
                if (produtoVariante.Preco > 0 && produtoVariante.PrecoPromocao > 0)
                {
                    variantCreateRequest.productData.price = produtoVariante.Preco.ToString();
                    variantCreateRequest.productData.special_price = produtoVariante.PrecoPromocao.ToString();
                }
                else {
                    variantCreateRequest.productData.price = (produtoVariante.Preco > 0 ? produtoVariante.Preco.ToString() : produtoVariante.PrecoPromocao.ToString());
                }
            }
            
            // Unlike the parent, a variant's quantity is sent whenever the stock flag is on.
            if (this.eCommerceConfiguracao.EnviarEstoqueProduto)
            { 
                variantCreateRequest.productData.stock_data.qty = produtoVariante.QuantidadeEstoque.ToString();
            }
            
            // These two stock values are sent on every create, whatever the flags say.
            variantCreateRequest.productData.stock_data.is_in_stock = "1";
            variantCreateRequest.productData.stock_data.use_config_manage_stock = "1";

            if (this.eCommerceConfiguracao.EnviarDimensoesProduto)
            {
                variantCreateRequest.productData.additional_attributes.single_data.Add(new VariantCreateRequest.productAdditional_attributes.associativeEntity { key = "volume_altura", value = produtoVariante.Altura.ToString() });
                variantCreateRequest.productData.additional_attributes.single_data.Add(new VariantCreateRequest.productAdditional_attributes.associativeEntity { key = "volume_comprimento", value = produtoVariante.Comprimento.ToString() });
                variantCreateRequest.productData.additional_attributes.single_data.Add(new VariantCreateRequest.productAdditional_attributes.associativeEntity { key = "volume_largura", value = produtoVariante.Largura.ToString() });
            }

            // Grid values go out as extra attributes. The key is the Magento-specific description
            // when it is not blank, otherwise the general grid description, and the value is Linha
            // itself.
            if (!string.IsNullOrWhiteSpace(produtoVariante.Linha))
            {
                variantCreateRequest.productData.additional_attributes.single_data.Add(new VariantCreateRequest.productAdditional_attributes.associativeEntity { key = !string.IsNullOrWhiteSpace(produtoVariante.DescricaoLinhaMagentoGrade) ? produtoVariante.DescricaoLinhaMagentoGrade : produtoVariante.DescricaoLinhaGrade, value = produtoVariante.Linha });
            }

            // This test uses IsNullOrWhiteSpace while the name above uses IsNullOrEmpty, so a
            // Coluna of only spaces is added to the name but produces no attribute.
            if (!string.IsNullOrWhiteSpace(produtoVariante.Coluna))
            {
                variantCreateRequest.productData.additional_attributes.single_data.Add(new VariantCreateRequest.productAdditional_attributes.associativeEntity { key = !string.IsNullOrWhiteSpace(produtoVariante.DescricaoColunaMagentoGrade) ? produtoVariante.DescricaoColunaMagentoGrade : produtoVariante.DescricaoColunaGrade, value = produtoVariante.Coluna });
            }

            try
            {
                xml = XmlHelper.Serialize<VariantCreateRequest.catalogProductCreate>(variantCreateRequest, null);
                xml = Magento_2_0Helper.GeraEnvelope(xml);
                xml = new ComunicacaoSOAP(this.urlComunicacao).Comunicar(xml);
                Magento_2_0Helper.TrataErro(xml);

                variantCreateResponse = XmlHelper.Deserialize<VariantCreateResponse.Envelope>(xml);

                // Once this is set, Produto counts the variant as linked. A later Integrar call
                // sends Update when the id parses above 0.
                produtoVariante.CodigoVarianteIntegracao = variantCreateResponse.Body.catalogProductCreateResponse.result.ToString();
            }
            catch (Exception ex)
            {
                // Rethrown with its message kept; nothing in this class catches it, so it ends the
                // Integrar loop.
                throw new Exception(ex.Message, ex);
            }
        }

        /// <summary>
        /// Sends the same fields as Create to the existing shop entry, apart from sku, type and
        /// visibility.
        /// </summary>
        public void Update(ProdutoVariante produtoVariante)
        {
            System.Xml.XmlDocument xml = new System.Xml.XmlDocument();
            VariantUpdateRequest.catalogProductUpdate variantUpdateRequest = new VariantUpdateRequest.catalogProductUpdate();
            VariantUpdateResponse.Envelope variantUpdateResponse = new VariantUpdateResponse.Envelope();

            variantUpdateRequest.sessionId = this.sessionID;
            // The parsed shop id selects which entry is updated.
            variantUpdateRequest.product = ConversorHelper.Int(produtoVariante.CodigoVarianteIntegracao);

            variantUpdateRequest.productData.name = produtoVariante.NomeProduto + " " + produtoVariante.Linha + (string.IsNullOrEmpty(produtoVariante.Coluna) ? "" : " " + produtoVariante.Coluna);
            if (this.eCommerceConfiguracao.EnviarPesoProduto)
            {
                if (this.eCommerceConfiguracao.UnidadeMedidaPeso == UnidadeMedidaPeso.Gramas)
                    variantUpdateRequest.productData.weight = (produtoVariante.Peso * 1000).ToString();
                else
                    variantUpdateRequest.productData.weight = produtoVariante.Peso.ToString();
            }
            variantUpdateRequest.productData.status = (produtoVariante.Ativo ? "1" : "2");
            if (this.eCommerceConfiguracao.EnviarPrecoProduto)
            {
                if (produtoVariante.Preco > 0 && produtoVariante.PrecoPromocao > 0)
                {
                    variantUpdateRequest.productData.price = produtoVariante.Preco.ToString();
                    variantUpdateRequest.productData.special_price = produtoVariante.PrecoPromocao.ToString();
                }
                else {
                    variantUpdateRequest.productData.price = (produtoVariante.Preco > 0 ? produtoVariante.Preco.ToString() : produtoVariante.PrecoPromocao.ToString());
                }
            }

            if (this.eCommerceConfiguracao.EnviarEstoqueProduto)
                variantUpdateRequest.productData.stock_data.qty = produtoVariante.QuantidadeEstoque.ToString();
            variantUpdateRequest.productData.stock_data.is_in_stock = "1";
            variantUpdateRequest.productData.stock_data.use_config_manage_stock = "1";

            if (this.eCommerceConfiguracao.EnviarDimensoesProduto)
            {
                variantUpdateRequest.productData.additional_attributes.single_data.Add(new VariantUpdateRequest.productAdditional_attributes.associativeEntity { key = "volume_altura", value = produtoVariante.Altura.ToString() });
                variantUpdateRequest.productData.additional_attributes.single_data.Add(new VariantUpdateRequest.productAdditional_attributes.associativeEntity { key = "volume_comprimento", value = produtoVariante.Comprimento.ToString() });
                variantUpdateRequest.productData.additional_attributes.single_data.Add(new VariantUpdateRequest.productAdditional_attributes.associativeEntity { key = "volume_largura", value = produtoVariante.Largura.ToString() });
            }

            if (!string.IsNullOrWhiteSpace(produtoVariante.Linha))
            {
                variantUpdateRequest.productData.additional_attributes.single_data.Add(new VariantUpdateRequest.productAdditional_attributes.associativeEntity { key = !string.IsNullOrWhiteSpace(produtoVariante.DescricaoLinhaMagentoGrade) ? produtoVariante.DescricaoLinhaMagentoGrade : produtoVariante.DescricaoLinhaGrade, value = produtoVariante.Linha });
            }

            if (!string.IsNullOrWhiteSpace(produtoVariante.Coluna))
            {
                variantUpdateRequest.productData.additional_attributes.single_data.Add(new VariantUpdateRequest.productAdditional_attributes.associativeEntity { key = !string.IsNullOrWhiteSpace(produtoVariante.DescricaoColunaMagentoGrade) ? produtoVariante.DescricaoColunaMagentoGrade : produtoVariante.DescricaoColunaGrade, value = produtoVariante.Coluna });
            }

            try
            {
                xml = XmlHelper.Serialize<VariantUpdateRequest.catalogProductUpdate>(variantUpdateRequest, null);
                xml = Magento_2_0Helper.GeraEnvelope(xml);
                xml = new ComunicacaoSOAP(this.urlComunicacao).Comunicar(xml);
                Magento_2_0Helper.TrataErro(xml);

                variantUpdateResponse = XmlHelper.Deserialize<VariantUpdateResponse.Envelope>(xml);

            }
            catch (Exception ex)
            {
                // The not-associated reply is swallowed: MensagemErro becomes "Excluir", the shop
                // id is kept and Integrar moves on to the next variant.
                if (ex.Message.Contains("Produto não associado ao cadastro do E-commerce"))
                {
                    produtoVariante.MensagemErro = "Excluir";
                }
                else {
                    throw new Exception(ex.Message, ex);
                }
            }
        }

        /// <summary>
        /// Removes the variant's shop entry; Integrar only calls it for ids above 0.
        /// </summary>
        public void Delete(ProdutoVariante produtoVariante)
        {
            System.Xml.XmlDocument xml = new System.Xml.XmlDocument();
            VariantDeleteRequest.catalogProductDelete variantDeleteRequest = new VariantDeleteRequest.catalogProductDelete();
            VariantDeleteResponse.Envelope variantDeleteResponse = new VariantDeleteResponse.Envelope();

            variantDeleteRequest.sessionId = this.sessionID;
            variantDeleteRequest.product = ConversorHelper.Int(produtoVariante.CodigoVarianteIntegracao);

            try
            {
                xml = XmlHelper.Serialize<VariantDeleteRequest.catalogProductDelete>(variantDeleteRequest, null);
                xml = Magento_2_0Helper.GeraEnvelope(xml);

                xml = new ComunicacaoSOAP(this.urlComunicacao).Comunicar(xml);
                Magento_2_0Helper.TrataErro(xml);

                variantDeleteResponse = XmlHelper.Deserialize<VariantDeleteResponse.Envelope>(xml);
                // Clearing the id on success means Produto no longer counts this variant among the
                // linked ones, and "EXCLUIR" marks it on the entity.
                produtoVariante.CodigoVarianteIntegracao = string.Empty;
                produtoVariante.MensagemErro = "EXCLUIR";
            }
            catch (Exception ex)
            {
                // Same message test as Update: that reply is swallowed with "Excluir" and the id
                // is left in place, while any other failure is rethrown and stops the loop.
                if (ex.Message.Contains("Produto não associado ao cadastro do E-commerce"))
                {
                    produtoVariante.MensagemErro = "Excluir";
                }
                else {
                    throw new Exception(ex.Message, ex);
                }
            }
        }

        #endregion
    }
}
