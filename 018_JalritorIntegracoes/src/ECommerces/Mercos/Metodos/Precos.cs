/*
 * Pushes a product's prices, one per price table, to Mercos in a single batch POST. Integrar sends
 * only when the product already has a Mercos id, isn't marked for deletion and has at least one
 * price. Atualizar builds the JSON array and posts it. Any error ends up as the product's
 * MensagemErro instead of propagating.
 */
using Jalritor.Integracoes.ECommerces.Entidades;
using Jalritor.Util.API.Entidades;
using Evvavex.Serialization.Json;
using Evvavex.Util;
using Newtonsoft.Json;
using System;
using System.Collections.Generic;

namespace Jalritor.Integracoes.ECommerces.Mercos.Metodos
{
    internal class Precos
    {
        private ECommerceConfiguracao _eCommerceConfiguracao;
        private List<ParameterHeader> _parameterHeader = new List<ParameterHeader>();

        public Precos(ECommerceConfiguracao eCommerceConfiguracao, List<ParameterHeader> parameterHeader)
        {
            _eCommerceConfiguracao = eCommerceConfiguracao;
            _parameterHeader = parameterHeader;
        }

        public Entidades.Produto Integrar(Entidades.Produto produto)
        {
            try
            {
                if (ConversorHelper.Int(produto.CodigoProdutoIntegracao) > 0 && !produto.Excluir && produto.Precos.Count > 0)
                    Atualizar(produto);
            }
            catch (Exception e)
            {
                produto.MensagemErro = e.Message;
            }
            return produto;
        }

        private void Atualizar(Entidades.Produto produto)
        {
            try
            {
                var json = MontaJsonPrecosProduto(produto);
                Post(json);
            }
            catch (System.Net.WebException ex)
            {
                MercosHelper.TratarErro(ex);
            }
            catch (Exception ex)
            {
                MercosHelper.TratarErro(ex.Message);
            }
        }

        private string MontaJsonPrecosProduto(Entidades.Produto produto)
        {
            var precoRequest = new List<Model.PrecoRequest>();
            var idProdutoMercos = ConversorHelper.Int(produto.CodigoProdutoIntegracao);
            // Each price becomes one array entry, all with the same produto_id. For example,
            // prices of 10.00 on table 3 and 12.50 on table 7 give two objects that differ only in
            // preco and tabela_id.
            foreach (ProdutoPreco produtoPreco in produto.Precos)
            {
                precoRequest.Add(new Model.PrecoRequest
                {
                    produto_id = idProdutoMercos,
                    preco = produtoPreco.Preco,
                    tabela_id = ConversorHelper.Int(produtoPreco.CodigoTabelaIntegracao)
                });
            }

            return JsonHelper.SerializeObject(precoRequest, NullValueHandling.Ignore);
        }

        private void Post(string json)
        {
            // The id header returned by Post is not used here; only success or an exception
            // matters.
            MercosHelper.Post(_eCommerceConfiguracao.WebService, "api/v1/produtos_tabela_preco_em_lote", _parameterHeader, json);
        }
    }
}
