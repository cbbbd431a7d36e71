/*
 * Reads orders from the remote delivery service and sends order status changes back to it.
 * RetornaPedidos checks that the search period has both dates, posts a query to
 * "/consultarPedidosPorData", and maps each returned row, with its customer, address, payment,
 * items and item options, into an Entidades.Pedido. AlterarStatusPedido translates the local
 * delivery status into the remote status id and posts it to "/alterarStatusPedido". Both throw
 * RegraDeNegocioException when the reply's sucesso is false and hand it, like WebException, to
 * AnotaMeuPedidoHelper.TrataErro. If TrataErro returns, RetornaPedidos yields an empty list,
 * because the result is assigned only after the whole mapping finishes.
 */
using Evvavex.Serialization.Json;
using Evvavex.Util;
using Jalritor.Integracoes.ECommercesDelivery.AnotaMeuPedido.Model;
using Jalritor.Integracoes.ECommercesDelivery.Entidades;
using Jalritor.Util.API;
using Jalritor.Util.UI.Mensagens.Exception;
using System;
using System.Collections.Generic;
using System.Linq;
using System.Net;

namespace Jalritor.Integracoes.ECommercesDelivery.AnotaMeuPedido.Metodos
{
    internal class Pedido
    {
        /// <summary>
        /// Supplies the API key and web service address for every request, set once by the
        /// constructor.
        /// </summary>
        private ECommerceDeliveryConfiguracao _configuracao;

        public Pedido(ECommerceDeliveryConfiguracao configuracao)
        {
            _configuracao = configuracao;
        }

        public List<Entidades.Pedido> RetornaPedidos(PedidoFiltros filtros)
        {
            List<Entidades.Pedido> pedidosDelivery = new List<Entidades.Pedido>();

            try
            {
                PedidoResponse resultadoPesquisa = new PedidoResponse();
                // Must run before MontaJsonConsultarPedidos, which reads both dates through
                // .Value, so a missing date is reported as a business message instead.
                ValidaPeriodo(filtros.Pesquisa);
                var jsonRequest = MontaJsonConsultarPedidos(filtros.Pesquisa);
                resultadoPesquisa = PostConsultarPedidosPorData(jsonRequest);

                if(!resultadoPesquisa.sucesso)
                    throw new RegraDeNegocioException(string.Join(",", resultadoPesquisa.erros));

                // These ids are computed once, outside the mapping, and decide each option's
                // TipoOpcional. The first character of the option group's cod_sinc is parsed as
                // the type. When it equals the PizzaSabores id, item.ordem chooses: equal to the
                // PizzaSaborSalgado id gives salgado, and any other ordem gives doce. Otherwise
                // the leading digit stands as the type, so a group whose cod_sinc starts with "7"
                // gets 7 when 7 is not the PizzaSabores id. SelectMany flattens all groups' items
                // into one list, each taking its group's qtd_max.
                var idEnumPizzaSaborSalgado = EnumHelper.RetornaIdDoEnumerado(TipoOpcional.PizzaSaborSalgado);
                var idEnumPizzaSaborDoce = EnumHelper.RetornaIdDoEnumerado(TipoOpcional.PizzaSaborDoce);
                var idEnumPizzaSabores = EnumHelper.RetornaIdDoEnumerado(TipoOpcional.PizzaSabores);
                    
                // Each returned row becomes one Pedido, and its id fills both CodPedidoIntegracao
                // and NumeroPedido. FormasPagamento gathers every row with the same id, one entry
                // per row. Payment type is Dinheiro or Maquininha by id, else FormaNaoDefinida.
                // Online approval holds only for the PagSeguro Paga id. RetirarBalcao is true only
                // for RetirarEstabelecimento. LevarMaquinaCartao needs both Maquininha payment and
                // TeleEntrega delivery. The card type is Credito for the Credito id and Debito for
                // any other value.
                pedidosDelivery = resultadoPesquisa.dados.Select(ped => new Entidades.Pedido()
                    {
                        CodPedidoIntegracao = ped.id.ToString(),
                        NumeroPedido = ped.id.ToString(),
                        Status = ped.status,
                        StatusDescricao = ped.status_str,
                        Cliente = new PedidoCliente()
                        {
                            Cod = ped.id_pessoa,
                            Nome = ped.cli_nome,
                            Telefone = ped.cli_fone,
                            Email = ped.cli_email,
                            Endereco = new PedidoClienteEndereco()
                            {
                                EnderecoLogradouro = ped.end_logradouro,
                                EnderecoNumero = ped.end_numero,
                                EnderecoComplemento = ped.end_complemento,
                                Bairro = ped.end_bairro,
                                Cep = ped.end_cep,
                                IdIbge = ped.end_id_ibge,
                                PontoReferencia = ped.cli_ponto_referencia,
                                Cidade = ped.end_cidade,
                                Estado = ped.end_uf
                            }
                        },
                        DataCompra = ped.data_compra.Date(),
                        DataCompraFormatado = ped.data_compra_str.Data(FormatHelper.FormatData.DD_MM_YYYY).Date(),
                        QuantidadeItens = ped.qtd_itens.Decimal(),
                        TotalItens = ped.total_itens,
                        TotalPedido = ped.total_pedido,
                        FormasPagamento = resultadoPesquisa.dados
                            .Where(pedidos => pedidos.id == ped.id)
                            .Select(pedidos => new PedidoFormaPagamento()
                            {
                                TipoPagamento = pedidos.tipo_pagamento.Int() == EnumHelper.RetornaIdDoEnumerado(TipoPagamento.Dinheiro) ? TipoPagamentoDelivery.Dinheiro :
                                    pedidos.tipo_pagamento.Int() == EnumHelper.RetornaIdDoEnumerado(TipoPagamento.Maquininha) ? TipoPagamentoDelivery.Maquininha : TipoPagamentoDelivery.FormaNaoDefinida,
                                Descricao = pedidos.tipo_pagamento_str,
                                PagamentoOnlineAprovado = pedidos.pagseguro_status.Int() == EnumHelper.RetornaIdDoEnumerado(StatusPedidoPagSeguro.Paga)
                            }).ToList(),
                        FormaDeEnvio = EnumHelper.RetornaDescricaoDoEnumerado(EnumHelper.RetornaEnum<TipoEntrega>(ped.tipo_entrega), true),
                        RetirarBalcao = ped.tipo_entrega.Int() == EnumHelper.RetornaIdDoEnumerado(TipoEntrega.RetirarEstabelecimento),
                        LevarMaquinaCartao = ped.tipo_pagamento.Int() == EnumHelper.RetornaIdDoEnumerado(TipoPagamento.Maquininha) && ped.tipo_entrega.Int() == EnumHelper.RetornaIdDoEnumerado(TipoEntrega.TeleEntrega),
                        TaxaEntrega = ped.taxa_entrega,
                        Troco = ped.troco,
                        Descontos = new List<PedidoDescontos>()
                        {
                            new PedidoDescontos()
                            {
                                // Only the coupon discount is carried, always as exactly one
                                // entry, even when its value is zero.
                                Valor = ped.desconto_cupom
                            }
                        },
                        CodBandeiraCartao = ped.bandeira_cod_sinc.Int(),
                        BandeiraCartaoDescricao = ped.bandeira,
                        TipoBandeiraCartao = ped.tipo_bandeira.Int() == EnumHelper.RetornaIdDoEnumerado(TipoBandeiraCartao.Credito) ? TipoBandeiraCartao.Credito : TipoBandeiraCartao.Debito,
                        Itens = ped.itens.Select(itemPed => new PedidoItens()
                            {
                                IdItem = itemPed.id.ToString(),
                                CodPedido = itemPed.id_pedido,
                                CodProduto = itemPed.id_produto.ToString(),
                                CodProdutoIntegracao = itemPed.produto_cod_sinc,
                                Descricao = itemPed.nome,
                                QuantidadeLiquida = itemPed.qtd,
                                ValorUnitario = itemPed.preco_uni,
                                DescontoUnitario = itemPed.desconto_uni,
                                ValorTotalDesconto = itemPed.total_desconto,
                                ValorTotalItem = itemPed.total_item,
                                ValorTotalAdicionais = itemPed.total_adicionais,
                                Observacao = itemPed.obs,
                                UrlCompleta = itemPed.url_completa,
                                Opcionais = itemPed.opcionais.SelectMany(opcional => opcional.itens, (opcional, item) => new PedidoItensOpcional()
                                {
                                    IdItem = item.id,
                                    CodProduto = item.id_produto,
                                    CodProdutoOpcionalIntegracao = item.cod_sinc,
                                    TipoOpcional = opcional.cod_sinc.Substring(0, 1).Int() == idEnumPizzaSabores
                                        ? (item.ordem.Int() == idEnumPizzaSaborSalgado ? idEnumPizzaSaborSalgado : idEnumPizzaSaborDoce) : opcional.cod_sinc.Substring(0, 1).Int(),
                                    Descricao = item.descricao,
                                    ValorUnitario = item.vlr_adicional,
                                    Observacao = item.dados_adicionais,
                                    QuantidadeLiquida = item.quantidade,
                                    QuantidadeMaxima = opcional.qtd_max
                                }).ToList()
                                }).ToList()
                    }).ToList();
            }
            catch (WebException exceptionWeb)
            {
                AnotaMeuPedidoHelper.TrataErro(exceptionWeb);
            }
            catch (RegraDeNegocioException exceptionMensagem)
            {
                AnotaMeuPedidoHelper.TrataErro(exceptionMensagem);
            }

            // Stays empty when an error reached TrataErro and it returned normally.
            return pedidosDelivery;
        }

        public void AlterarStatusPedido(PedidoStatus pedidoDelivery)
        {
            try
            {
                var jsonResquest = MontaJsonAlterarStatusPedido(pedidoDelivery);

                PedidoResponse resultadoPesquisa = PostAlterarStatusPedido(jsonResquest);

                // The reply is read with the same PedidoResponse shape as the search, and only
                // sucesso and erros are used here.
                if (!resultadoPesquisa.sucesso)
                    throw new RegraDeNegocioException(string.Join(",", resultadoPesquisa.erros.ToArray()));
            }
            catch (WebException exceptionWeb)
            {
                AnotaMeuPedidoHelper.TrataErro(exceptionWeb);
            }
            catch (RegraDeNegocioException exceptionMensagem)
            {
                AnotaMeuPedidoHelper.TrataErro(exceptionMensagem);
            }
        }

        private string MontaJsonConsultarPedidos(PedidoDeliveryFiltrosPesquisa filtros)
        {
            ConsultarPedidoRequest jsonRequest = new ConsultarPedidoRequest();
            jsonRequest.chave_api = _configuracao.ChaveAPIAnotaMeuPedido;
            jsonRequest.pesquisa.status = filtros.Status.ToString();
            jsonRequest.pesquisa.data_inicial = filtros.DataInicial.Value;
            // The final date is rewritten as day-month-year text with " 23:59:59" appended and
            // parsed back, so the query covers the whole last day. A final date of day D at 08:00
            // is sent as D at 23:59:59, while the initial date is sent with its own time
            // unchanged.
            jsonRequest.pesquisa.data_final = (filtros.DataFinal.Value.Data(FormatHelper.FormatData.DD_MM_YYYY) + " 23:59:59").Date();
            return JsonHelper.SerializeObject(jsonRequest);
        }

        private string MontaJsonAlterarStatusPedido(PedidoStatus pedidoDelivery)
        {
            AlterarStatusPedidoRequest json = new AlterarStatusPedidoRequest();

            int status;
            // Both Entregue and EntregueRetiradaBalcao send the remote Entregue id. Any status not
            // listed here falls back to Aguardando.
            switch (pedidoDelivery.Status)
            {
                case PedidoDeliveryStatus.EmPreparacao:
                    status = EnumHelper.RetornaIdDoEnumerado(StatusPedido.EmPreparacao);
                    break;
                case PedidoDeliveryStatus.SaiuParaEntrega:
                    status = EnumHelper.RetornaIdDoEnumerado(StatusPedido.SaiuParaEntrega);
                    break;
                case PedidoDeliveryStatus.Entregue:
                    status = EnumHelper.RetornaIdDoEnumerado(StatusPedido.Entregue);
                    break;
                case PedidoDeliveryStatus.Cancelado:
                    status = EnumHelper.RetornaIdDoEnumerado(StatusPedido.Cancelado);
                    break;
                case PedidoDeliveryStatus.EntregueRetiradaBalcao:
                    status = EnumHelper.RetornaIdDoEnumerado(StatusPedido.Entregue);
                    break;
                default:
                    status = EnumHelper.RetornaIdDoEnumerado(StatusPedido.Aguardando);
                    break;
            }

            json.chave_api = _configuracao.ChaveAPIAnotaMeuPedido;
            json.dados.Add(new AlterarStatusPedidoDadosRequest()
            {
                id_pedido = !string.IsNullOrEmpty(pedidoDelivery.CodPedidoIntegracao) ? pedidoDelivery.CodPedidoIntegracao.ToString() : "",
                status = status.ToString()
            });
            return JsonHelper.SerializeObject(json);
        }

        /// <summary>
        /// The checks run in order, so when both dates are missing the general message is raised
        /// rather than the one for the initial date.
        /// </summary>
        private void ValidaPeriodo(PedidoDeliveryFiltrosPesquisa filtros)
        {
            if(filtros.DataInicial == null && filtros.DataFinal == null)
                throw new RegraDeNegocioException("Período não informado! Verifique.");

            if (filtros.DataInicial == null)
                throw new RegraDeNegocioException("Período inicial não informado! Verifique.");

            if (filtros.DataFinal == null )
                throw new RegraDeNegocioException("Período final não informado! Verifique.");
        }

        /// <summary>
        /// The reply is deserialized without checks here; callers inspect sucesso before using
        /// dados.
        /// </summary>
        private PedidoResponse PostConsultarPedidosPorData(string json)
        {
            Comunicacao comunicacao = new Comunicacao(_configuracao.WebService, "/consultarPedidosPorData");
            string result = comunicacao.PostJsonAsync(json);
            return JsonHelper.DeserializeObject<PedidoResponse>(result);
        }

        private PedidoResponse PostAlterarStatusPedido(string json)
        {
            Comunicacao comunicacao = new Comunicacao(_configuracao.WebService, "/alterarStatusPedido");
            string result = comunicacao.PostJsonAsync(json);
            return JsonHelper.DeserializeObject<PedidoResponse>(result);
        }
    }
}
