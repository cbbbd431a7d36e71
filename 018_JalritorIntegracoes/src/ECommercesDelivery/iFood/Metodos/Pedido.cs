/*
 * Turns iFood order events into the system's order entities and sends order status changes back to
 * iFood. RetornaPedidos goes through each event in the filter, maps the event's status code,
 * fetches that order's details over HTTP and builds a Pedido holding customer, address, payments,
 * change, discounts, items and options. AlterarStatusPedido turns an internal numeric status into
 * an order endpoint suffix and posts to it. Both requests use the base address and bearer token
 * from the configuration given to the constructor, which is the only state the class keeps. Errors
 * caught in either public method are passed to iFoodHelper.TrataErro.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Net;
using Jalritor.Integracoes.ECommercesDelivery.Entidades;
using Jalritor.Integracoes.ECommercesDelivery.iFood.Model;
using Jalritor.Util.API;
using Jalritor.Util.API.Exceptions;
using Jalritor.Util.UI.Mensagens.Exception;
using Evvavex.Serialization.Json;
using Evvavex.Util;
using Newtonsoft.Json;
using System.Net.Http.Headers;

namespace Jalritor.Integracoes.ECommercesDelivery.iFood.Metodos
{
    internal class Pedido
    {
        /// <summary>
        /// Read by every request for the web service base address and the iFood access token; it is
        /// set only in the constructor.
        /// </summary>
        private ECommerceDeliveryConfiguracao _configuracao;
        public Pedido(ECommerceDeliveryConfiguracao configuracao)
        {
            _configuracao = configuracao;
        }
        /// <summary>
        /// When EventosPesquisarDados is null or empty, no request is made and an empty list is
        /// returned. If an error reaches the outer catch blocks and TrataErro returns normally, the
        /// orders added before the failure are still returned.
        /// </summary>
        public List<Entidades.Pedido> RetornaPedidos(PedidoFiltros filtros)
        {
            List<Entidades.Pedido> pedidos = new List<Entidades.Pedido>();
            try
            {
                if (filtros.EventosPesquisarDados != null && filtros.EventosPesquisarDados.Count > 0)
                {
                    // These working variables are declared once and reset at the top of each
                    // iteration, so payments, change, address or schedule from one order cannot
                    // carry into the next.
                    OrdersResponse pedidoResponse = null;
                    OrderStatus pedidoStatus = null;
                    List<PedidoFormaPagamento> pedidoFormasPagamento = null;
                    PedidoClienteEndereco pedidoClienteEndereco = new PedidoClienteEndereco();
                    decimal valorTotalTroco = 0m;
                    decimal troco = 0m;
                    string bandeiraCartaoDescricao = string.Empty;
                    DateTime dataAgendamentoInicio = DateTime.MinValue;
                    DateTime dataAgendamentoFim = DateTime.MinValue;

                    foreach (var id in filtros.EventosPesquisarDados)
                    {
                        pedidoResponse = new OrdersResponse();
                        pedidoStatus = new OrderStatus();
                        pedidoFormasPagamento = new List<PedidoFormaPagamento>();
                        valorTotalTroco = 0;
                        troco = 0;
                        pedidoClienteEndereco = new PedidoClienteEndereco();
                        dataAgendamentoInicio = DateTime.MinValue;
                        dataAgendamentoFim = DateTime.MinValue;


                        // The status comes from the event record, not from the order details, so
                        // it is set even when the details request fails. A null Status throws at
                        // ToUpper and ends the whole run through the outer catch.
                        pedidoStatus = RetornaStatusPedido(id.Status);

                        try
                        {
                            // A failure here is caught per event, so one bad order does not stop
                            // the others from being processed.
                            pedidoResponse = GetOrderDetails(id.IdPedido);
                        }
                        catch (Exception ex)
                        {
                            // Only when the message contains both not-found phrases is a stub
                            // order added, holding just the event id, the order code and
                            // ExcluirEventoPedido set to true. Any other error adds nothing for
                            // this event.
                            if (!string.IsNullOrWhiteSpace(ex.Message)
                                && ex.Message.Contains("OrderNotFound")
                                && ex.Message.Contains("The requested order does not seem to exist"))
                            {
                                pedidos.Add(new Entidades.Pedido()
                                {
                                    IdEvento = id.IdEvento,
                                    CodPedidoIntegracao = id.IdPedido,
                                    ExcluirEventoPedido = true,
                                });
                            }

                            // The fresh response has no id, so the check below skips mapping for
                            // this event.
                            pedidoResponse = new OrdersResponse();
                        }

                        // Orders are mapped only when the details response carries a non-blank id.
                        if (!string.IsNullOrWhiteSpace(pedidoResponse.id))
                        {
                            #region Pagamentos
                            // The description is the method plus the card brand, or failing that
                            // the wallet name. For example, method "CREDIT" with card brand "VISA"
                            // gives "CREDIT - VISA", and a method with neither card nor wallet
                            // gives the method alone.
                            foreach (var item in pedidoResponse.payments.methods)
                            {
                                pedidoFormasPagamento.Add
                                    (
                                        new PedidoFormaPagamento
                                        {
                                            TipoPagamento = RetornaTipoPagamentoDelivery(item.type, item.method),
                                            Descricao = $"{item.method}{(item.card != null ? " - " + item.card.brand : (item.wallet != null ? " - " + item.wallet.name : string.Empty))}",
                                            PagamentoOnlineAprovado = item.prepaid
                                        }
                                    );

                                if (item.cash != null)
                                {
                                    // changeFor is the amount the customer will hand over. Troco
                                    // receives that whole amount, not the difference, and only
                                    // when it is larger than the payment value. For example, value
                                    // 42 and changeFor 50 gives troco 50, while changeFor 42
                                    // leaves troco at 0. With several cash payments, the last one
                                    // that qualifies wins.
                                    valorTotalTroco = ConversorHelper.Decimal(item.cash.changeFor);
                                    if ((valorTotalTroco - ConversorHelper.Decimal(item.value)> 0)) troco = valorTotalTroco;
                                }
                            }
                            #endregion

                            #region Cliente - Endereço
                            // Orders with no delivery block, such as pickup, keep the empty
                            // address created at the top of the loop.
                            if (pedidoResponse.delivery != null)
                            {
                                pedidoClienteEndereco = new PedidoClienteEndereco
                                {
                                    EnderecoLogradouro = pedidoResponse.delivery.deliveryAddress.streetName,
                                    EnderecoNumero = pedidoResponse.delivery.deliveryAddress.streetNumber,
                                    EnderecoComplemento = pedidoResponse.delivery.deliveryAddress.complement,
                                    Bairro = pedidoResponse.delivery.deliveryAddress.neighborhood,
                                    Cep = pedidoResponse.delivery.deliveryAddress.postalCode,
                                    PontoReferencia = pedidoResponse.delivery.deliveryAddress.reference
                                };
                            }
                            #endregion

                            #region Agenda
                            if (pedidoResponse.schedule != null)
                            {
                                // The last character of each schedule string is dropped before
                                // parsing, and the parsed time is moved back a fixed three hours.
                                // For example, a time that parses as 15:00 is stored as 12:00. The
                                // purchase date below is parsed without this shift.
                                dataAgendamentoInicio = ConversorHelper.Date(pedidoResponse.schedule.deliveryDateTimeStart.Substring(0, pedidoResponse.schedule.deliveryDateTimeStart.Length - 1)).AddHours(-3);
                                dataAgendamentoFim = ConversorHelper.Date(pedidoResponse.schedule.deliveryDateTimeEnd.Substring(0, pedidoResponse.schedule.deliveryDateTimeEnd.Length - 1)).AddHours(-3);
                            }
                            #endregion

                            #region Pedido
                            // RetirarBalcao is true for order types TAKEOUT or INDOOR.
                            // LevarMaquinaCartao is true when any payment mapped to Maquininha,
                            // and BandeiraCartaoDescricao joins those payments' descriptions with
                            // ", ". An item's discount is the first benefit whose targetId equals
                            // the item's index as text. That value is divided by quantity for the
                            // unit figure, so a benefit of 6 on quantity 3 gives 2. Each option's
                            // TipoOpcional is the first character of its externalCode, read as an
                            // integer.
                            pedidos.Add(new Entidades.Pedido
                            {
                                IdEvento = id.IdEvento,
                                CodPedidoIntegracao = pedidoResponse.id,
                                NumeroPedido = pedidoResponse.displayId,
                                Status = pedidoStatus.Status,
                                StatusDescricao = pedidoStatus.StatusDescription,
                                DataCompra = ConversorHelper.Date(pedidoResponse.createdAt),
                                DataCompraFormatado = ConversorHelper.Date(pedidoResponse.createdAt),

                                DataAgendamentoInicio = dataAgendamentoInicio,
                                DataAgendamentoFim = dataAgendamentoFim,

                                #region Cliente - Endereço
                                Cliente = new PedidoCliente
                                {
                                    Cod = ConversorHelper.Int(pedidoResponse.customer.id),
                                    Nome = pedidoResponse.customer.name,
                                    Telefone = pedidoResponse.customer.phone != null ? pedidoResponse.customer.phone.number + " ID:  " + pedidoResponse.customer.phone.localizer : string.Empty,
                                    CPFCNPJ = pedidoResponse.customer.documentNumber != null ? TextoHelper.SomenteNumeros(pedidoResponse.customer.documentNumber) : string.Empty,
                                    Email = string.Empty,
                                    Endereco = pedidoClienteEndereco
                                },
                                #endregion

                                #region Formas de Pagamento
                                FormasPagamento = pedidoFormasPagamento,
                                #endregion

                                #region Entrega - Retirada/Balcão
                                RetirarBalcao = !string.IsNullOrEmpty(pedidoResponse.orderType) ? (pedidoResponse.orderType.Equals("TAKEOUT", StringComparison.OrdinalIgnoreCase) || pedidoResponse.orderType.Equals("INDOOR", StringComparison.OrdinalIgnoreCase)) : false,
                                #endregion

                                #region Agendamento Pedido
                                Agendamento = !string.IsNullOrEmpty(pedidoResponse.orderTiming) ? pedidoResponse.orderTiming.Equals("SCHEDULED", StringComparison.OrdinalIgnoreCase) : false,
                                #endregion

                                #region Mesa Consumo
                                MesaConsumo = !string.IsNullOrWhiteSpace(pedidoResponse.indoor?.table) ? pedidoResponse.indoor.table : string.Empty,
                                #endregion

                                #region - Levar Maquina de Cartao
                                LevarMaquinaCartao = pedidoFormasPagamento.Where(x => x.TipoPagamento == TipoPagamentoDelivery.Maquininha).Count() > 0 ? true : false,
                                #endregion

                                #region - Troco
                                Troco = troco,
                                BandeiraCartaoDescricao = string.Join(", ", pedidoFormasPagamento.Where(x => x.TipoPagamento == TipoPagamentoDelivery.Maquininha).Select(x => x.Descricao)),
                                #endregion

                                #region Resumo
                                QuantidadeItens = ConversorHelper.Decimal(pedidoResponse.items.Count),                                  // Quantidade de itens do pedido
                                TotalItens = pedidoResponse.total.subTotal,                                                             // Valor total dos itens
                                TotalPedido = pedidoResponse.total.orderAmount,                                                         // Valor total do pedido
                                TaxaEntrega = pedidoResponse.total.deliveryFee,                                                         // Valor da taxa de entrega
                                #endregion


                                Descontos = pedidoResponse.benefits?.Select(ben => new PedidoDescontos
                                {
                                    Valor = ben.value,
                                    InformacoesSubsidioDescontos = ben.sponsorshipValues.Select(subs => new InformacoesSubsidioDesconto
                                    {
                                        Nome = subs.name,
                                        Valor = subs.value
                                    }).ToList()
                                }).ToList(),

                                #region Itens
                Itens = pedidoResponse.items.Select(itemPed => new PedidoItens
                {
                    IdItem = itemPed.id,
                    CodPedido = ConversorHelper.Int(pedidoResponse.id),
                    CodProduto = itemPed.id,
                    CodProdutoIntegracao = itemPed.externalCode,
                    Descricao = itemPed.name,
                    Observacao = itemPed.observations,

                    QuantidadeLiquida = ConversorHelper.Decimal(itemPed.quantity),
                    ValorUnitario = itemPed.unitPrice,
                    DescontoUnitario = pedidoResponse.benefits != null
                ? ConversorHelper.Decimal(
                          pedidoResponse.benefits
                              .Where(x => string.Equals(x.targetId, itemPed.index.ToString(), StringComparison.OrdinalIgnoreCase))
                              .Select(x => x.value)
                              .FirstOrDefault()) / (decimal)itemPed.quantity
                                      : 0,
                    ValorTotalDesconto = pedidoResponse.benefits != null ? ConversorHelper.Decimal(pedidoResponse.benefits.Where(x => string.Equals(x.targetId, itemPed.index.ToString(), StringComparison.OrdinalIgnoreCase)).Select(x => x.value).FirstOrDefault()) : 0m,
                    ValorTotalItem = ConversorHelper.Decimal(itemPed.unitPrice) * ConversorHelper.Decimal(itemPed.quantity),
                    ValorTotalAdicionais = ConversorHelper.Decimal(itemPed.optionsPrice),

                    Opcionais = itemPed.options.Select(subitem => new PedidoItensOpcional
                    {
                        CodProduto = ConversorHelper.Int(subitem.id),
                        CodProdutoOpcionalIntegracao = subitem.externalCode,
                        TipoOpcional = ConversorHelper.Int(TextoHelper.Substring(subitem.externalCode, 0, 1)),
                        Descricao = subitem.name,
                        ValorUnitario = subitem.unitPrice,
                        QuantidadeLiquida = ConversorHelper.Int((decimal)subitem.quantity)
                    }).ToList()
                }).ToList(),
                                #endregion

                            });
                            #endregion
                        }
                    }
                }
            }
            catch (WebException ex)
            {
                // Network errors go to the WebException overload. The next two handlers pass only
                // the message text, with an empty second argument.
                iFoodHelper.TrataErro(ex);
            }
            catch (RegraDeNegocioException ex)
            {
                iFoodHelper.TrataErro(ex.Message, "");
            }
            catch (Exception ex)
            {
                iFoodHelper.TrataErro(ex.Message, "");
            }
            // The list may mix fully mapped orders with not-found stubs marked for event deletion.
            return pedidos;
        }

        /// <summary>
        /// Status codes 0, 6 and 7 all confirm the order. Codes 2 and 4 send nothing. Code 3 is the
        /// only one that sends a request body.
        /// </summary>
        public void AlterarStatusPedido(Entidades.PedidoStatus pedidoDelivery)
        {
            try
            {
                string data = string.Empty;
                string posfix = string.Empty;
                // Set to false for statuses that iFood gets no call for, so the post below is
                // skipped.
                bool Continuar = true;

                switch (pedidoDelivery.Status)
                {
                    case 0:  //Confirmado 
                    case 6:
                    case 7:
                        posfix = "/confirm";
                        break;

                    case 1: //Saiu para entrega
                        posfix = "/dispatch";
                        break;

                    case 2:  //Entregue
                    case 4: //Concluido
                        Continuar = false;
                        break;

                    case 3: //Cancelado
                        OrderCancellationRequest OrderCancellationRequest = new OrderCancellationRequest();

                        // The cancellation code is always "501". Only the reason varies, taken
                        // from MotivoCancelamento on the input.
                        OrderCancellationRequest.cancellationCode = "501";
                        OrderCancellationRequest.reason = pedidoDelivery.MotivoCancelamento;

                        // This JSON is the only non-empty payload. Every other suffix posts an
                        // empty string.
                        data = JsonHelper.SerializeObject(OrderCancellationRequest);
                        posfix = "/requestCancellation";
                        break;
                    case 5: //Pronto para retirar.
                        posfix = "/readyToPickup";
                        break;

                }

                // The final address is /order/v1.0/orders/{CodPedidoIntegracao}{posfix} under the
                // configured web service, sent with the configured bearer token. For example,
                // status 1 posts to the order's /dispatch path.
                if (Continuar)
                    new Comunicacao(_configuracao.WebService, $"/order/v1.0/orders/{pedidoDelivery.CodPedidoIntegracao}{posfix}", null)
                    .asAuthenticationHeaderBaerer(_configuracao.TokenAcessoiFood).PostJsonAsync(data, null);
            }
            catch (WebException ex)
            {
                iFoodHelper.TrataErro(ex);
            }
            catch (RequestException ex)
            {
                iFoodHelper.TrataErro(ex.Message, "");
            }
            catch (RegraDeNegocioException ex)
            {
                iFoodHelper.TrataErro(ex.Message, "");
            }
            catch (Exception ex)
            {
                iFoodHelper.TrataErro(ex.Message, "");
            }
        }

        #region Métodos Auxiliares
        /// <summary>
        /// The code is upper-cased, so the match ignores case. INTEGRATED and CONFIRMED both become
        /// Confirmado, and any code not listed, including unknown ones, becomes Aguardando. A null
        /// code throws at ToUpper.
        /// </summary>
        private OrderStatus RetornaStatusPedido(string codigo)
        {
            OrderStatus pedidoStatus;
            switch (codigo.ToUpper())
            {
                // Each branch builds an OrderStatus holding both the enum id and its description
                // from EnumHelper, so callers read Status and StatusDescription from one object.
                case "INTEGRATED":
                case "CONFIRMED":
                    pedidoStatus = new OrderStatus
                    {
                        Status = EnumHelper.RetornaIdDoEnumerado(StatusPedido.Confirmado),
                        StatusDescription = EnumHelper.RetornaDescricaoDoEnumerado(StatusPedido.Confirmado, true)
                    };
                    break;
                case "CANCELLED":
                    pedidoStatus = new OrderStatus
                    {
                        Status = EnumHelper.RetornaIdDoEnumerado(StatusPedido.Cancelado),
                        StatusDescription = EnumHelper.RetornaDescricaoDoEnumerado(StatusPedido.Cancelado, true)
                    };
                    break;
                case "DISPATCHED":
                    pedidoStatus = new OrderStatus
                    {
                        Status = EnumHelper.RetornaIdDoEnumerado(StatusPedido.SaiuParaEntrega),
                        StatusDescription = EnumHelper.RetornaDescricaoDoEnumerado(StatusPedido.SaiuParaEntrega, true)
                    };
                    break;
                case "DELIVERED":
                    pedidoStatus = new OrderStatus
                    {
                        Status = EnumHelper.RetornaIdDoEnumerado(StatusPedido.Entregue),
                        StatusDescription = EnumHelper.RetornaDescricaoDoEnumerado(StatusPedido.Entregue, true)
                    };
                    break;
                case "CONCLUDED":
                    pedidoStatus = new OrderStatus
                    {
                        Status = EnumHelper.RetornaIdDoEnumerado(StatusPedido.Concluido),
                        StatusDescription = EnumHelper.RetornaDescricaoDoEnumerado(StatusPedido.Concluido, true)
                    };
                    break;
                default:
                    pedidoStatus = new OrderStatus
                    {
                        Status = EnumHelper.RetornaIdDoEnumerado(StatusPedido.Aguardando),
                        StatusDescription = EnumHelper.RetornaDescricaoDoEnumerado(StatusPedido.Aguardando, true)
                    };
                    break;
            }
            return pedidoStatus;
        }
        /// <summary>
        /// The starting Dinheiro value is overwritten on every path. An OFFLINE CASH payment gives
        /// Dinheiro, any other OFFLINE method gives Maquininha, and every non-OFFLINE type gives
        /// PagoOnline.
        /// </summary>
        private TipoPagamentoDelivery RetornaTipoPagamentoDelivery(string tipo, string metodo)
        {
            TipoPagamentoDelivery tipoPagamentoDelivery = TipoPagamentoDelivery.Dinheiro;
            // The type comparison ignores case. A null tipo or, for OFFLINE, a null metodo throws
            // here and is caught by RetornaPedidos' outer handlers.
            if (tipo.Equals("OFFLINE", StringComparison.OrdinalIgnoreCase))
            {
                switch (metodo.ToUpper())
                {
                    case "CASH":
                        tipoPagamentoDelivery = TipoPagamentoDelivery.Dinheiro;
                        break;
                    default:
                        // Maquininha is what later sets LevarMaquinaCartao and fills
                        // BandeiraCartaoDescricao on the order.
                        tipoPagamentoDelivery = TipoPagamentoDelivery.Maquininha;
                        break;
                }
            }
            else
            {
                tipoPagamentoDelivery = TipoPagamentoDelivery.PagoOnline;
            }
            return tipoPagamentoDelivery;
        }

        /// <summary>
        /// Errors are not caught here. They go to the per-event catch in RetornaPedidos, which
        /// checks the exception message for the not-found text.
        /// </summary>
        private OrdersResponse GetOrderDetails(string orderId)
        {
            // A GET to /order/v1.0/orders/{orderId} with the bearer token. The raw response text
            // is returned and deserialized straight into OrdersResponse.
            string response = new Comunicacao(_configuracao.WebService, $"/order/v1.0/orders/{orderId}", null).asAuthenticationHeaderBaerer(_configuracao.TokenAcessoiFood).GetAsync();
            return JsonHelper.DeserializeObject<OrdersResponse>(response);
        }
        #endregion
    }
}
