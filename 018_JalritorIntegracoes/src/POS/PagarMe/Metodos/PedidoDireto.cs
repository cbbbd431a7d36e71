/*
 * Creates, lists and closes Pagar.me orders through the core v5 REST API for a POS terminal
 * identified by its serial number. Every request authenticates with HTTP Basic, using the private
 * key as the user name and an empty password. Criar posts an open order (closed is false) aimed at
 * one device. CancelaPedidosPendentes lists pending orders and calls FecharPedido for each one by
 * overwriting OrderId on the shared parameters. After it runs, the caller's object holds the id of
 * the last pending order found.
 */
using Evvavex.Serialization.Json;
using Evvavex.Util;
using Newtonsoft.Json;
using Jalritor.Integracoes.POS.Entidades;
using Jalritor.Integracoes.POS.PagarMe.Model;
using Jalritor.Util.API;
using Jalritor.Util.API.Entidades;
using Jalritor.Util.UI.Mensagens.Exception;
using System;
using System.Collections.Generic;
using System.Text;


namespace Jalritor.Integracoes.POS.Pagarme.Metodos
{
    public class PedidoDireto
    {
        /// <summary>
        /// The caller's object itself is kept, not a copy, so CancelaPedidosPendentes changes the
        /// caller's OrderId.
        /// </summary>
        private ParametrosSolicitarPagamento _parametros;

        private readonly string _baseUrl = "https://api.pagar.me/core/v5/";

        public PedidoDireto(ParametrosSolicitarPagamento parametros)
        {
            _parametros = parametros;
        }

        public string Criar()
        {
            try
            {
                // The Basic credential is the ASCII bytes of the private key followed by ":",
                // Base64-encoded. The extra ServiceRefererName header is sent only on order
                // creation.
                var result = new Comunicacao(_baseUrl, "orders/", "")
                    .asAuthenticationHeaderBasic((Convert.ToBase64String(Encoding.ASCII.GetBytes(_parametros.PrivateKey + ":"))))
                    .asParameterHeader(new ParameterHeader { Name = "ServiceRefererName", Value = "SERVICE_REFERER_NAME_PLACEHOLDER" })
                    .PostJsonAsync(MontaJson(), null);
                return result;
            }
            catch (Exception ex)
            {
                // Any failure is rethrown as a RegraDeNegocioException that carries only the
                // message.
                throw new RegraDeNegocioException(ex.Message);
            }
        }

        public void CancelaPedidosPendentes()
        {
            // Only the first page of at most 10 pending orders is requested. This method has no
            // try/catch, so request or parsing errors reach the caller unchanged.
            var result = new Comunicacao(_baseUrl, "orders?status=pending&page=1&size=10", "")
                .asAuthenticationHeaderBasic((Convert.ToBase64String(Encoding.ASCII.GetBytes(_parametros.PrivateKey + ":"))))
                .GetAsync();
            var pendingOrders = JsonHelper.DeserializeObject<PendingOrders>(result);
            foreach (var data in pendingOrders.Data)
            {
                // FecharPedido builds its URL from _parametros.OrderId, so the id must be written
                // here before each call.
                _parametros.OrderId = data.id;
                FecharPedido("canceled");
            }
        }

        /// <summary>
        /// Sends a PATCH to orders/{OrderId}/closed with the given status in the body and returns
        /// the raw response text. OrderId must be set beforehand.
        /// </summary>
        public string FecharPedido(string status)
        {
            try
            {
                CloseOrderRequest closeOrderRequest = new CloseOrderRequest()
                {
                    status = status
                };
                var result = new Comunicacao(_baseUrl, "orders/" + _parametros.OrderId + "/closed", "")
                    .asAuthenticationHeaderBasic((Convert.ToBase64String(Encoding.ASCII.GetBytes(_parametros.PrivateKey + ":"))))
                    .PatchJsonAsync(JsonHelper.SerializeObject(closeOrderRequest), null);
                return result;
            }
            catch (Exception ex)
            {
                throw new RegraDeNegocioException(ex.Message);
            }
        }

        private string MontaJson()
        {
            var displayName = "Terminal 1";

            // A TipoCartao of 0 maps to "credit". Any other value, including 2, maps to "debit".
            var creditType = _parametros.TipoCartao == 0 ? "credit" : "debit";

            var listaItens = new List<OrderItem>();
            // Converts the amount to integer cents by formatting it with two decimals and '.' and
            // then removing the dot. For example, 12.5 becomes "12.50", then "1250", then 1250.
            var valorPagamento = ConversorHelper.Int(FormatHelper.ValorDecimalToString(_parametros.ValorPagamento, 2, '.').Replace(".", ""));
            // The whole amount goes into a single line item with quantity "1".
            listaItens.Add(new OrderItem(valorPagamento, "Produto Teste", "1"));

            // The PoiPaymentSettings constructor already sets visible and print_order_receipt. The
            // initializer keeps those values and replaces the device list with one holding only
            // NumeroSerial.
            var directOrderReq = new DirectOrderRequest(displayName)
            {
                customer = new Customer("Cliente Teste", "cliente@loja.example"),
                items = listaItens,
                closed = false,
                poi_payment_settings = new PoiPaymentSettings(creditType, _parametros.Parcelas)
                {
                    devices_serial_number = new List<string> { _parametros.NumeroSerial },
                    print_order_receipt = "false",
                    visible = "true"
                }
            };
            var json = JsonHelper.SerializeObject(directOrderReq);
            return json;
        }
    }
}
