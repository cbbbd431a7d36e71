/*
 * Reads orders from a remote delivery API, maps them into the integration's order entities, and
 * sends status changes for an order back to that API. The constructor stores the base URL and an
 * authorization header, and every request made by the two public methods reuses them.
 * RetornaPedidos fetches the order list and filters it. It then fetches each remaining order's
 * detail and converts its payments, address, customer and items using the private mapping helpers
 * at the end of the class. AlterarStatusPedido picks an endpoint from the local status code and
 * posts to it. Both methods pass network, request and business errors to the shared TrataErro
 * helper.
 */
using Evvavex.Serialization.Json;
using Evvavex.Util;
using Jalritor.Integracoes.ECommercesDelivery.AnotaAi.Model;
using Jalritor.Integracoes.ECommercesDelivery.Entidades;
using Jalritor.Util.API;
using Jalritor.Util.API.Entidades;
using Jalritor.Util.API.Exceptions;
using Jalritor.Util.UI.Mensagens.Exception;
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Net;
using System.Web.UI.WebControls;

namespace Jalritor.Integracoes.ECommercesDelivery.AnotaAi.Metodos
{
    /// <summary>
    /// Holds no per-call state beyond the URL and headers, so one instance can serve repeated list
    /// and status calls against the same account.
    /// </summary>
    internal class Pedido
    {
        /// <summary>
        /// Base address that every endpoint path in this class is appended to.
        /// </summary>
        private string _urlComunicacao;
        /// <summary>
        /// Built once in the constructor and handed to each Comunicacao call, so the token is sent
        /// on every request.
        /// </summary>
        private List<ParameterHeader> _parameterHeaders;

        public Pedido(string urlComunicacao, string token)
        {
            this._urlComunicacao = urlComunicacao;

            _parameterHeaders = new List<ParameterHeader>();
            // The token is sent as-is as the header value, with no scheme prefix added here.
            _parameterHeaders.Add(new ParameterHeader() { Name = "authorization", Value = token });
        }

        /// <summary>
        /// Makes one list request plus one detail request per order that passes both filters, so
        /// five matching orders cost six HTTP calls.
        /// </summary>
        public List<Entidades.Pedido> RetornaPedidos(PedidoFiltros pedidoFiltros)
        {
            OrdersResponse ordersResponse = new OrdersResponse();
            List<Entidades.Pedido> lista = new List<Entidades.Pedido>();
            try
            {
                string ordersResult = new Comunicacao(this._urlComunicacao, "/partnerauth/ping/list").
                                    asParameterHeader(this._parameterHeaders).
                                    GetAsync();

                // If the list call fails or returns success = false, the loop is skipped and an
                // empty list is returned without any error being raised.
                ordersResponse = JsonHelper.DeserializeObject<OrdersResponse>(ordersResult);

                if (ordersResponse != null && ordersResponse.success)
                {
                    // These are declared outside the loop and reset per order further down, so
                    // values from one order never carry into the next.
                    PedidoResponse pedidoResponse;
                    PedidoClienteEndereco endCliente = new PedidoClienteEndereco();
                    List<PedidoFormaPagamento> formasPagamento = null;

                    string pedidosResult = string.Empty;

                    decimal troco = decimal.Zero;

                    foreach (var pedido in ordersResponse.info.docs)
                    {
                        // A null or empty IdPedidosIntegrar means "no restriction". For example,
                        // with IdPedidosIntegrar = ["a1"], an order whose _id is "b2" is skipped.
                        if (pedidoFiltros.IdPedidosIntegrar != null && pedidoFiltros.IdPedidosIntegrar.Count > 0 && !pedidoFiltros.IdPedidosIntegrar.Contains(pedido._id))
                        {
                            continue;
                        }
                        else
                        {
                            pedidoResponse = new PedidoResponse();

                            // The status is mapped from the list entry's check code before the
                            // detail request, so orders filtered out by status never cost a second
                            // call.
                            Model.PedidoStatus pedidoStatus = this.RetornaStatusPedido(pedido.check);

                            // The status filter applies only when Pesquisa is set. It compares the
                            // mapped local status id, not the raw check code.
                            if (pedidoFiltros.Pesquisa != null && pedidoFiltros.Pesquisa.Status != pedidoStatus.Status)
                            {
                                continue;
                            }
                            else
                            {
                                // The detail endpoint is addressed by the list entry's _id, which
                                // is also stored as IdEvento and later used to build status-change
                                // URLs.
                                pedidosResult = new Comunicacao(this._urlComunicacao, "/partnerauth/ping/get/" + pedido._id).
                                    asParameterHeader(this._parameterHeaders).
                                    GetAsync();

                                pedidoResponse = JsonHelper.DeserializeObject<PedidoResponse>(pedidosResult);

                                // Reset here because these variables outlive the loop iteration.
                                // Without it, payments and change from the previous order would
                                // leak into this one.
                                formasPagamento = new List<PedidoFormaPagamento>();
                                troco = decimal.Zero;
                                endCliente = new PedidoClienteEndereco();

                                foreach (var payment in pedidoResponse.info.payments)
                                {
                                    // Each payment code is first mapped to TipoPagamento, then
                                    // collapsed to the delivery type, where every non-money
                                    // payment becomes Maquininha.
                                    TipoPagamento tipoPagamento = this.RetornaTipoPagamento(payment.code);

                                    // The description is "Dinheiro" for cash. Otherwise it is the
                                    // selected card name, or "Cartão" when none was chosen.
                                    formasPagamento.Add(new PedidoFormaPagamento()
                                    {
                                        TipoPagamento = this.RetornaTipoPagamentoDelivery(tipoPagamento),
                                        Descricao = tipoPagamento == TipoPagamento.Dinheiro ? "Dinheiro" : !string.IsNullOrEmpty(payment.cardSelected) ? payment.cardSelected : "Cartão",
                                        PagamentoOnlineAprovado = payment.prepaid
                                    });

                                    // With several cash payments, the last one's changeFor wins.
                                    // Orders without cash keep Troco at zero.
                                    if (tipoPagamento == TipoPagamento.Dinheiro)
                                        troco = ConversorHelper.Decimal(payment.changeFor);
                                }

                                // When the order has no delivery address, the customer keeps the
                                // empty address object created during the reset above.
                                if (pedidoResponse.info.deliveryAddress != null)
                                    endCliente = new PedidoClienteEndereco()
                                    {
                                        EnderecoLogradouro = pedidoResponse.info.deliveryAddress.streetName,
                                        EnderecoNumero = pedidoResponse.info.deliveryAddress.streetNumber,
                                        EnderecoComplemento = pedidoResponse.info.deliveryAddress.complement,
                                        Bairro = pedidoResponse.info.deliveryAddress.neighborhood,
                                        Cep = pedidoResponse.info.deliveryAddress.postalCode,
                                        PontoReferencia = pedidoResponse.info.deliveryAddress.reference
                                    };

                                // Customer code, document and e-mail are fixed to 0 or empty
                                // because the detail response supplies only name and phone.
                                lista.Add(new Entidades.Pedido()
                                {
                                    IdEvento = pedido._id,
                                    CodPedidoIntegracao = pedidoResponse.info._id,
                                    NumeroPedido = pedidoResponse.info.shortReference,
                                    Status = pedidoStatus.Status,
                                    StatusDescricao = pedidoStatus.StatusDescricao,
                                    DataCompra = ConversorHelper.Date(pedidoResponse.info.createdAt),
                                    DataCompraFormatado = ConversorHelper.Date(pedidoResponse.info.createdAt),
                                    Cliente = new PedidoCliente()
                                    {
                                        Cod = 0,
                                        Nome = pedidoResponse.info.customer.name,
                                        Telefone = pedidoResponse.info.customer.phone,
                                        CPFCNPJ = string.Empty,
                                        Email = string.Empty,
                                        Endereco = endCliente
                                    },
                                    FormasPagamento = formasPagamento,
                                    RetirarBalcao = !string.IsNullOrEmpty(pedidoResponse.info.type) ? pedidoResponse.info.type.ToUpper().Equals("TAKE") ? true : pedidoResponse.info.type.ToUpper().Equals("LOCAL") ? true : false : false,
                                    LevarMaquinaCartao = formasPagamento.Where(x => x.TipoPagamento == TipoPagamentoDelivery.Maquininha).Count() > 0,
                                    Troco = troco,
                                    BandeiraCartaoDescricao = string.Join(", ", formasPagamento.Where(x => x.TipoPagamento == TipoPagamentoDelivery.Maquininha).Select(x => x.Descricao)),
                                    QuantidadeItens = ConversorHelper.Decimal(pedidoResponse.info.items.Count()),
                                    TotalItens = ConversorHelper.Decimal(pedidoResponse.info.items.Sum(x => x.total)),
                                    Descontos = pedidoResponse.info.discounts.Select(des => new PedidoDescontos { Valor = des.amount }).ToList(),
                                    TotalPedido = ConversorHelper.Decimal(pedidoResponse.info.total),
                                    TaxaEntrega = ConversorHelper.Decimal(pedidoResponse.info.deliveryFee),
                                    Itens = pedidoResponse.info.items.Select(itemPed => new PedidoItens()
                                    {
                                        IdItem = string.Empty,
                                        CodPedido = ConversorHelper.Int(pedidoResponse.info.shortReference),
                                        CodProduto = itemPed.externalId,
                                        CodProdutoIntegracao = itemPed.externalId,
                                        Descricao = itemPed.name,
                                        Observacao = itemPed.observation,
                                        QuantidadeLiquida = ConversorHelper.Decimal(itemPed.quantity),
                                        ValorUnitario = ConversorHelper.Decimal(itemPed.price),
                                        DescontoUnitario = decimal.Zero,
                                        ValorTotalDesconto = decimal.Zero,
                                        ValorTotalItem = ConversorHelper.Decimal(itemPed.total),
                                        ValorTotalAdicionais = ConversorHelper.Decimal(itemPed.subItems.Sum(x => x.total)),
                                        Opcionais = itemPed.subItems.Select(subitem => new PedidoItensOpcional()
                                        {
                                            CodProduto = ConversorHelper.Int(subitem.externalId),
                                            CodProdutoOpcionalIntegracao = subitem.externalId,
                                            TipoOpcional = EnumHelper.RetornaIdDoEnumerado(TipoOpcional.Adicional),
                                            Descricao = subitem.name,
                                            ValorUnitario = ConversorHelper.Decimal(subitem.price),
                                            QuantidadeLiquida = ConversorHelper.Int((decimal)subitem.quantity)
                                        }).ToList()
                                    }).ToList()
                                });
                            }
                        }
                    }
                }

                // Only reached on success. Every order that passed the filters is in the list, in
                // the order the API listed them.
                return lista;
            }
            catch (WebException e)
            {
                // Falls back to the exception message when there is no HTTP response, for example
                // on a connection failure.
                string src = e.Message;

                if (e.Response != null)
                {
                    // Reads the error body sent by the server, so TrataErro receives the API's own
                    // error text rather than the generic status message.
                    using (var reader = new StreamReader(e.Response.GetResponseStream()))
                    {
                        src = reader.ReadToEnd();
                    }
                }

                AnotaAiHelper.TrataErro(src);
                // When TrataErro returns, the orders already collected before the failure are
                // returned, so the result may be partial.
                return lista;
            }
            catch (RequestException e)
            {
                AnotaAiHelper.TrataErro(e);
                return lista;
            }
            catch (RegraDeNegocioException e)
            {
                AnotaAiHelper.TrataErro(e);
                return lista;
            }
        }

        /// <summary>
        /// Converts the local status into an endpoint, posts to it using the order's IdEvento, and
        /// treats a response with success = false as a business error.
        /// </summary>
        public void AlterarStatusPedido(Entidades.PedidoStatus pedidoDelivery)
        {
            string url = string.Empty;
            // Stays empty for every status except cancellation, so those requests post an empty
            // body.
            string jsonPost = string.Empty;
            switch (pedidoDelivery.Status)
            {
                case (int)StatusPedido.Aguardando:
                    url = "/partnerauth/order/accept/";
                    break;
                // Both "in preparation" and "out for delivery" send the same ready call, so the
                // remote API sees a single ready state for them.
                case (int)StatusPedido.EmPreparacao:
                case (int)StatusPedido.EnvioDelivery:
                    url = "/partnerauth/order/ready/";
                    break;
                case (int)StatusPedido.Cancelado:
                    url = "/partnerauth/order/cancel/";
                    // Only cancellation carries a payload: the local cancellation reason goes into
                    // the justification field.
                    CancelarPedidoRequest cancelarPedido = new CancelarPedidoRequest();
                    cancelarPedido.justification = pedidoDelivery.MotivoCancelamento;
                    jsonPost = JsonHelper.SerializeObject(cancelarPedido);
                    break;
                // Both local completion states map to the same finalize call.
                case (int)StatusPedido.Concluido:
                case (int)StatusPedido.EntregueDelivery:
                    url = "/partnerauth/order/finalize/";
                    break;
            }

            try
            {
                AlteracaoStatusResponse alteracaoStatus = new AlteracaoStatusResponse();

                // The endpoint is built as path plus id. For example, accept with IdEvento "a1"
                // gives "/partnerauth/order/accept/a1".
                string putResult = new Comunicacao(this._urlComunicacao, url + pedidoDelivery.IdEvento, "").
                    asParameterHeader(this._parameterHeaders).
                    PostJsonAsync(jsonPost);

                alteracaoStatus = JsonHelper.DeserializeObject<AlteracaoStatusResponse>(putResult);

                // A reply that parses but reports failure is turned into RegraDeNegocioException.
                // The catch below then hands it to TrataErro with the API's message.
                if (alteracaoStatus.success == false)
                {
                    throw new RegraDeNegocioException(alteracaoStatus.message);
                }
            }
            catch (WebException e)
            {
                // Same error-body extraction as in RetornaPedidos, so both methods report server
                // errors the same way.
                string src = e.Message;

                if (e.Response != null)
                {
                    using (var reader = new StreamReader(e.Response.GetResponseStream()))
                    {
                        src = reader.ReadToEnd();
                    }
                }

                AnotaAiHelper.TrataErro(src);
            }
            catch (RequestException e)
            {
                AnotaAiHelper.TrataErro(e);
            }
            catch (RegraDeNegocioException e)
            {
                AnotaAiHelper.TrataErro(e);
            }
        }

        #region Métodos Auxiliares

        /// <summary>
        /// Maps the numeric check code from the order list onto the local StatusPedido enum. Each
        /// result pairs the enum's id with its description.
        /// </summary>
        private Model.PedidoStatus RetornaStatusPedido(int codigo)
        {
            Model.PedidoStatus pedidoStatus;

            switch (codigo)
            {
                // Codes 0 to 4 run in sequence from waiting through preparation, ready and
                // concluded to cancelled.
                case 0:
                    pedidoStatus = new Model.PedidoStatus
                    {
                        Status = EnumHelper.RetornaIdDoEnumerado(StatusPedido.Aguardando),
                        StatusDescricao = EnumHelper.RetornaDescricaoDoEnumerado(StatusPedido.Aguardando, true)
                    };
                    break;
                case 1:
                    pedidoStatus = new Model.PedidoStatus
                    {
                        Status = EnumHelper.RetornaIdDoEnumerado(StatusPedido.EmPreparacao),
                        StatusDescricao = EnumHelper.RetornaDescricaoDoEnumerado(StatusPedido.EmPreparacao, true)
                    };
                    break;
                case 2:
                    pedidoStatus = new Model.PedidoStatus
                    {
                        Status = EnumHelper.RetornaIdDoEnumerado(StatusPedido.PedidoPronto),
                        StatusDescricao = EnumHelper.RetornaDescricaoDoEnumerado(StatusPedido.PedidoPronto, true)
                    };
                    break;
                case 3:
                    pedidoStatus = new Model.PedidoStatus
                    {
                        Status = EnumHelper.RetornaIdDoEnumerado(StatusPedido.Concluido),
                        StatusDescricao = EnumHelper.RetornaDescricaoDoEnumerado(StatusPedido.Concluido, true)
                    };
                    break;
                case 4:
                    pedidoStatus = new Model.PedidoStatus
                    {
                        Status = EnumHelper.RetornaIdDoEnumerado(StatusPedido.Cancelado),
                        StatusDescricao = EnumHelper.RetornaDescricaoDoEnumerado(StatusPedido.Cancelado, true)
                    };
                    break;
                // Any unrecognized code, such as 7, is treated as waiting, so an unexpected value
                // still produces a listable order.
                default:
                    pedidoStatus = new Model.PedidoStatus
                    {
                        Status = EnumHelper.RetornaIdDoEnumerado(StatusPedido.Aguardando),
                        StatusDescricao = EnumHelper.RetornaDescricaoDoEnumerado(StatusPedido.Aguardando, true)
                    };
                    break;
            }

            return pedidoStatus;
        }

        /// <summary>
        /// The comparison ignores case because the code is upper-cased first, so "card" and "CARD"
        /// both map to Cartao. codigo must be non-null, since ToUpper is called on it directly.
        /// </summary>
        private TipoPagamento RetornaTipoPagamento(string codigo)
        {
            switch (codigo.ToUpper())
            {
                case "CARD":
                    return TipoPagamento.Cartao;
                case "MONEY":
                    return TipoPagamento.Dinheiro;
                // Every code other than CARD or MONEY, for example "OTHER", is classed as
                // CartaoOffline. It therefore still counts toward LevarMaquinaCartao and the card
                // descriptions.
                default:
                    return TipoPagamento.CartaoOffline;
            }
        }

        /// <summary>
        /// Collapses the payment type to the two delivery categories: only cash stays cash, and
        /// every card variant becomes Maquininha.
        /// </summary>
        private TipoPagamentoDelivery RetornaTipoPagamentoDelivery(TipoPagamento tipoPagamento)
        {
            switch (tipoPagamento)
            {
                case TipoPagamento.Dinheiro:
                    return TipoPagamentoDelivery.Dinheiro;
                case TipoPagamento.Cartao:
                case TipoPagamento.CartaoOffline:
                    return TipoPagamentoDelivery.Maquininha;
                // Reached only by enum values not listed above. They also fall back to Maquininha.
                default:
                    return TipoPagamentoDelivery.Maquininha;
            }
        }

        #endregion
    }
}
