/*
 * Sends one product to the store's REST API as a create, update or delete, chosen from its
 * integration code and delete flag, and writes the outcome back onto the same Produto object.
 * Integrar dispatches to Cadastrar, Atualizar or Deletar. Cadastrar and Atualizar build the JSON
 * with MontaJsonProduto, and the three of them call Post, Patch or Delete against
 * /api/v2/products. Failures become exceptions through VndaHelper.TratarErro and end up in
 * MensagemErro, except TokenException, which propagates. On request, variants are sent through
 * Variante before the product update.
 */
using Jalritor.Integracoes.ECommerces.Entidades;
using Jalritor.Integracoes.ECommerces.Excecao;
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
    internal class Produto
    {
        private ECommerceConfiguracao _eCommerceConfiguracao;
        /// <summary>
        /// Replaced by the constructor argument and attached to every request through
        /// asParameterHeader.
        /// </summary>
        private ParameterHeader _parameterHeader = new ParameterHeader();

        public Produto(ECommerceConfiguracao eCommerceConfiguracao, ParameterHeader parameterHeader)
        {
            _eCommerceConfiguracao = eCommerceConfiguracao;

            _parameterHeader = parameterHeader;
        }

        public Produtos Integrar(Produtos produto, bool gravarVarianteAtualizacaoProduto = false)
        {
            try
            {
                // A code of 0 without Excluir creates, a code above 0 without Excluir updates, and
                // any product flagged Excluir is deleted whatever its code; a negative code
                // without Excluir matches no branch and the product returns untouched.
                if (produto.CodigoProdutoIntegracao.Int() == 0 && !produto.Excluir)
                    Cadastrar(produto);
                else if (produto.CodigoProdutoIntegracao.Int() > 0 && !produto.Excluir)
                {

                    // Variants go first, under the product's existing integration code; their
                    // errors stay on each variant and do not stop the product update.
                    if (gravarVarianteAtualizacaoProduto)
                        produto = new Variante(_eCommerceConfiguracao, _parameterHeader, produto.CodigoProdutoIntegracao).Integrar(produto);

                    Atualizar(produto);
                }
                else if (produto.Excluir)
                    Deletar(produto);
            }
            catch (TokenException ex)
            {
                // Token failures escape to the caller wrapped in a new TokenException; every other
                // error is only recorded on the product below.
                throw new TokenException(ex.Message, ex);
            }
            catch (Exception ex)
            {
                // The product is still returned, so callers tell success from failure by
                // MensagemErro.
                produto.MensagemErro = ex.Message;
            }

            return produto;
        }

        private void Cadastrar(Produtos produto)
        {
            try
            {
                string json = MontaJsonProduto(produto);
                ProductResponse response = Post(json);

                // The id from the POST response becomes the integration code, so the next Integrar
                // call on this product takes the update branch.
                produto.CodigoProdutoIntegracao = response.id.ToString();
            }
            catch (WebException webException)
            {
                // TratarErro reads the HTTP error body and throws its message, which Integrar
                // stores in MensagemErro.
                VndaHelper.TratarErro(webException);
            }
            catch (Exception ex)
            {
                VndaHelper.TratarErro(ex.Message);
            }
        }

        private void Atualizar(Produtos produto)
        {
            try
            {
                string json = MontaJsonProduto(produto);
                Patch(produto.CodigoProdutoIntegracao, json);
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

        private void Deletar(Produtos produto)
        {
            try
            {
                Delete(produto.CodigoProdutoIntegracao);

                // The cleared code plus the "EXCLUIR" marker in MensagemErro is how a successful
                // delete is reported back.
                produto.CodigoProdutoIntegracao = string.Empty;
                produto.MensagemErro = "EXCLUIR";
            }
            catch (WebException webException)
            {
                VndaHelper.TratarErro(webException);
            }
            catch (Exception ex)
            {
                try
                {
                    // A message that parses as an error body saying "not found" counts as deleted,
                    // since the product is already gone remotely; the integration code is kept in
                    // that case. A null error field, another error or unparsable text falls
                    // through to TratarErro.
                    Error error = JsonHelper.DeserializeObject<Error>(ex.Message);

                    if (error.error.Equals("not found"))
                    {
                        produto.MensagemErro = "EXCLUIR";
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

        private string MontaJsonProduto(Produtos produto)
        {
            ProductRequest json = new ProductRequest();

            // Description is sent only when the configuration allows it and the text is non-blank;
            // the text passes through RetirarTagHtml first.
            if (_eCommerceConfiguracao.EnviarTextoProduto && !string.IsNullOrWhiteSpace(produto.Texto))
                json.description = produto.Texto.RetirarTagHtml();

            // With EnviarReferenciaProduto on and Referencia "ABC-1", reference is "ABC-1"; with
            // the flag off or a blank Referencia, Cod 42 gives "42".
            json.reference = !string.IsNullOrWhiteSpace(produto.Referencia) && _eCommerceConfiguracao.EnviarReferenciaProduto ? produto.Referencia : produto.Cod.ToString();
            json.active = produto.Ativo;
            json.name = produto.Nome;

            // NullValueHandling.Ignore leaves an unset description out of the JSON.
            return JsonHelper.SerializeObject(json, NullValueHandling.Ignore);
        }

        private ProductResponse Post(string json)
        {
            string result = new Comunicacao(_eCommerceConfiguracao.WebService, "/api/v2/products")
            .asParameterHeader(_parameterHeader)
            .PostJsonAsync(json);

            // The response text is parsed into ProductResponse, whose id Cadastrar keeps.
            return JsonHelper.DeserializeObject<ProductResponse>(result);
        }

        private void Patch(string id, string json)
        {
            // Addressed by the remote integration code; the response body is not read.
            new Comunicacao(_eCommerceConfiguracao.WebService, $"/api/v2/products/{id}")
            .asParameterHeader(_parameterHeader)
            .PatchJsonAsync(json);
        }

        private void Delete(string id)
        {
            new Comunicacao(_eCommerceConfiguracao.WebService, $"/api/v2/products/{id}")
            .asParameterHeader(_parameterHeader)
            .DeleteAsync();
        }
    }
}
