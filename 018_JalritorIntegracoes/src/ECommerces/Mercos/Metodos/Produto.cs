/*
 * Sends an ERP product to the Mercos "api/v1/produtos" endpoint and writes the outcome back onto
 * the same product object. Integrar picks create, update or delete from the product's integration
 * code and its Excluir flag. All three paths build the request body with MontaJsonProduto and send
 * it through MercosHelper. Any exception that escapes them is caught in Integrar, and its message
 * goes into MensagemErro instead of being rethrown. The configuration and headers given to the
 * constructor are shared by every request.
 */
using Evvavex.Serialization.Json;
using Evvavex.Util;
using Newtonsoft.Json;
using Jalritor.Integracoes.ECommerces.Entidades;
using Jalritor.Integracoes.ECommerces.Mercos.Model;
using Jalritor.Util.API.Entidades;
using System;
using System.Collections.Generic;
using System.Linq;
using System.Net;


namespace Jalritor.Integracoes.ECommerces.Mercos.Metodos
{
    internal class Produto
    {
        /// <summary>
        /// Supplies the WebService base address and the Enviar* flags that decide which optional
        /// fields MontaJsonProduto sends.
        /// </summary>
        private ECommerceConfiguracao _eCommerceConfiguracao = null;
        /// <summary>
        /// Headers passed unchanged to every POST and PUT; the constructor's list replaces this
        /// initial empty one.
        /// </summary>
        private List<ParameterHeader> _parameterHeader = new List<ParameterHeader>();

        public Produto(ECommerceConfiguracao eCommerceConfiguracao, List<ParameterHeader> parameterHeader)
        {
            _eCommerceConfiguracao = eCommerceConfiguracao;
            _parameterHeader = parameterHeader;
        }

        /// <summary>
        /// Excluir takes priority: any product marked for deletion goes to Deletar. Otherwise a
        /// code converting to 0 means create and one above 0 means update. A negative code without
        /// Excluir matches no branch and returns the product unchanged.
        /// </summary>
        public Entidades.Produto Integrar(Entidades.Produto produto)
        {
            try
            {
                if (ConversorHelper.Int(produto.CodigoProdutoIntegracao) == 0 && !produto.Excluir)
                    Cadastrar(produto);
                else if (ConversorHelper.Int(produto.CodigoProdutoIntegracao) > 0 && !produto.Excluir)
                    Atualizar(produto);
                else if (produto.Excluir)
                    Deletar(produto);
            }
            catch (Exception ex)
            {
                produto.MensagemErro = ex.Message;
            }

            return produto;
        }

        /// <summary>
        /// On success the id returned by the POST becomes CodigoProdutoIntegracao, so the next
        /// Integrar call routes this product to Atualizar.
        /// </summary>
        private void Cadastrar(Entidades.Produto produto)
        {
            try
            {
                string json = MontaJsonProduto(produto);

                string id = Post(json);

                produto.CodigoProdutoIntegracao = id;
            }
            catch (WebException webEx)
            {
                MercosHelper.TratarErro(webEx);
            }
            catch (Exception ex)
            {
                MercosHelper.TratarErro(ex.Message);
            }
        }

        private void Atualizar(Entidades.Produto produto)
        {
            try
            {
                string json = MontaJsonProduto(produto);

                Put(produto.CodigoProdutoIntegracao, json);
            }
            catch (WebException webEx)
            {
                MercosHelper.TratarErro(webEx);
            }
            catch (Exception ex)
            {
                MercosHelper.TratarErro(ex.Message);
            }
        }

        /// <summary>
        /// Deletion is a PUT of the full body, where excluido is true because Excluir is set, not
        /// an HTTP DELETE. Success clears the integration code and sets MensagemErro to "EXCLUIR"
        /// as a marker for the caller.
        /// </summary>
        private void Deletar(Entidades.Produto produto)
        {
            try
            {
                string json = MontaJsonProduto(produto);

                Put(produto.CodigoProdutoIntegracao, json);

                produto.CodigoProdutoIntegracao = string.Empty;

                produto.MensagemErro = "EXCLUIR";
            }
            catch (WebException webEx)
            {
                MercosHelper.TratarErro(webEx);
            }
            catch (Exception ex)
            {

                // Only non-WebException errors reach this point. The message is parsed as a Mercos
                // Erro; if parsing throws, the inner catch falls back to TratarErro.
                try
                {
                    Erro erro = JsonHelper.DeserializeObject<Erro>(ex.Message);

                    // A "Produto <code> não encontrado" message is treated as already deleted and
                    // marked "EXCLUIR", but here CodigoProdutoIntegracao is left as it was.
                    if (erro != null && erro.mensagem.ToString().Contains("Produto " + produto.CodigoProdutoIntegracao + " não encontrado"))
                    {
                        produto.MensagemErro = "EXCLUIR";

                        return;
                    }

                    MercosHelper.TratarErro(ex.Message);
                }
                catch
                {
                    MercosHelper.TratarErro(ex.Message);
                }
            }
        }

        private string MontaJsonProduto(Entidades.Produto produto)
        {
            // codigo is Referencia only when the configuration enables it and Referencia is not
            // blank. For example, Referencia "ABC-1" with the flag on sends "ABC-1"; a blank
            // Referencia sends Cod as text. A null unit is sent as an empty string instead of
            // being left out.
            ProdutoRequest produtoRequest = new ProdutoRequest
            {
                nome = produto.Nome,
                codigo = (!string.IsNullOrWhiteSpace(produto.Referencia) &&
                _eCommerceConfiguracao.EnviarReferenciaProduto) ? produto.Referencia : produto.Cod.ToString(),
                ativo = produto.Ativo,
                codigo_ncm = produto.NCM,
                excluido = produto.Excluir,
                preco_tabela = produto.Preco,
                unidade = produto.SiglaUnidadeMedida ?? "",
            };

            // categoria_id is set only when a category code is present, so a blank code leaves it
            // null and out of the JSON.
            if (!string.IsNullOrWhiteSpace(produto.CodigoCategoriasIntegracao))
                produtoRequest.categoria_id = ConversorHelper.Int(produto.CodigoCategoriasIntegracao);

            // Each configuration flag adds its fields only when enabled; fields left unset stay
            // null and are not serialized.
            if (_eCommerceConfiguracao.EnviarDimensoesProduto)
            {
                produtoRequest.altura = produto.Altura;
                produtoRequest.comprimento = produto.Comprimento;
                produtoRequest.largura = produto.Largura;
            }

            if (_eCommerceConfiguracao.EnviarEstoqueProduto)
                produtoRequest.saldo_estoque = produto.QuantidadeEstoque;

            if (_eCommerceConfiguracao.EnviarPesoProduto)
                produtoRequest.peso_bruto = produto.Peso;

            // A null Texto becomes an empty string before being passed to RetirarTagHtml.
            if (_eCommerceConfiguracao.EnviarTextoProduto)
                produtoRequest.observacoes = TextoHelper.RetirarTagHtml(produto.Texto ?? "");



            // NullValueHandling.Ignore drops null properties, so fields that were never set are
            // omitted rather than sent as null.
            string json = JsonHelper.SerializeObject(produtoRequest, NullValueHandling.Ignore);

            return json;
        }

        private string Post(string json)
        {
            return MercosHelper.Post(_eCommerceConfiguracao.WebService, "api/v1/produtos", _parameterHeader, json, null);
        }

        private void Put(string id, string json)
        {
            // The integration id is appended to the URL path, for example "api/v1/produtos/123".
            MercosHelper.Put(_eCommerceConfiguracao.WebService, "api/v1/produtos/" + id, _parameterHeader, json, null);
        }
    }
}
