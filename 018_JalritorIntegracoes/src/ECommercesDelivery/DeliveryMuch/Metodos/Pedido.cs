/*
 * Reads orders from the DeliveryMuch orders endpoint and maps them into the shared order entity.
 * It also pushes local status changes back as PATCH calls. The constructor stores the base address
 * and a bearer authorization header that every request from the instance reuses. RetornaPedidos
 * fetches the order list, filters it by the requested ids and status, and then builds payment,
 * address, totals and items for each order that passes. RetornaStatusPedido and the two payment
 * helpers turn the remote strings into local enumerations. Both public methods hand HTTP, request
 * and business-rule errors to DeliveryMuchHelper.TrataErro.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using Jalritor.Integracoes.ECommercesDelivery.DeliveryMuch.Model;
using Jalritor.Integracoes.ECommercesDelivery.Entidades;
using Evvavex.Serialization.Json;
using System.Net;
using Jalritor.Util.API;
using Jalritor.Util.API.Entidades;
using Evvavex.Util;

namespace Jalritor.Integracoes.ECommercesDelivery.DeliveryMuch.Metodos
{
    /// <summary>
    /// Classe de Pedido do DeliveryMuch
    /// </summary>
    internal class Pedido
    {
        /// <summary>
        /// Base address that each Comunicacao call combines with a relative path such as "/orders".
        /// </summary>
        string _urlComunicacao;
        /// <summary>
        /// Headers sent on every request, built once in the constructor and shared by both public
        /// methods.
        /// </summary>
        List<ParameterHeader> _parameterHeaders;

        /// <summary>
        /// The token is prefixed with "Bearer ", so a token abc becomes the header value "Bearer
        /// abc" under the lowercase name authorization.
        /// </summary>
        public Pedido(string urlComunicacao, string token)
        {
            _urlComunicacao = urlComunicacao;
            _parameterHeaders = new List<ParameterHeader>();
            _parameterHeaders.Add(new ParameterHeader { Name = "authorization", Value = "Bearer " + token });
        }

        /// <summary>
        /// Returns the mapped orders that pass the id and status filters; a filtered-out order is
        /// simply left out of the list. When a handled error occurs and TrataErro returns, the
        /// orders added before the failure are returned.
        /// </summary>
        public List<Entidades.Pedido> RetornaPedidos(PedidoFiltros pedidoFiltros)
        {
            List<Entidades.Pedido> retorno = new List<Entidades.Pedido>();

            try
            {
                PedidoResponse response = new PedidoResponse();

                // Declared outside the loop and reset for each order, so an order with no
                // delivery address gets an empty address.
                PedidoClienteEndereco enderecoEntrega = new PedidoClienteEndereco();

                // Declared outside the loop and reset for each order, so only a cash order
                // carries a change amount.
                decimal valorTroco = 0;

                // A search naming IdPedidoAbrir narrows the request to that order with the _id
                // query parameter, so an id 123 gives "/orders?_id=123". Otherwise the whole list
                // is requested.
                string url = "/orders";
                if (pedidoFiltros.Pesquisa != null && !string.IsNullOrWhiteSpace(pedidoFiltros.Pesquisa.IdPedidoAbrir))
                    url += string.Format("?_id={0}", pedidoFiltros.Pesquisa.IdPedidoAbrir);
                
                // The call returns the response body as a string, which is deserialized on the
                // next step.
                string resultJson = new Comunicacao(_urlComunicacao, url).asParameterHeader(_parameterHeaders).GetAsync();

                response = JsonHelper.DeserializeObject<PedidoResponse>(resultJson);

                // Each order's remote status and stage are translated before the status filter
                // runs, because that filter compares local status codes.
                foreach (Doc pedido in response.docs)
                {
                    #region Pedidos Selecionados
                    // The id filter applies only when the list has entries. A null or empty list
                    // lets every order through.
                    if (pedidoFiltros.IdPedidosIntegrar != null && pedidoFiltros.IdPedidosIntegrar.Count > 0)
                    {
                        // An order is skipped when its id is missing from the list, but only if
                        // the list's first entry is non-empty. So the list ["", "A"] keeps order
                        // B, while the list ["A"] skips it.
                        if (pedidoFiltros.IdPedidosIntegrar.Contains(pedido.id) == false && String.IsNullOrEmpty(pedidoFiltros.IdPedidosIntegrar.FirstOrDefault()) == false)
                            continue;
                    }
                    #endregion

                    //Traduz o status da integraÃ§Ã£o com o status do ECommerce
                    Model.PedidoStatus ecommerceStatus = this.RetornaStatusPedido(pedido.status, pedido.stage);

                    #region Pedido para Abrir
                    //Pedido para Abrir...
                    if (pedidoFiltros.Pesquisa != null)
                    {
                        // A search for Aguardando also accepts orders mapped to Integrado, which
                        // is how confirmed OPENED orders arrive. Any other searched status must
                        // equal the mapped status exactly.
                        if (pedidoFiltros.Pesquisa.Status.RetornaEnum<StatusPedido>() == StatusPedido.Aguardando)
                        {
                            // The order is kept when its status equals the searched one or is
                            // Integrado. Any other status, such as PedidoPronto or Cancelado, is
                            // skipped.
                            if (pedidoFiltros.Pesquisa.Status != ecommerceStatus.Status && ecommerceStatus.Status != StatusPedido.Integrado.RetornaIdDoEnumerado())
                                continue;
                        }
                        else
                        {   // Outro tipo de status...
                            if (pedidoFiltros.Pesquisa.Status != ecommerceStatus.Status)
                                continue;
                        }
                    }
                    #endregion

                    #region FormaPagamento
                    List<PedidoFormaPagamento> formaPagamento = new List<PedidoFormaPagamento>();
                    // Each order gets exactly one payment entry, built from payment_form.method.
                    // An unrecognised method counts as Maquininha.
                    TipoPagamento pagamento = RetornaTipoPagamento(pedido.payment.payment_form.method);
                    // Cash gives the description "Dinheiro", and a machine payment with card data
                    // gives the card name. Every other case gives "Pago Online", including a
                    // machine payment without card data. Only Online marks the payment as approved
                    // online.
                    formaPagamento.Add(new PedidoFormaPagamento()
                    {
                        TipoPagamento = RetornaTipoPagamentoDelivery(pagamento),
                        Descricao = pagamento == TipoPagamento.Dinheiro ? "Dinheiro" : (pagamento == TipoPagamento.Maquininha && pedido.payment.payment_form.card != null ? pedido.payment.payment_form.card.name : "Pago Online"),
                        PagamentoOnlineAprovado = pagamento == TipoPagamento.Online ? true : false
                    });

                    // payment_form.change is read only on the cash branch; for other methods it is
                    // never touched.
                    valorTroco = 0;
                    if (pagamento == TipoPagamento.Dinheiro)
                        valorTroco = pedido.payment.payment_form.change.Decimal();
                    #endregion

                    #region Endereco Entrega
                    enderecoEntrega = new PedidoClienteEndereco();
                    if (pedido.delivery_form.address != null)
                    {
                        // The street line joins street, city and state acronym: "Rua A", "Cidade"
                        // and "SC" give "Rua A, Cidade - SC". Number, complement, district, postal
                        // code and reference are copied unchanged.
                        enderecoEntrega = new PedidoClienteEndereco()
                        {
                            EnderecoLogradouro = pedido.delivery_form.address.street + ", " + pedido.delivery_form.address.city + " - " + pedido.delivery_form.address.state_acronym,
                            EnderecoNumero = pedido.delivery_form.address.number,
                            EnderecoComplemento = pedido.delivery_form.address.complement,
                            Bairro = pedido.delivery_form.address.district,
                            Cep = pedido.delivery_form.address.postal_code,
                            PontoReferencia = pedido.delivery_form.address.reference
                        };
                    }
                    #endregion

                    // The last character of created_at is dropped before parsing, and the parsed
                    // time is moved back three hours, so 12:00 is stored as 09:00. The same value
                    // fills DataCompra and DataCompraFormatado. The customer code is fixed at 0
                    // and CPFCNPJ is empty. RetirarBalcao is true when delivery_form.method equals
                    // PICKUP in any letter case. LevarMaquinaCartao and BandeiraCartaoDescricao
                    // look only at Maquininha entries, and with one payment entry there is at most
                    // one card name.
                    retorno.Add(new Entidades.Pedido()
                    {
                        IdEvento = pedido.id,
                        CodPedidoIntegracao = pedido.id,
                        NumeroPedido = pedido.code,
                        Status = ecommerceStatus.Status,
                        StatusDescricao = ecommerceStatus.StatusDescricao,
                        DataCompra = pedido.created_at.Substring(0, pedido.created_at.Length - 1).Date().AddHours(-3),
                        DataCompraFormatado = pedido.created_at.Substring(0, pedido.created_at.Length - 1).Date().AddHours(-3),
                        AbertoLido = pedido.viewed,
                        Cliente = new PedidoCliente()
                        {
                            Cod = 0,
                            Nome = pedido.consumer.name,
                            Telefone = pedido.consumer.phone,
                            CPFCNPJ = string.Empty,
                            Email = pedido.consumer.email,
                            Endereco = enderecoEntrega
                        },
                        FormasPagamento = formaPagamento,
                        RetirarBalcao = (pedido.delivery_form.method.ToUpper().Equals("PICKUP") ? true : false),
                        LevarMaquinaCartao = (formaPagamento.Where(x => x.TipoPagamento == TipoPagamentoDelivery.Maquininha).Count() > 0 ? true : false),
                        Troco = valorTroco,
                        BandeiraCartaoDescricao = string.Join(", ", formaPagamento.Where(x => x.TipoPagamento == TipoPagamentoDelivery.Maquininha).Select(x => x.Descricao)),
                        QuantidadeItens = pedido.products.Count().Decimal(),
                        TotalItens = pedido.payment.subtotal,
                        TotalPedido = pedido.payment.total,
                        TaxaEntrega = pedido.payment.delivery,
                        Descontos = new List<PedidoDescontos>()
                        {
                            new PedidoDescontos
                            {
                                // Descontos always holds one entry, which carries 0 when there is
                                // no coupon. In the items below, ValorTotalAdicionais is
                                // total_price minus the size price, so 32.50 − 28.00 gives 4.50.
                                // Each item's optionals are every item of every subgroup of every
                                // group, flattened into one list of Adicional entries.
                                Valor = pedido.payment.coupon != null ? pedido.payment.coupon.discount : 0
                            }
                        },
                        Itens = pedido.products.Select(itemPed => new PedidoItens()
                        {
                            IdItem = string.Empty,
                            CodPedido = pedido.code.Int(),
                            CodProduto = itemPed.id.ToString(),
                            CodProdutoIntegracao = itemPed.id_erp,
                            Descricao = itemPed.name,
                            Observacao = itemPed.comment,
                            QuantidadeLiquida = itemPed.quantity.Decimal(),
                            ValorUnitario = itemPed.size_options.size.price,
                            DescontoUnitario = 0,
                            ValorTotalDesconto = 0,
                            ValorTotalItem = itemPed.total_price.Decimal(),
                            ValorTotalAdicionais = (itemPed.total_price - itemPed.size_options.size.price).Decimal(),
                            Opcionais = itemPed.groups.SelectMany(x => x.subgroups.SelectMany(y => y.items)).Select(subItem => new PedidoItensOpcional()
                            {
                                CodProduto = ((decimal)subItem.id).Int(),
                                CodProdutoOpcionalIntegracao = subItem.id_erp,
                                TipoOpcional = TipoOpcional.Adicional.RetornaIdDoEnumerado(),
                                Descricao = subItem.name,
                                ValorUnitario = subItem.price.Decimal(),
                                QuantidadeLiquida = ((decimal)subItem.quantity).Int()
                            }).ToList()
                        }).ToList()
                    });
                }
            }
            catch (WebException ex)
            {
                //Trata Erro Http
                string erro = ex.Message;
                // When the server sent a reply, its body replaces the exception message, so
                // TrataErro receives the remote error text.
                if (ex.Response != null)
                {
                    using (var sr = new System.IO.StreamReader(ex.Response.GetResponseStream()))
                    {
                        erro = sr.ReadToEnd();
                    }
                }
                new DeliveryMuchHelper().TrataErro(erro);
            }
            catch (Jalritor.Util.API.Exceptions.RequestException ex)
            {
                // Request and business-rule errors pass only their message to the same handler.
                new DeliveryMuchHelper().TrataErro(ex.Message);
            }
            catch (Jalritor.Util.UI.Mensagens.Exception.RegraDeNegocioException ex)
            {
                new DeliveryMuchHelper().TrataErro(ex.Message);
            }
            // This line is reached after success or after TrataErro returns, so the list may be
            // empty or partial.
            return retorno;
        }

        /// <summary>
        /// Maps the local status code to one action path under /orders/{IdEvento}. Codes with no
        /// case, such as 2 or 4, send nothing.
        /// </summary>
        public void AlterarStatusPedido(Entidades.PedidoStatus pedidoDelivery)
        {
            try
            {
                string url = string.Empty;
                string body = string.Empty;

                switch (pedidoDelivery.Status)
                {
                    case 0://StatusPedido.Aguardando:
                    case 6://StatusPedido.Aprovado:
                    case 7://StatusPedido.Iniciado:                        
                        // Aguardando, Aprovado and Iniciado all send the same accept action with
                        // an empty body. For example, IdEvento abc gives "/orders/abc/accept".
                        url = "/orders/" + pedidoDelivery.IdEvento + "/accept";

                        //Chamada Async para enviar mais rÃ¡pido e continuar o processo
                        new Comunicacao(_urlComunicacao, url, "").asParameterHeader(_parameterHeaders).PatchJsonAsync(String.Empty);
                        break;
                    case 1://StatusPedido.PedidoPronto:
                    case 5://StatusPedido.Finalizado:
                        // Ready and finished orders both map to the remote ready action.
                        url = "/orders/" + pedidoDelivery.IdEvento + "/ready";

                        //Chamada Async para enviar mais rÃ¡pido e continuar o processo
                        new Comunicacao(_urlComunicacao, url, "").asParameterHeader(_parameterHeaders).PatchJsonAsync(String.Empty);
                        break;
                    case 3://StatusPedido.Cancelado:
                        // Cancel is the only action that sends a body: a CancelarPedidoRequest
                        // carrying MotivoCancelamento, serialized to JSON.
                        CancelarPedidoRequest objPost = new CancelarPedidoRequest();
                        objPost.cancellation_description = pedidoDelivery.MotivoCancelamento;
                        body = objPost.SerializeObject();//https://api.deliverymuch.com.br/v1/orders/5dbd9f29c412961b40d54928/cancel
                        url = "/orders/" + pedidoDelivery.IdEvento + "/cancel";

                        //Chamada Async para enviar mais rÃ¡pido e continuar o processo
                        new Comunicacao(_urlComunicacao, url, "").asParameterHeader(_parameterHeaders).PatchJsonAsync(body);
                        break;
                    case 8://StatusPedido.Saida:
                        // The receive, open and print actions follow the same empty-body pattern,
                        // each with its own path suffix.
                        url = "/orders/" + pedidoDelivery.IdEvento + "/receive";

                        //Chamada Async para enviar mais rÃ¡pido e continuar o processo
                        new Comunicacao(_urlComunicacao, url, "").asParameterHeader(_parameterHeaders).PatchJsonAsync(String.Empty);
                        break;
                    case 9://StatusPedido.Visualizado
                        url = "/orders/" + pedidoDelivery.IdEvento + "/open";

                        //Chamada Async para enviar mais rÃ¡pido e continuar o processo
                        new Comunicacao(_urlComunicacao, url, "").asParameterHeader(_parameterHeaders).PatchJsonAsync(String.Empty);
                        break;
                    case 10://StatusPedido.Impresso
                        url = "/orders/" + pedidoDelivery.IdEvento + "/print";

                        //Chamada Async para enviar mais rÃ¡pido e continuar o processo
                        new Comunicacao(_urlComunicacao, url, "").asParameterHeader(_parameterHeaders).PatchJsonAsync(String.Empty);
                        break;
                }
            }
            catch (WebException ex)
            {
                //Trata Erro Http
                string erro = ex.Message;
                if (ex.Response != null)
                {
                    using (var sr = new System.IO.StreamReader(ex.Response.GetResponseStream()))
                    {
                        erro = sr.ReadToEnd();
                    }
                }
                new DeliveryMuchHelper().TrataErro(erro);
            }
            catch (Jalritor.Util.API.Exceptions.RequestException ex)
            {
                new DeliveryMuchHelper().TrataErro(ex.Message);
            }
            catch (Jalritor.Util.UI.Mensagens.Exception.RegraDeNegocioException ex)
            {
                new DeliveryMuchHelper().TrataErro(ex.Message);
            }
        }

        /// <summary>
        /// Translates the remote status and stage pair into a local code and description. The
        /// status string is checked first, and then the stage only inside OPENED and CLOSED.
        /// </summary>
        private Model.PedidoStatus RetornaStatusPedido(string status, string stage)
        {
            Model.PedidoStatus ecommerceStatus;

            switch (status)
            {
                case "OPENED":
                    ecommerceStatus = new Model.PedidoStatus();
                    switch (stage)
                    {
                        case "WAITING_COMPANY":
                            ecommerceStatus.Status = StatusPedido.Aguardando.RetornaIdDoEnumerado();
                            ecommerceStatus.StatusDescricao = StatusPedido.Aguardando.RetornaDescricaoDoEnumerado(true);
                            break;
                        case "CONFIRMED":
                            //Pedidos Aceitos e Integrados são retornados como OPENED | CONFIRMED
                            ecommerceStatus.Status = StatusPedido.Integrado.RetornaIdDoEnumerado();
                            ecommerceStatus.StatusDescricao = StatusPedido.Integrado.RetornaDescricaoDoEnumerado(true);
                            break;
                        case "READY":
                            ecommerceStatus.Status = StatusPedido.PedidoPronto.RetornaIdDoEnumerado();
                            ecommerceStatus.StatusDescricao = StatusPedido.PedidoPronto.RetornaDescricaoDoEnumerado(true);
                            break;
                        // An OPENED order with an unknown stage gets a new PedidoStatus whose
                        // properties are left as the new object's initial values.
                        default:
                            break;
                    }
                    break;
                case "CLOSED"://Esse status é utilizado quando o pedido é finalizado
                    ecommerceStatus = new Model.PedidoStatus();
                    switch (stage)
                    {
                        // A closed order with stage CONFIRMED or DELIVERED maps to PedidoPronto
                        // rather than Concluido.
                        case "CONFIRMED": //Pedirup
                        case "DELIVERED": //DeliveryMuch
                            ecommerceStatus.Status = StatusPedido.PedidoPronto.RetornaIdDoEnumerado();
                            ecommerceStatus.StatusDescricao = StatusPedido.PedidoPronto.RetornaDescricaoDoEnumerado(true);
                            break;
                        // Every other closed stage counts as Concluido.
                        default:
                            ecommerceStatus.Status = StatusPedido.Concluido.RetornaIdDoEnumerado();
                            ecommerceStatus.StatusDescricao = StatusPedido.Concluido.RetornaDescricaoDoEnumerado(true);
                            break;
                    }
                    break;
                case "CANCELED":
                    ecommerceStatus = new Model.PedidoStatus()
                    {
                        Status = StatusPedido.Cancelado.RetornaIdDoEnumerado(),
                        StatusDescricao = StatusPedido.Cancelado.RetornaDescricaoDoEnumerado(true)
                    };
                    break;
                // Any unknown status string falls back to Aguardando, so such an order still
                // passes an Aguardando search.
                default:
                    ecommerceStatus = new Model.PedidoStatus()
                    {
                        Status = StatusPedido.Aguardando.RetornaIdDoEnumerado(),
                        StatusDescricao = StatusPedido.Aguardando.RetornaDescricaoDoEnumerado(true)
                    };
                    break;
            }

            return ecommerceStatus;
        }
        
        /// <summary>
        /// Matching ignores letter case through ToUpper, so "money" and "MONEY" both give Dinheiro.
        /// Any other value defaults to Maquininha.
        /// </summary>
        private TipoPagamento RetornaTipoPagamento(string codigo)
        {
            //machine, money, online
            switch (codigo.ToUpper())
            {
                case "MACHINE":
                    return TipoPagamento.Maquininha;
                case "MONEY":
                    return TipoPagamento.Dinheiro;
                case "ONLINE":
                    return TipoPagamento.Online;
                default:
                    return TipoPagamento.Maquininha;
            }
        }

        /// <summary>
        /// Online becomes PagoOnline, Dinheiro and Maquininha keep their names, and any other value
        /// defaults to Maquininha.
        /// </summary>
        private TipoPagamentoDelivery RetornaTipoPagamentoDelivery(TipoPagamento tipoPagamento)
        {
            switch (tipoPagamento)
            {
                case TipoPagamento.Dinheiro:
                    return TipoPagamentoDelivery.Dinheiro;
                case TipoPagamento.Maquininha:
                    return TipoPagamentoDelivery.Maquininha;
                case TipoPagamento.Online:
                    return TipoPagamentoDelivery.PagoOnline;
                default:
                    return TipoPagamentoDelivery.Maquininha;
            }
        }
    }
}
