/*
 * Drives ECommercesDelivery configured for AnotaMeuPedido against a recording ServidorLocal stub.
 * The tests check both what is posted and how the replies are mapped into the program's order and
 * product entities. Loja builds the shared configuration with the API key chave-1. The tests cover
 * the date-range order query, a status change, product saving under the ERP360 integration system,
 * and a refused query whose error must be rewritten as an explanation about the key.
 */
using System;
using Jalritor.Integracoes.ECommercesDelivery;
using Jalritor.Integracoes.ECommercesDelivery.Entidades;
using Jalritor.Util.UI.Mensagens.Exception;
using Xunit;

namespace Jalritor.Integracoes.Tests
{
    public class AnotaMeuPedidoTests
    {
        /// <summary>
        /// A one-order reply in the sucesso/erros/dados envelope. For this input the tests expect
        /// order 77 paid by Maquininha, an approved online payment, the card machine requested, no
        /// counter pickup and one item described as Pizza.
        /// </summary>
        private const string Pedido =
            "{\"sucesso\":true,\"erros\":[],\"dados\":[{\"id\":77,\"id_pessoa\":5,\"status\":1,\"status_str\":\"Aguardando\"," +
            "\"cli_nome\":\"Ana\",\"cli_fone\":\"11988887777\",\"data_compra\":\"05/03/2024 10:00:00\",\"data_compra_str\":\"05/03/2024\"," +
            "\"qtd_itens\":\"1\",\"total_itens\":30.0,\"total_pedido\":35.0,\"tipo_pagamento\":\"2\",\"tipo_pagamento_str\":\"Cartão na entrega\"," +
            "\"tipo_entrega\":\"1\",\"taxa_entrega\":5.0,\"pagseguro_status\":3,\"tipo_bandeira\":\"1\"," +
            "\"itens\":[{\"id\":1,\"id_pedido\":77,\"id_produto\":9,\"produto_cod_sinc\":\"9\",\"nome\":\"Pizza\",\"qtd\":1,\"preco_uni\":30.0,\"total_item\":30.0,\"opcionais\":[]}]}]}";

        private static ECommercesDelivery.ECommercesDelivery Loja(string url)
        {
            return new ECommercesDelivery.ECommercesDelivery(new ECommerceDeliveryConfiguracao
            {
                Tipo = TipoECommerce.AnotaMeuPedido,
                WebService = url,
                ChaveAPIAnotaMeuPedido = "chave-1"
            });
        }

        [Fact]
        public void RetornaPedidos_PostsThePeriodAndReadsTheOrders()
        {
            using (var servidor = new ServidorLocal(200, Pedido))
            {
                // Both ends of the period fall on the same day. Only the route and the key in the
                // body are checked, not how the dates are written.
                var filtros = new PedidoFiltros();
                filtros.Pesquisa.DataInicial = new DateTime(2024, 3, 5);
                filtros.Pesquisa.DataFinal = new DateTime(2024, 3, 5);

                var pedidos = Loja(servidor.Url).RetornaPedidos(filtros);

                var requisicao = servidor.Requisicoes[0];
                Assert.Equal("/consultarPedidosPorData", requisicao.Caminho);
                Assert.Contains("\"chave_api\":\"chave-1\"", requisicao.Corpo);
                var pedido = Assert.Single(pedidos);
                Assert.Equal("77", pedido.CodPedidoIntegracao);
                Assert.Equal(TipoPagamentoDelivery.Maquininha, pedido.FormasPagamento[0].TipoPagamento);
                Assert.True(pedido.FormasPagamento[0].PagamentoOnlineAprovado);
                Assert.True(pedido.LevarMaquinaCartao);
                Assert.False(pedido.RetirarBalcao);
                Assert.Equal("Pizza", pedido.Itens[0].Descricao);
            }
        }

        [Fact]
        public void AlterarStatusPedido_CounterPickup_IsSentAsDelivered()
        {
            using (var servidor = new ServidorLocal(200, "{\"sucesso\":true,\"erros\":[]}"))
            {
                // Concluido is the status requested, yet the body must carry Entregue's numeric
                // value. Both id_pedido and status are written as quoted strings.
                Loja(servidor.Url).AlterarStatusPedido(new PedidoStatus { CodPedidoIntegracao = "77", Status = (int)StatusPedido.Concluido });

                var requisicao = servidor.Requisicoes[0];
                Assert.Equal("/alterarStatusPedido", requisicao.Caminho);
                Assert.Contains("\"id_pedido\":\"77\",\"status\":\"" + (int)StatusPedido.Entregue + "\"", requisicao.Corpo);
            }
        }

        [Fact]
        public void IntegrarProduto_ERP360_KeepsTheCodeItWasSavedUnder()
        {
            // The stub saves the product under cod_sinc 1009 with its own id 3. With ERP360 as the
            // integration system, the returned product must still hold 1009, the
            // CodigoProdutoIntegracao it was sent with, and not the stub's id.
            using (var servidor = new ServidorLocal(200, "{\"sucesso\":true,\"erros\":[],\"dados\":[{\"id\":3,\"cod_sinc\":\"1009\"}]}"))
            {
                var loja = new ECommercesDelivery.ECommercesDelivery(new ECommerceDeliveryConfiguracao
                {
                    Tipo = TipoECommerce.AnotaMeuPedido,
                    WebService = servidor.Url,
                    ChaveAPIAnotaMeuPedido = "chave-1",
                    SistemaIntegracao = ECommercesConversorEntidades.Enumerados.SistemaIntegracao._ERP360
                });

                var produto = loja.IntegrarProduto(new Produto { CodProduto = 9, Descricao = "Pizza", CodigoProdutoIntegracao = "1009" });

                Assert.Equal("/salvarProduto", servidor.Requisicoes[0].Caminho);
                Assert.Contains("\"cod_sinc\":\"1009\"", servidor.Requisicoes[0].Corpo);
                Assert.Equal("1009", produto.CodigoProdutoIntegracao);
            }
        }

        [Fact]
        public void RetornaPedidos_WrongKey_IsExplained()
        {
            // sucesso false with this particular query error must be turned into a message about a
            // missing or wrong API key. Contains allows other text around that phrase.
            using (var servidor = new ServidorLocal(200, "{\"sucesso\":false,\"erros\":[\"Erro ao executa a consulta de pedidos\"]}"))
            {
                var filtros = new PedidoFiltros();
                filtros.Pesquisa.DataInicial = filtros.Pesquisa.DataFinal = DateTime.Today;

                var ex = Assert.Throws<RegraDeNegocioException>(() => Loja(servidor.Url).RetornaPedidos(filtros));

                Assert.Contains("Chave da api não localizada ou incorreta", ex.Message);
            }
        }
    }
}
