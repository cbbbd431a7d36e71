/*
 * Reads Hub2b orders and maps them onto the integration's own Pedido, Comprador, Endereco and
 * PedidoItem entities. RetornaPedidos pages through the Orders endpoint by recursion and collects
 * every page into one OrdersList before mapping it, while RetornaPedido fetches a single order by
 * code. Every request carries the bearer header built once in the constructor from the
 * configuration's access token. Errors, including ones raised while mapping, are passed to
 * Hub2bHelper.TrataErro, which throws, so callers get exceptions rather than the trailing null
 * returns.
 */
using Evvavex.Serialization.Json;
using Evvavex.Util;
using Jalritor.Integracoes.ECommerces.Entidades;
using Jalritor.Integracoes.ECommerces.Hub2b.Model;
using Jalritor.Util.API;
using Jalritor.Util.API.Entidades;
using System;
using System.Collections.Generic;
using System.Linq;
using System.Net;
using Teste = Jalritor.Integracoes.ECommerces.Entidades;


namespace Jalritor.Integracoes.ECommerces.Hub2b.Metodos
{
    internal class Pedido
    {
        private Teste.ECommerceConfiguracao _eCommerceConfiguracao;
        /// <summary>
        /// Built once from the token present at construction. A token renewed later in the
        /// configuration is not picked up by this instance.
        /// </summary>
        private ParameterHeader _parameterHeader;

        public Pedido(Teste.ECommerceConfiguracao configuracao)
        {
            _eCommerceConfiguracao = configuracao;
            _parameterHeader = new ParameterHeader() { Name = "Authorization", Value = "Bearer " + _eCommerceConfiguracao.AccessTokenHub2b };
            // ServicePointManager.SecurityProtocol is process-wide, so constructing a Pedido
            // switches every later connection in the process to TLS 1.2.
            System.Net.ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls12;
        }

        /// <summary>
        /// Fetches every page that matches the filters and maps them in one pass. Unlike
        /// RetornaPedido, this mapping leaves TipoStatus, Situacao and ProdutoVariante unset.
        /// </summary>
        public PedidoRetorno RetornaPedidos(Teste.PedidoFiltros pedidoFiltros)
        {
            try
            {
                // RetornaTodosPedidos overwrites PaginaCorrente and RegistrosPorPagina on the
                // caller's filter object. The Pagina and RegistrosPorPagina reported below are
                // therefore the last page fetched and 100: with 250 orders they come out as 2 and
                // 100.
                var todosPedidos = RetornaTodosPedidos(pedidoFiltros);
                // Id and Numero both come from reference.id, and DataCriacao comes from
                // status.updatedDate. TipoPessoa is fixed at PessoaFisica whatever the document
                // number holds, and EnderecoDefault repeats the shipping address and adds the
                // customer's telephone.
                return new PedidoRetorno()
                {
                    ListaPedidos = todosPedidos.response.Select(order => new Teste.Pedido()
                    {
                        Id = order.reference.id.ToString(),
                        Numero = order.reference.id.ToString(),
                        DataCriacao = FormatHelper.Data(order.status.updatedDate).Date(),
                        ValorFrete = order.shipping.price,
                        CompradorNome = order.customer.name,
                        CompradorTelefone = order.customer.telephone,
                        CompradorCPFCNPJ = order.customer.documentNumber,
                        ValorTotal = order.payment.totalAmountPlusShipping,
                        Status = order.status.status,
                        Comprador = new Teste.Comprador()
                        {
                            Nome = order.customer.name,
                            CPF = order.customer.documentNumber,
                            Email = order.customer.email,
                            TipoPessoa = Teste.TipoPessoa.PessoaFisica,
                            EnderecoPagamento = new Teste.Endereco()
                            {
                                Cidade = order.payment.address.city,
                                Bairro = order.payment.address.neighborhood,
                                Estado = order.payment.address.state,
                                CEP = order.payment.address.zipCode,
                                Complemento = order.payment.address.additionalInfo,
                                PontoReferencia = order.payment.address.reference,
                                Numero = order.payment.address.number,
                                Logradouro = order.payment.address.address
                            },

                            EnderecoEntrega = new Teste.Endereco()
                            {
                                Cidade = order.shipping.address.city,
                                Bairro = order.shipping.address.neighborhood,
                                Estado = order.shipping.address.state,
                                CEP = order.shipping.address.zipCode,
                                Complemento = order.shipping.address.additionalInfo,
                                PontoReferencia = order.shipping.address.reference,
                                Numero = order.shipping.address.number,
                                Logradouro = order.shipping.address.address,
                            },

                            EnderecoDefault = new Teste.Endereco()
                            {
                                Cidade = order.shipping.address.city,
                                Bairro = order.shipping.address.neighborhood,
                                Estado = order.shipping.address.state,
                                CEP = order.shipping.address.zipCode,
                                Complemento = order.shipping.address.additionalInfo,
                                PontoReferencia = order.shipping.address.reference,
                                Numero = order.shipping.address.number,
                                Telefone = order.customer.telephone,
                                Logradouro = order.shipping.address.address,
                            },
                        },

                        ListaPedidoItens = order.products.Select(item => new Teste.PedidoItem()
                        {                            
                            CodigoIntegracao = item.sku,
                            Nome = item.name,
                            Quantidade = item.quantity,
                            Preco = item.price,
                            SKU = item.sku                       
                        }).ToList()
                    }).ToList(),

                    TotalPedidos = todosPedidos.totalObjects,
                    Pagina = pedidoFiltros.PaginaCorrente,
                    RegistrosPorPagina = pedidoFiltros.RegistrosPorPagina
                };
            }
            catch (WebException ex)
            {
                // TrataErro throws on every path. A null nested object in an order surfaces as an
                // exception in the general catch below.
                Hub2bHelper.TrataErro(ex);
            }
            catch (Exception ex) 
            { 
                Hub2bHelper.TrataErro(ex); 
            }
            // Not reached in practice, because both catches call TrataErro, which always throws.
            return null;
        }

        /// <summary>
        /// Fetches one order by filtros.CodigoPedido. Only this mapping derives TipoStatus,
        /// Situacao and the per-item ProdutoVariante flag.
        /// </summary>
        public Teste.Pedido RetornaPedido(Teste.PedidoFiltros filtros)
        {
            try
            {
                var order = GetOrder(filtros);
                
                // The status checks are lowercase substring tests. "Completed" gives Aprovado and
                // Ativo, "Canceled" gives Default and Cancelado, and any other status gives
                // Default and Ativo. A null status throws and goes to TrataErro. An item counts as
                // a variant when groupers.parentSKU is non-empty, and a missing groupers object
                // gives false instead of an error.
                return new Teste.Pedido()
                {
                    Id = order.reference.id.ToString(),
                    Numero = order.reference.id.ToString(),
                    DataCriacao = FormatHelper.Data(order.status.updatedDate).Date(),
                    ValorFrete = order.shipping.price,
                    CompradorNome = order.customer.name,
                    CompradorTelefone = order.customer.telephone,
                    CompradorCPFCNPJ = order.customer.documentNumber,
                    ValorTotal = order.payment.totalAmountPlusShipping,
                    Status = order.status.status,
                    TipoStatus = order.status.status.ToLower().Contains("completed") ? Teste.TipoStatus.Aprovado : Teste.TipoStatus.Default,
                    Situacao = order.status.status.ToLower().Contains("canceled") ? Teste.TipoSituacao.Cancelado : Teste.TipoSituacao.Ativo,                    
                    Comprador = new Teste.Comprador()
                    {
                        Nome = order.customer.name,
                        CPF = order.customer.documentNumber,
                        Email = order.customer.email,
                        TipoPessoa = Teste.TipoPessoa.PessoaFisica,
                        EnderecoPagamento = new Teste.Endereco()
                        {
                            Cidade = order.payment.address.city,
                            Bairro = order.payment.address.neighborhood,
                            Estado = order.payment.address.state,
                            CEP = order.payment.address.zipCode,
                            Complemento = order.payment.address.additionalInfo,
                            PontoReferencia = order.payment.address.reference,
                            Numero = order.payment.address.number,
                            Logradouro = order.payment.address.address
                        },

                        EnderecoEntrega = new Teste.Endereco()
                        {
                            Cidade = order.shipping.address.city,
                            Bairro = order.shipping.address.neighborhood,
                            Estado = order.shipping.address.state,
                            CEP = order.shipping.address.zipCode,
                            Complemento = order.shipping.address.additionalInfo,
                            PontoReferencia = order.shipping.address.reference,
                            Numero = order.shipping.address.number,
                            Logradouro = order.shipping.address.address,
                        },

                        EnderecoDefault = new Teste.Endereco()
                        {
                            Cidade = order.shipping.address.city,
                            Bairro = order.shipping.address.neighborhood,
                            Estado = order.shipping.address.state,
                            CEP = order.shipping.address.zipCode,
                            Complemento = order.shipping.address.additionalInfo,
                            PontoReferencia = order.shipping.address.reference,
                            Numero = order.shipping.address.number,
                            Telefone = order.customer.telephone,
                            Logradouro = order.shipping.address.address,
                        },
                    },

                    ListaPedidoItens = order.products.Select(item => new Teste.PedidoItem()
                    {                        
                        CodigoIntegracao = item.sku,
                        Nome = item.name,
                        Quantidade = item.quantity,
                        Preco = item.price,
                        SKU = item.sku,
                        ProdutoVariante = !string.IsNullOrEmpty(item.groupers?.parentSKU)
                    }).ToList()
                };             
            }
            catch (WebException ex) 
            { 
                Hub2bHelper.TrataErro(ex); 
            }
            catch (Exception ex) 
            { 
                Hub2bHelper.TrataErro(ex); 
            }
            
            return null;
        }

        /// <summary>
        /// Fetches pages of 100 orders by recursion and appends each later page to the first page's
        /// response list, which is the list returned. A totalRegistros of 0 marks the first call,
        /// where the expected total is taken from totalObjects. Later calls receive the count still
        /// missing.
        /// </summary>
        private OrdersList RetornaTodosPedidos(Teste.PedidoFiltros pedidoFiltros, int paginaCorrente = 0, int totalRegistros = 0)
        {
            // Changes the caller's filter: the page size is forced to 100 whatever was requested,
            // and the page number follows the recursion.
            pedidoFiltros.RegistrosPorPagina = 100;
            pedidoFiltros.PaginaCorrente = paginaCorrente;
            // The request is built from these filter values, so they must be set before this call.
            var listaPedidos = GetOrders(pedidoFiltros);

            if (totalRegistros == 0)
                totalRegistros = listaPedidos.totalObjects;
            
            // With 250 orders, page 0 returns 100 and the next call expects 150; page 1 returns
            // 100 and the next expects 50; page 2 returns 50 and recursion stops. A page that
            // comes back short of the expected count triggers yet another request, unless it is empty.
            if (listaPedidos.response.Count > 0 && listaPedidos.response.Count < totalRegistros)
                listaPedidos.response.AddRange(RetornaTodosPedidos(pedidoFiltros, pedidoFiltros.PaginaCorrente + 1, totalRegistros - listaPedidos.response.Count).response);
            else
                return listaPedidos;

            // Reached after the later pages have been appended. Both branches return the same
            // first-page list.
            return listaPedidos;
        }

        /// <summary>
        /// Sends GET Orders/{CodigoPedido} with the bearer header and deserializes the body
        /// straight into a single Order.
        /// </summary>
        private Order GetOrder(Teste.PedidoFiltros filtros)
        {
            Comunicacao comunicacao = new Comunicacao(_eCommerceConfiguracao.WebService, $"Orders/{filtros.CodigoPedido}", "");

            string response = comunicacao
                .asParameterHeader(_parameterHeader)
                .GetAsync();

            return JsonHelper.DeserializeObject<Order>(response);
        }

        /// <summary>
        /// Sends GET Orders with the query built from the filters. The reply holds one page plus
        /// totalObjects, the total that drives the paging in RetornaTodosPedidos.
        /// </summary>
        private OrdersList GetOrders(Teste.PedidoFiltros pedidoFiltros)
        {
            Comunicacao comunicacao = new Comunicacao(_eCommerceConfiguracao.WebService, "Orders", "");
            
            string response = comunicacao
                .asParameterHeader(_parameterHeader)
                .GetAsync(MontaFiltrosConsultaPedidos(pedidoFiltros));

            return JsonHelper.DeserializeObject<OrdersList>(response);
        }

        private Dictionary<string, object> MontaFiltrosConsultaPedidos(Teste.PedidoFiltros pedidoFiltros)
        {
            var filtros = new Dictionary<string, object>();

            // limit and offset are sent only when the requested page would run past the first 100
            // records. With 100 per page, page 0 gives 1 × 100 = 100, which is not above 100, so
            // no paging parameters go out and the endpoint's default page applies. Page 1 gives
            // 200 and sends limit 100, offset 100. Page 2 sends offset 200.
            if ((pedidoFiltros.PaginaCorrente + 1) * pedidoFiltros.RegistrosPorPagina > 100)
            {
                filtros.Add("limit", pedidoFiltros.RegistrosPorPagina);
                filtros.Add("offset", (pedidoFiltros.PaginaCorrente) * pedidoFiltros.RegistrosPorPagina);
            }

            // The status is passed through as given, under the statuses parameter. An empty status
            // means no status filter.
            if (!string.IsNullOrEmpty(pedidoFiltros.Status))
                filtros.Add("statuses", pedidoFiltros.Status);

            // A null or DateTime.MinValue start date means no lower bound. Otherwise the date is
            // turned into text, read back by the string Date() extension and sent as
            // year-month-day with no time.
            if (pedidoFiltros.DataInicial != null && pedidoFiltros.DataInicial != DateTime.MinValue)
                filtros.Add("purchaseFrom", pedidoFiltros.DataInicial.ToString().Date().ToString("yyyy-MM-dd"));

            // The same rule applies to the upper bound, sent as purchaseTo.
            if (pedidoFiltros.DataFinal != null && pedidoFiltros.DataFinal != DateTime.MinValue)
                filtros.Add("purchaseTo", pedidoFiltros.DataFinal.ToString().Date().ToString("yyyy-MM-dd"));
            
            return filtros;
        }
    }
}
