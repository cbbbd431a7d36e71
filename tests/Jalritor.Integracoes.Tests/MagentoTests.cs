/*
 * Tests the Magento 2.0 SOAP path of ECommerces against ServidorLocal, which wraps each reply body
 * in a SOAP envelope. Each operation first logs in, then makes its call with the session id it got
 * back. The replies are therefore picked by a call counter: the first call gets the login reply
 * and every later one gets the operation's reply. SOAP faults are raised as Exception, carrying
 * the fault code and text.
 */
using System;
using System.Linq;
using Jalritor.Integracoes.ECommerces.Entidades;
using TipoECommerce = Jalritor.Integracoes.ECommercesDelivery.Entidades.TipoECommerce;
using Xunit;

namespace Jalritor.Integracoes.Tests
{
    public class MagentoTests
    {
        /// <summary>
        /// {0} is replaced by the body chosen for each call. The envelope declares the namespaces
        /// and prefixes that the replies use, including the SOAP encoding one for array types.
        /// </summary>
        private const string Envelope = "<SOAP-ENV:Envelope xmlns:SOAP-ENV=\"http://schemas.xmlsoap.org/soap/envelope/\" xmlns:ns1=\"urn:Magento\" xmlns:xsi=\"http://www.w3.org/2001/XMLSchema-instance\" xmlns:xsd=\"http://www.w3.org/2001/XMLSchema\" xmlns:SOAP-ENC=\"http://schemas.xmlsoap.org/soap/encoding/\"><SOAP-ENV:Body>{0}</SOAP-ENV:Body></SOAP-ENV:Envelope>";

        /// <summary>
        /// The session id sessao-9 must come back in the sessionId of the following call.
        /// </summary>
        private const string Login = "<ns1:loginResponse><loginReturn xsi:type=\"xsd:string\">sessao-9</loginReturn></ns1:loginResponse>";

        private const string Lista = "<ns1:catalogProductListResponse><storeView SOAP-ENC:arrayType=\"ns1:catalogProductEntity[1]\" xsi:type=\"ns1:catalogProductEntityArray\">" +
            "<item xsi:type=\"ns1:catalogProductEntity\"><product_id xsi:type=\"xsd:string\">15</product_id><sku xsi:type=\"xsd:string\">CAM-01</sku><name xsi:type=\"xsd:string\">Camisa</name></item>" +
            "</storeView></ns1:catalogProductListResponse>";

        [Fact]
        public void RetornaProdutos_LogsInThenListsByNameAndReadsTheProducts()
        {
            int chamadas = 0;
            // chamadas++ == 0 is true only for the first request, the login; every later request
            // gets the product list.
            using (var servidor = new ServidorLocal((metodo, caminho) => Tuple.Create(200, string.Format(Envelope, chamadas++ == 0 ? Login : Lista))))
            {
                // The server answers on any path, so the api/v2_soap suffix does not change the
                // replies.
                var loja = new ECommerces.ECommerces(new ECommerceConfiguracao { Tipo = TipoECommerce.Magento_2_0, WebService = servidor.Url + "api/v2_soap", LoginMagento = "api", SenhaMagento = "chave" });

                var retorno = loja.RetornaProdutos(new ProdutoIntegradoFiltros { Nome = "camisa" });

                Assert.Contains(">api</username>", servidor.Requisicoes[0].Corpo);
                Assert.Contains(">chave</apiKey>", servidor.Requisicoes[0].Corpo);
                var lista = servidor.Requisicoes[1].Corpo;
                Assert.Contains(">sessao-9</sessionId>", lista);
                // A name filter becomes a like condition, sent in complex_filter, with the value
                // wrapped in percent signs: camisa becomes %camisa%.
                Assert.Contains("<complex_filter><item><key>name</key><value><key>like</key><value>%camisa%</value></value></item></complex_filter>", lista);
                var produto = Assert.Single(retorno.ListaProdutosIntegrados);
                Assert.Equal("15", produto.CodigoProdutoIntegracao);
                Assert.Equal("CAM-01", produto.SKU);
                Assert.Equal("Camisa", produto.Produto);
            }
        }

        [Fact]
        public void RetornaProdutos_Fault_ThrowsItsCodeAndText()
        {
            var falha = "<SOAP-ENV:Fault><faultcode>2</faultcode><faultstring>Access denied.</faultstring></SOAP-ENV:Fault>";
            // Every request gets the fault, so the fault is raised by the login call itself.
            using (var servidor = new ServidorLocal(200, string.Format(Envelope, falha)))
            {
                var loja = new ECommerces.ECommerces(new ECommerceConfiguracao { Tipo = TipoECommerce.Magento_2_0, WebService = servidor.Url, LoginMagento = "api", SenhaMagento = "errada" });

                var ex = Assert.Throws<Exception>(() => loja.RetornaProdutos(new ProdutoIntegradoFiltros()));

                // The message reads Erro, then the fault code in brackets, a dash and the fault
                // text.
                Assert.Equal("Erro [2] - Access denied.", ex.Message);
            }
        }

        [Fact]
        public void RetornaPedido_TheOrderCodeIsSentAsTyped()
        {
            var falha = "<SOAP-ENV:Fault><faultcode>100</faultcode><faultstring>Requested order not exists.</faultstring></SOAP-ENV:Fault>";
            int chamadas = 0;
            using (var servidor = new ServidorLocal((metodo, caminho) => Tuple.Create(200, string.Format(Envelope, chamadas++ == 0 ? Login : falha))))
            {
                var loja = new ECommerces.ECommerces(new ECommerceConfiguracao { Tipo = TipoECommerce.Magento_2_0, WebService = servidor.Url, LoginMagento = "api", SenhaMagento = "chave" });

                // The order call is answered with a fault, so RetornaPedido throws; its request
                // body is still checked after that.
                Assert.Throws<Exception>(() => loja.RetornaPedido(new PedidoFiltros { CodigoPedido = "000000045-1" }, ""));

                // The code keeps its leading zeros and its -1 suffix, exactly as typed.
                Assert.Contains(">000000045-1</orderIncrementId>", servidor.Requisicoes[1].Corpo);
            }
        }

        [Fact]
        public void RetornaPedidos_AListOfAThousandOrdersIsRead()
        {
            var pedido = "<item xsi:type=\"ns1:salesOrderListEntity\"><increment_id xsi:type=\"xsd:string\">100000001</increment_id><created_at xsi:type=\"xsd:string\">2025-06-14 10:00:00</created_at>" +
                "<grand_total xsi:type=\"xsd:string\">10.00</grand_total><billing_name xsi:type=\"xsd:string\">Maria</billing_name></item>";
            // The arrayType declares 1000 items, and 1000 copies of the same order follow.
            var lista = "<ns1:salesOrderListResponse><result SOAP-ENC:arrayType=\"ns1:salesOrderListEntity[1000]\" xsi:type=\"ns1:salesOrderListEntityArray\">" +
                string.Concat(Enumerable.Repeat(pedido, 1000)) + "</result></ns1:salesOrderListResponse>";
            int chamadas = 0;
            using (var servidor = new ServidorLocal((metodo, caminho) => Tuple.Create(200, string.Format(Envelope, chamadas++ == 0 ? Login : lista))))
            {
                var loja = new ECommerces.ECommerces(new ECommerceConfiguracao { Tipo = TipoECommerce.Magento_2_0, WebService = servidor.Url, LoginMagento = "api", SenhaMagento = "chave" });

                var retorno = loja.RetornaPedidos(new PedidoFiltros());

                Assert.Equal(1000, retorno.ListaPedidos.Count);
                // Index 999 is the last order, so the whole list was read.
                Assert.Equal("Maria", retorno.ListaPedidos[999].CompradorNome);
            }
        }
    }
}
