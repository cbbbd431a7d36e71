/*
 * Synchronizes each variant of one product with the store API under a parent product code given at
 * construction. Integrar walks produto.Variantes and creates, updates or deletes each one,
 * recording any failure on that variant so the loop moves on to the next. Creation and deletion
 * use routes nested under the parent product, while updates use a variant route keyed by the
 * variant's Cod. MontaJsonVariante builds the request body, and VndaHelper.TratarErro turns HTTP
 * error bodies into exceptions.
 */
using Jalritor.Integracoes.ECommerces.Entidades;
using Jalritor.Integracoes.ECommerces.Vnda.Model;
using Jalritor.Util.API;
using Jalritor.Util.API.Entidades;

using Evvavex.Serialization.Json;
using Evvavex.Util;

using Newtonsoft.Json;

using System;
using System.Net;
using Produtos = Jalritor.Integracoes.ECommerces.Entidades.Produto;

namespace Jalritor.Integracoes.ECommerces.Vnda.Metodos
{
    internal class Variante
    {
        private ECommerceConfiguracao _eCommerceConfiguracao;
        /// <summary>
        /// Parent product's integration code; it forms the POST and DELETE routes, and Produto
        /// passes a code above 0 here.
        /// </summary>
        private string _codProdutoIntegracao;
        /// <summary>
        /// Replaced by the constructor argument and sent as headers on every request.
        /// </summary>
        private ParameterHeader _parameterHeader = new ParameterHeader();

        public Variante(ECommerceConfiguracao eCommerceConfiguracao, ParameterHeader parameterHeader, string codProdutoIntegracao)
        {
            _eCommerceConfiguracao = eCommerceConfiguracao;

            _parameterHeader = parameterHeader;

            _codProdutoIntegracao = codProdutoIntegracao;
        }

        public Produtos Integrar(Produtos produto)
        {
            foreach (ProdutoVariante variante in produto.Variantes)
            {
                try
                {
                    // A code of 0 with Excluir set matches no branch, as does a negative code, so
                    // such variants are skipped without a message.
                    if (variante.CodigoVarianteIntegracao.Int() == 0 && !variante.Excluir)
                        Cadastrar(variante);
                    else if (variante.CodigoVarianteIntegracao.Int() > 0 && !variante.Excluir)
                        Atualizar(variante);
                    else if (variante.CodigoVarianteIntegracao.Int() > 0 && variante.Excluir)
                        Deletar(variante);
                }
                catch (Exception ex)
                {
                    // The error stays on this variant and the loop continues, so one failing
                    // variant does not block the others.
                    variante.MensagemErro = ex.Message;
                }
            }
            // The same product instance comes back, now carrying new variant codes and messages.
            return produto;
        }

        private void Cadastrar(ProdutoVariante variante)
        {
            try
            {
                string json = MontaJsonVariante(variante);
                VariantResponse response = Post(json);

                // The POST response id becomes the variant's integration code, so a later run
                // updates instead of creating.
                variante.CodigoVarianteIntegracao = response.id.ToString();
            }
            catch (WebException webException)
            {
                VndaHelper.TratarErro(webException);
            }
            catch (Exception ex)
            {
                VndaHelper.TratarErro(ex.Message);
            }
        }

        private void Atualizar(ProdutoVariante variante)
        {
            try
            {
                string json = MontaJsonVariante(variante);
                // Updates address the variant by Cod, the same value sent as sku, not by its
                // integration code.
                Patch(variante.Cod, json);
            }
            catch (WebException webException)
            {
                VndaHelper.TratarErro(webException);
            }
            catch (Exception ex)
            {
                VndaHelper.TratarErro(ex.Message);
            }
        }

        private void Deletar(ProdutoVariante variante)
        {
            try
            {
                Delete(variante.CodigoVarianteIntegracao);

                // The cleared code and "EXCLUIR" marker report a successful delete to the caller.
                variante.CodigoVarianteIntegracao = string.Empty;
                variante.MensagemErro = "EXCLUIR";
            }
            catch (WebException webException)
            {
                VndaHelper.TratarErro(webException);
            }
            catch (Exception ex)
            {
                try
                {
                    // An error body saying "not found" means the variant is already gone and is
                    // treated as deleted, keeping its code; anything else, including a null error
                    // field or unparsable text, goes through TratarErro.
                    Error error = JsonHelper.DeserializeObject<Error>(ex.Message);

                    if (error.error.Equals("not found"))
                    {
                        variante.MensagemErro = "EXCLUIR";
                        return;
                    }
                    else
                        VndaHelper.TratarErro(ex.Message);
                }
                catch
                {
                    VndaHelper.TratarErro(ex.Message);
                }
                VndaHelper.TratarErro(ex.Message);
            }
        }

        private string MontaJsonVariante(ProdutoVariante variante)
        {
            // Price uses PrecoPromocao when non-zero: Preco 100 with PrecoPromocao 80 sends 80,
            // with PrecoPromocao 0 sends 100. Stock is floored before Int(), so 7.9 becomes 7.
            VariantRequest request = new VariantRequest
            {
                sku = variante.Cod,
                name = variante.NomeProduto,
                weight = variante.Peso,
                width = variante.Largura,
                height = variante.Altura,
                length = variante.Comprimento,
                price = variante.PrecoPromocao == 0 ? variante.Preco : variante.PrecoPromocao,
                quantity = Math.Floor(variante.QuantidadeEstoque).Int(),
                barcode = variante.CodigoBarra
            };

            // Grade properties and the composed name apply only when DescricaoGrade is non-blank;
            // otherwise name stays NomeProduto.
            if (!string.IsNullOrWhiteSpace(variante.DescricaoGrade))
            {
                string name = string.Empty;
                if (!string.IsNullOrWhiteSpace(variante.Linha))
                {
                    request.property1 = variante.Linha;
                    // With DescricaoLinhaGrade "Cor" and Linha "Azul", name starts as "Cor: Azul".
                    name += $"{variante.DescricaoLinhaGrade}: {variante.Linha}";
                }

                if (!string.IsNullOrWhiteSpace(variante.Coluna))
                {
                    request.property2 = variante.Coluna;

                    // The separator appears only when a Linha part exists: adding "Tamanho: M"
                    // gives "Cor: Azul | Tamanho: M", or just "Tamanho: M" alone.
                    if (!string.IsNullOrWhiteSpace(name))
                        name = $"{name} | ";

                    name += $"{variante.DescricaoColunaGrade}: {variante.Coluna}";
                }

                // If neither Linha nor Coluna is set, the product name sent earlier is kept.
                if (!string.IsNullOrWhiteSpace(name))
                    request.name = name;
            }

            return JsonHelper.SerializeObject(request, NullValueHandling.Ignore);
        }

        private VariantResponse Post(string json)
        {
            // Nested under the parent product, so the variant is created for
            // _codProdutoIntegracao.
            string result = new Comunicacao(_eCommerceConfiguracao.WebService, $"/api/v2/products/{_codProdutoIntegracao}/variants")
            .asParameterHeader(_parameterHeader)
            .PostJsonAsync(json);

            return JsonHelper.DeserializeObject<VariantResponse>(result);
        }

        private void Patch(string sku, string json)
        {
            // Keyed by the sku passed in, which Atualizar takes from Cod.
            new Comunicacao(_eCommerceConfiguracao.WebService, $"/api/v2/variants/{sku}")
            .asParameterHeader(_parameterHeader)
            .PatchJsonAsync(json);
        }

        private void Delete(string id)
        {
            // Keyed by the variant's integration code under the parent product.
            new Comunicacao(_eCommerceConfiguracao.WebService, $"/api/v2/products/{_codProdutoIntegracao}/variants/{id}")
            .asParameterHeader(_parameterHeader)
            .DeleteAsync();
        }
    }
}
