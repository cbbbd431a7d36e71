/*
 * Turns an order received from a store into a pre-sale, reusing GravarPedidoECommerce's static
 * helpers for client, salesperson, operation nature and product links. Grava resolves the client
 * first because the duplicate check is keyed on it. It then builds the pre-sale with its items,
 * saves, replaces the payments and passes the items' products to
 * IntegrarPedidos.GravaProdutoAlteracaoDisponivel before a final save. Unlike the sales-order
 * path, no table is reserved, no code or number is drawn here, and payments wait for that final
 * save.
 */
using System;
using System.Linq;
using Evvavex.Util;
using Jalritor.ERP.Dominio.RegrasDeNegocio.IntegracaoEcommerces.Pedidos;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Integracoes.ECommerces.Entidades;
using Jalritor.Util.UI.Mensagens.Exception;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Pedido.PedidosECommerce
{
    /// <summary>
    /// Saves an e-commerce order as a pre-sale (TAB_PreVenda) with its items and payments, for the
    /// client IntegrarPedidos resolved or registered from the order's buyer, at the store's entry
    /// status.
    /// </summary>
    public class GravarPreVendaECommerce
    {
        private DataBaseEntities _db;

        public GravarPreVendaECommerce(DataBaseEntities db = null)
        {
            _db = db ?? new DataBaseEntities();
        }

        /// <summary>
        /// An order of the same client with the same store number, not cancelled, is refused. The
        /// items' products come from their links to the store's products, as for an order.
        /// </summary>
        public TAB_PreVenda Grava(Jalritor.Integracoes.ECommerces.Entidades.Pedido pedido, TAB_ECommerce ecommerce)
        {
            try
            {
                // The client comes first because the duplicate check below is per client.
                int codClientes = GravarPedidoECommerce.RetornaCodCliente(_db, pedido, ecommerce);

                // Duplicates are keyed on client and store number (NumeroOrigem), not on the
                // store's order id, and cancelled pre-sales (Situacao "C") are ignored. The int?
                // projection makes a miss yield null.
                var codPreVendaExistente = _db.TAB_PreVenda.Where(x => x.CodClientes == codClientes && x.NumeroOrigem == pedido.Numero && x.Situacao != "C").Select(x => (int?)x.Cod).FirstOrDefault();
                if (codPreVendaExistente.HasValue)
                    throw new RegraDeNegocioException("Pedido " + pedido.Numero + " do e-commerce já integrado na pré-venda " + codPreVendaExistente + ".");

                GravarPedidoECommerce.VinculaProdutos(_db, ref pedido, ecommerce.Cod);

                // Data keeps the time of day here, unlike the sales order, which falls back to the
                // date only.
                var agora = DateTime.Now;
                // Status starts at the store's configured entry status. TotalVenda is the store's
                // total, not recomputed from the items.
                var tabPreVenda = new TAB_PreVenda
                {
                    Data = pedido.DataCriacao == DateTime.MinValue ? agora : pedido.DataCriacao,
                    CodEmpresas = ecommerce.CodEmpresas,
                    CodClientes = codClientes,
                    CodFuncionarios = GravarPedidoECommerce.RetornaCodFuncionarios(_db, pedido, ecommerce.Cod),
                    CodNaturezaOperacao = GravarPedidoECommerce.RetornaCodNaturezaOperacao(_db, pedido, ecommerce),
                    Status = ecommerce.CodPreVendaConfiguradorStatusEntrada,
                    DataInclusaoStatus = agora,
                    Situacao = "N",
                    Observacoes = pedido.Observacoes,
                    NumeroOrigem = pedido.Numero,
                    ValorFrete = pedido.ValorFrete,
                    ValorDesconto = pedido.ValorDescontos,
                    TotalVenda = pedido.ValorTotal,
                    DataUltimaAlteracao = agora,
                    CodUsuariosUltimaAlteracao = _db.SessionUser?.Cod,
                    DataUltimaIntegracao = agora
                };

                // Items carry the company code and get no sequence number. Total rounds quantity ×
                // price to 2 places, e.g. 3 × 2.50 gives 7.50.
                foreach (var pedidoItem in pedido.ListaPedidoItens)
                {
                    tabPreVenda.TAB_PreVendaItens.Add(new TAB_PreVendaItens
                    {
                        CodEmpresas = ecommerce.CodEmpresas,
                        CodProdutos = pedidoItem.CodProdutos,
                        Quantidade = pedidoItem.Quantidade,
                        Preco = pedidoItem.Preco,
                        DescontoPercentual = pedidoItem.DescontoPercentual,
                        Total = ConversorHelper.Round(pedidoItem.Quantidade * pedidoItem.Preco, 2),
                        CodUsuarios = _db.SessionUser?.Cod
                    });
                }

                _db.TAB_PreVenda.Add(tabPreVenda);
                // The pre-sale and items are saved before the payments, which are keyed by
                // tabPreVenda.Cod as it stands after this save.
                _db.SaveChanges();

                if (pedido.Pagamentos != null)
                    GravarFormasPagamento(pedido, tabPreVenda.Cod, ecommerce.Cod);

                IntegrarPedidos.GravaProdutoAlteracaoDisponivel(pedido.ListaPedidoItens.Select(x => x.CodProdutos).Distinct().ToList(), _db);
                // This save also writes the payment rows and removals queued by
                // GravarFormasPagamento.
                _db.SaveChanges();

                return tabPreVenda;
            }
            catch (RegraDeNegocioException ex)
            {
                // Only business errors are wrapped, and other exceptions pass through unchanged.
                throw new RegraDeNegocioException(ex.Message, ex);
            }
        }

        /// <summary>
        /// Replaces the pre-sale's payments with the order's store payments, mapped through the
        /// store's payment forms (TAB_EcommerceFormasPagamento) into installments. Nothing is saved
        /// here: the caller's SaveChanges writes them.
        /// </summary>
        public void GravarFormasPagamento(Jalritor.Integracoes.ECommerces.Entidades.Pedido pedido, int codDocumento, int codEcommerce)
        {
            var formasPagamento = new IntegrarPedido(new ECommerceConfiguracao { Cod = codEcommerce }, _db).MontaFormasPagamentoDocumentoEcommerce(pedido);

            // Existing rows are removed first, so calling again replaces the payments instead of
            // doubling them.
            _db.TAB_PreVendaFormasPagamento.RemoveRange(_db.TAB_PreVendaFormasPagamento.Where(x => x.CodPreVenda == codDocumento));

            foreach (var forma in formasPagamento)
            {
                // Tipo comes from TipoPreVendaFormasPagamento, the pre-sale counterpart of the
                // order's payment type. The rows are only added to the context here.
                _db.TAB_PreVendaFormasPagamento.Add(new TAB_PreVendaFormasPagamento
                {
                    CodPreVenda = codDocumento,
                    Tipo = forma.TipoPreVendaFormasPagamento,
                    CodBancos = forma.CodBancos,
                    CodBandeirasCartao = forma.CodBandeirasCartao,
                    CodMeiosPagamentos = forma.CodMeiosPagamentos,
                    Valor = forma.Valor,
                    NSU = forma.NSU,
                    Data = forma.Data,
                    ParcelaCartao = forma.ParcelaCartao,
                    TotalParcelaCartao = forma.TotalParcelaCartao,
                    TipoCartao = (byte?)forma.TipoCartao
                });
            }
        }
    }
}
