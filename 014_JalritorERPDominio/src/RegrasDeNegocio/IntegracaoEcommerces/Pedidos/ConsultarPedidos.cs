/*
 * Fetches a page of orders through the e-commerce record and flags those whose codes are already
 * stored as integrated for that e-commerce. Where status mappings exist, it replaces each order's
 * e-commerce status with the mapped system status. A second method takes a partner's order list
 * and attaches the ERP pre-sale code found in the integrated-orders table. Both methods read
 * through the same database context, which the constructor takes from the caller or creates.
 */
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Integracoes.ECommerces.Entidades;
using System;
using System.Collections.Generic;
using System.Linq;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.IntegracaoEcommerces.Pedidos
{
    public class ConsultarPedidos
    {
        /// <summary>
        /// Context used for every query in both methods; it is set once in the constructor.
        /// </summary>
        private DataBaseEntities db;
        /// <summary>
        /// E-commerce record whose own ConsultarPedidos call supplies the orders and the
        /// PossuiMaisItens flag.
        /// </summary>
        private TAB_ECommerce _tabECommerce;
        /// <summary>
        /// Passing a context lets the caller share it with other work; with null a new one is
        /// created, so db is never null afterwards.
        /// </summary>
        public ConsultarPedidos(TAB_ECommerce tabECommerce, DataBaseEntities db = null)
        {
            if (db != null)
                this.db = db;
            else
                this.db = new DataBaseEntities();

            _tabECommerce = tabECommerce;
        }
        /// <summary>
        /// Result order puts integrated orders first. Example: the API returns A, B, C and only B
        /// is stored for filtros.CodEcommerce, so the list is B, A, C with Integrado true only for
        /// B.
        /// </summary>
        public PedidosResultado ConsultarPedidosDoEcommerceAPI(PedidoFiltros filtros)
        {
            var ret = _tabECommerce.ConsultarPedidos(filtros);
            // Only the codes in this page are checked, so the lookup below is limited to the
            // orders just fetched.
            List<string> codPedidosAPI = ret.Pedidos.Select(ped => ped.Id).ToList();
            // Contains on the in-memory list becomes an IN filter in the generated query.
            var codPedidosIntegrados = db.TAB_ECommerceCodPedidoIntegradoEcommerce.Where(x => x.TAB_ECommerce.CodECommerceIntegracao == filtros.CodEcommerce && codPedidosAPI.Contains(x.CodPedido)).Select(x => x.CodPedido).ToList();

            // Loads all status mappings for this e-commerce at once so the matching below runs in
            // memory.
            var statusIntegracao = db.TAB_ECommerceStatusIntegracao.Where(x => x.TAB_ECommerce.TAB_ECommerceIntegracao.CodEcommerceIntegracao == filtros.CodEcommerce).ToList();

            // Each split keeps the API order within its group; the two groups together cover every
            // returned order exactly once.
            var pedidosIntegrados = ret.Pedidos.Where(ped => codPedidosIntegrados.Contains(ped.Id));
            var pedidosNaoIntegrados = ret.Pedidos.Where(ped => !codPedidosIntegrados.Contains(ped.Id));

            var pedidos = pedidosIntegrados.Concat(pedidosNaoIntegrados)
                                            .Select(ped => new Pedido
                                            {
                                                Id = ped.Id,
                                                Numero = ped.Numero,
                                                CompradorNome = ped.CompradorNome,
                                                CompradorTelefone = ped.CompradorTelefone,
                                                CompradorCPFCNPJ = ped.CompradorCPFCNPJ,
                                                DataCriacaoString = ped.DataCriacao.ToString(),
                                                Status = ped.Status,
                                                ValorTotal = ped.ValorTotal,
                                                Integrado = codPedidosIntegrados.Contains(ped.Id) ? true : false,
                                                CodigoRastreio = ped.CodigoRastreio,
                                                CodigoRastreioIntegradoEcommerce = ped.CodigoRastreioIntegradoEcommerce,
                                                CodPedidoPreVendaERP = ped.CodPedidoPreVendaERP,
                                                DataUltimaAlteracao = ped.DataUltimaAlteracao
                                            }).ToList();
            // With no mappings, the list keeps the e-commerce statuses unchanged.
            if (statusIntegracao.Count > 0)
            {
                // Cross join acting as a left join: an order with no matching mapping is paired
                // with an empty mapping and kept. An order whose status matches two mappings
                // appears twice.
                pedidos = (from ped in pedidos
                           from status in statusIntegracao.Where(x => x.StatusIntegracao.ToLower() == ped.Status.ToLower())
                                                          .DefaultIfEmpty(new TAB_EcommerceStatusIntegracao())
                           select new Pedido
                           {
                               Id = ped.Id,
                               Numero = ped.Numero,
                               CompradorNome = ped.CompradorNome,
                               CompradorTelefone = ped.CompradorTelefone,
                               CompradorCPFCNPJ = ped.CompradorCPFCNPJ,
                               DataCriacaoString = ped.DataCriacao.ToString(),
                               Status = !string.IsNullOrWhiteSpace(status.StatusSistema ?? "") ? status.StatusSistema ?? "" : ped.Status,
                               ValorTotal = ped.ValorTotal,
                               Integrado = codPedidosIntegrados.Contains(ped.Id) ? true : false,
                               CodigoRastreio = ped.CodigoRastreio,
                               CodigoRastreioIntegradoEcommerce = ped.CodigoRastreioIntegradoEcommerce,
                               CodPedidoPreVendaERP = ped.CodPedidoPreVendaERP,
                               DataUltimaAlteracao = ped.DataUltimaAlteracao
                           }).ToList();
            }

            // PossuiMaisItens is passed through from the e-commerce result, so callers can ask for
            // the next page.
            return new PedidosResultado
            {
                Pedidos = pedidos,
                PossuiMaisItens = ret.PossuiMaisItens
            };
        }
        /// <summary>
        /// Returns a new Pedido for each input order, copying its fields and adding
        /// CodPedidoPreVendaERP from the database, or 0 when none is found.
        /// </summary>
        public List<Pedido> ConsultarPedidosParceirosDoBanco(List<Pedido> pedidosParceiros)
        {
            // Reads the whole integrated-orders table, for every e-commerce, without change
            // tracking, and turns a null pre-sale code into 0.
            var queryPedidosPreVendas =
                 db.TAB_ECommerceCodPedidoIntegradoEcommerce.AsNoTracking()
                    .Select(x => new Integracoes.ECommerces.Entidades.Pedido
                    {
                        Id = x.CodPedido,
                        CodPedidoPreVendaERP = x.CodPedidoPreVendaERP ?? 0
                    }).ToList();

            // Left join on the order Id: an input order with no stored row yields a null ped, and
            // one whose Id is stored twice appears twice.
            var pedidos = (from PedEcom in pedidosParceiros
                           from ped in queryPedidosPreVendas.Where(x => x.Id == PedEcom.Id).DefaultIfEmpty()
                           select new Pedido
                           {
                               // Orders never integrated get 0, the same value used for a stored
                               // row with a null pre-sale code.
                               CodPedidoPreVendaERP = ped == null ? 0 : ped.CodPedidoPreVendaERP,
                               CNPJIntermediador = PedEcom.CNPJIntermediador,
                               CodFuncionarios = PedEcom.CodFuncionarios,
                               CodigoFuncionarioIntegracao = PedEcom.CodigoFuncionarioIntegracao,
                               CodigoNaturezaOperacaoIntegracao = PedEcom.CodigoNaturezaOperacaoIntegracao,
                               Comprador = PedEcom.Comprador,
                               CompradorCPFCNPJ = PedEcom.CompradorCPFCNPJ,
                               CompradorNome = PedEcom.CompradorNome,
                               CompradorTelefone = PedEcom.CompradorTelefone,
                               CpfConsumidorFinal = PedEcom.CpfConsumidorFinal,
                               DataCriacao = PedEcom.DataCriacao,
                               DataUltimaAlteracao = PedEcom.DataUltimaAlteracao,
                               Id = PedEcom.Id,
                               IdentificacaoCadastroIntermediador = PedEcom.IdentificacaoCadastroIntermediador,
                               ImportarInformacoesClientesLetraMaiuscula = PedEcom.ImportarInformacoesClientesLetraMaiuscula,
                               Integrado = PedEcom.Integrado,
                               ListaPedidoItens = PedEcom.ListaPedidoItens,
                               Numero = PedEcom.Numero,
                               Observacoes = PedEcom.Observacoes,
                               PossuiPagamentoOnlineNaoAprovado = PedEcom.PossuiPagamentoOnlineNaoAprovado,
                               Situacao = PedEcom.Situacao,
                               Status = PedEcom.Status,
                               TipoFrete = PedEcom.TipoFrete,
                               TipoStatus = PedEcom.TipoStatus,
                               Transportador = PedEcom.Transportador,
                               ValorAcrescimos = PedEcom.ValorAcrescimos,
                               ValorDescontos = PedEcom.ValorDescontos,
                               ValorFrete = PedEcom.ValorFrete,
                               ValorTotal = PedEcom.ValorTotal,
                               VerificarConfiguracaoTelefoneObrigatorio = PedEcom.VerificarConfiguracaoTelefoneObrigatorio
                           }).ToList();

            return pedidos.ToList();
        }
    }
}
