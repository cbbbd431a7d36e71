/*
 * Turns an order received from a store into a sales order. Grava refuses a duplicate, resolves the
 * client and maps each item to an ERP product. It then reserves TAB_Pedidos, draws the next code
 * and number, and saves the header with its items. Next it replaces the payments and passes the
 * items' products to IntegrarPedidos.GravaProdutoAlteracaoDisponivel. VinculaProdutos writes
 * CodProdutos and CodProdutosGradeTipo into the incoming items, and everything after it reads
 * those values. The static helpers are shared with GravarPreVendaECommerce, all work goes through
 * one context, and the reservation is released in finally on every exit.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using Evvavex.Util;
using Jalritor.ERP.Dominio.RegrasDeNegocio.IntegracaoEcommerces.Pedidos;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Pedido.Pagamento;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Pedido.Pagamento.Entidades;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Pedido.PedidosECommerce.Entidades;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Integracoes.ECommerces.Entidades;
using Jalritor.Util.UI.Mensagens.Exception;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Pedido.PedidosECommerce
{
    /// <summary>
    /// Saves an e-commerce order as a sales order (TAB_Pedidos, Tipo "V") with its items and
    /// payments, for the client IntegrarPedidos resolved or registered from the order's buyer.
    /// </summary>
    public class GravarPedidoECommerce
    {
        /// <summary>
        /// Not readonly: TabelasEmUso.Reservar and Liberar receive this field by ref.
        /// </summary>
        private DataBaseEntities _db;

        public GravarPedidoECommerce(DataBaseEntities db = null)
        {
            _db = db ?? new DataBaseEntities();
        }

        /// <summary>
        /// An order the store already handed over (same store and order id, not cancelled) is
        /// refused. The items' products come from their links to the store's products; without
        /// grade control a product's variant lines become one line.
        /// </summary>
        public TAB_Pedidos Grava(Jalritor.Integracoes.ECommerces.Entidades.Pedido pedido, TAB_ECommerce ecommerce)
        {
            try
            {
                // A cancelled order (Situacao "C") with the same store id does not block a new
                // import. The projection to int? makes a miss yield null instead of 0.
                var codPedidoExistente = _db.TAB_Pedidos.Where(x => x.CodECommerce == ecommerce.Cod && x.IntegracaoID == pedido.Id && x.Situacao != "C").Select(x => (int?)x.Cod).FirstOrDefault();
                if (codPedidoExistente.HasValue)
                    throw new RegraDeNegocioException("Pedido " + pedido.Numero + " do e-commerce já integrado no pedido " + codPedidoExistente + ".");

                // The client is resolved before anything is reserved or written, so a missing
                // client fails without side effects.
                int codClientes = RetornaCodCliente(_db, pedido, ecommerce);
                // pedido goes by ref, so after this call the caller's variable holds the linked
                // items. It also holds any order object the merge step assigns.
                VinculaProdutos(_db, ref pedido, ecommerce.Cod);

                // The reservation is taken just before the next Cod and Numero are read from the
                // table. It is held until finally releases it, after the order and payments are
                // saved.
                TabelasEmUso.Reservar(ref _db, new List<string> { "TAB_Pedidos" }, 0, 300);

                // One timestamp feeds HoraEmissao, DataCriacao and DataUltimaIntegracao so they
                // agree. When the store sent no creation date (DateTime.MinValue), Data falls back
                // to today's date without time.
                var agora = DateTime.Now;
                // Numero is the highest sales-order Numero of the same company plus one, so 41
                // gives 42 and no orders gives 1. ValorTotalProdutos rounds each item to 2 places
                // before summing: 2 × 10.50 plus 1 × 5.00 gives 26.00. ValorLiquido is the store's
                // total, not recomputed, and CodUsuariosCriacao is null without a session user.
                var tabPedidos = new TAB_Pedidos
                {
                    Cod = _db.NovoCodigoSequencial_Int("TAB_Pedidos", "Cod"),
                    Numero = (_db.TAB_Pedidos.Where(x => x.Tipo == "V" && x.CodEmpresas == ecommerce.CodEmpresas).Max(x => x.Numero) ?? 0) + 1,
                    Tipo = "V",
                    Situacao = "N",
                    CodEmpresas = ecommerce.CodEmpresas,
                    CodClientes = codClientes,
                    CodFuncionarios = RetornaCodFuncionarios(_db, pedido, ecommerce.Cod),
                    CodNaturezaOperacao = RetornaCodNaturezaOperacao(_db, pedido, ecommerce),
                    Data = pedido.DataCriacao == DateTime.MinValue ? agora.Date : pedido.DataCriacao,
                    HoraEmissao = agora.ToString("HH:mm"),
                    ValorFrete = pedido.ValorFrete,
                    Descontos = pedido.ValorDescontos,
                    Acrescimos = pedido.ValorAcrescimos,
                    ValorTotalProdutos = pedido.ListaPedidoItens.Sum(x => ConversorHelper.Round(x.Quantidade * x.Preco, 2)),
                    ValorLiquido = pedido.ValorTotal,
                    Observacoes = pedido.Observacoes,
                    CodECommerce = ecommerce.Cod,
                    IntegracaoID = pedido.Id,
                    NumeroOrigem = pedido.Numero,
                    IntegradoECommerce = true,
                    CNPJIntermediador = pedido.CNPJIntermediador,
                    IdentificacaoCadastroIntermediador = pedido.IdentificacaoCadastroIntermediador,
                    CodUsuariosCriacao = _db.SessionUser?.Cod,
                    DataCriacao = agora,
                    DataUltimaIntegracao = agora
                };

                // Item numbers start at 1 and follow ListaPedidoItens as it stands after linking
                // and any merge.
                int item = 1;
                foreach (var pedidoItem in pedido.ListaPedidoItens)
                {
                    // ValorTotal uses the same per-item rounding as the header sum, so the items
                    // add up exactly to ValorTotalProdutos.
                    tabPedidos.TAB_PedidosItens.Add(new TAB_PedidosItens
                    {
                        Item = item++,
                        CodProdutos = pedidoItem.CodProdutos,
                        Quantidade = pedidoItem.Quantidade,
                        ValorUnidade = pedidoItem.Preco,
                        PrecoTabela = pedidoItem.PrecoTabela,
                        PercentualDesconto = pedidoItem.DescontoPercentual,
                        ValorTotal = ConversorHelper.Round(pedidoItem.Quantidade * pedidoItem.Preco, 2),
                        CodUsuarios = _db.SessionUser?.Cod
                    });
                }

                _db.TAB_Pedidos.Add(tabPedidos);
                // The order and items are written before the payments, whose rows refer to
                // tabPedidos.Cod.
                _db.SaveChanges();

                // Without Pagamentos the new order gets no payment rows.
                if (pedido.Pagamentos != null)
                    GravarFormasPagamento(pedido, tabPedidos.Cod, ecommerce.Cod);

                // Only distinct product codes are passed on. The second SaveChanges writes
                // whatever that call and the payment step left pending.
                IntegrarPedidos.GravaProdutoAlteracaoDisponivel(pedido.ListaPedidoItens.Select(x => x.CodProdutos).Distinct().ToList(), _db);
                _db.SaveChanges();

                return tabPedidos;
            }
            catch (RegraDeNegocioException ex)
            {
                // Only business errors are wrapped. finally still releases the table for every
                // exception.
                throw new RegraDeNegocioException(ex.Message, ex);
            }
            finally
            {
                // This runs on every exit path, even when an error was thrown before Reservar ran.
                TabelasEmUso.Liberar(ref _db, 0);
            }
        }

        /// <summary>
        /// Replaces the order's payments with the order's store payments, mapped through the
        /// store's payment forms (TAB_EcommerceFormasPagamento) into installments. Each payment is
        /// saved at once, as its code is drawn from the table.
        /// </summary>
        public void GravarFormasPagamento(Jalritor.Integracoes.ECommerces.Entidades.Pedido pedido, int codDocumento, int codEcommerce)
        {
            // The installment list is built by IntegrarPedido from a configuration that carries
            // only the store code.
            var formasPagamento = new IntegrarPedido(new ECommerceConfiguracao { Cod = codEcommerce }, _db).MontaFormasPagamentoDocumentoEcommerce(pedido);

            // Existing payment rows are removed first, so a second call replaces them instead of
            // doubling them. If the list is empty the removal stays pending until the caller's
            // next SaveChanges.
            _db.TAB_PedidosFormasPagamento.RemoveRange(_db.TAB_PedidosFormasPagamento.Where(x => x.CodPedidos == codDocumento));

            var gravarFormasPagamento = new GravarPedidosFormasPagamento(_db);
            foreach (var forma in formasPagamento)
            {
                // Each payment is saved at once (true), and that save also writes the removals
                // queued above.
                gravarFormasPagamento.Gravar(new MV_PedidosFormasPagamento
                {
                    CodPedidos = codDocumento,
                    Tipo = forma.TipoPedidosFormasPagamento,
                    CodBancos = forma.CodBancos,
                    CodBandeirasCartao = forma.CodBandeirasCartao,
                    CodMeiosPagamentos = forma.CodMeiosPagamentos,
                    Valor = forma.Valor,
                    NSU = forma.NSU,
                    Data = forma.Data,
                    ParcelaCartao = forma.ParcelaCartao,
                    TotalParcelaCartao = forma.TotalParcelaCartao,
                    TipoCartao = (byte?)forma.TipoCartao
                }, true);
            }
        }

        /// <summary>
        /// The client found by the buyer's document (by phone for AnotaMeuPedido), the active one
        /// first, as IntegrarPedidos found or registered it.
        /// </summary>
        internal static int RetornaCodCliente(DataBaseEntities db, Jalritor.Integracoes.ECommerces.Entidades.Pedido pedido, TAB_ECommerce ecommerce)
        {
            // IntegrarPedidos receives the store's type before searching, since that choice
            // decides how the buyer is looked up.
            var cliente = new IntegrarPedidos(db) { _tipoECommerce = ecommerce.Tipo }.RetornaCliente(pedido);
            // No client found stops the import with a business error naming the store order.
            if (cliente == null)
                throw new RegraDeNegocioException("Cliente do pedido " + pedido.Numero + " não cadastrado no ERP.");

            return cliente.CodClientes;
        }

        /// <summary>
        /// The salesperson the store names by its own code (TAB_ECommerceFuncionarios), else the
        /// one IntegrarPedidos chose; none when neither is set.
        /// </summary>
        internal static int? RetornaCodFuncionarios(DataBaseEntities db, Jalritor.Integracoes.ECommerces.Entidades.Pedido pedido, int codECommerce)
        {
            if (!string.IsNullOrWhiteSpace(pedido.CodigoFuncionarioIntegracao))
            {
                // The salesperson is looked up by store and by the store's own code. The int?
                // projection turns a miss into null, which falls through below.
                var codFuncionarios = db.TAB_ECommerceFuncionarios.Where(x => x.CodECommerce == codECommerce && x.IntegracaoID == pedido.CodigoFuncionarioIntegracao).Select(x => (int?)x.CodFuncionarios).FirstOrDefault();
                if (codFuncionarios.HasValue)
                    return codFuncionarios;
            }

            // A CodFuncionarios of 0 or below leaves the order without a salesperson.
            return pedido.CodFuncionarios > 0 ? pedido.CodFuncionarios : (int?)null;
        }

        /// <summary>
        /// The operation nature the store names by its own code (TAB_ECommerceNaturezaOperacao),
        /// else the store's default.
        /// </summary>
        internal static int? RetornaCodNaturezaOperacao(DataBaseEntities db, Jalritor.Integracoes.ECommerces.Entidades.Pedido pedido, TAB_ECommerce ecommerce)
        {
            if (!string.IsNullOrWhiteSpace(pedido.CodigoNaturezaOperacaoIntegracao))
            {
                // The nature is looked up by store and by the store's own code, and a miss falls
                // back to the store default.
                var codNaturezaOperacao = db.TAB_ECommerceNaturezaOperacao.Where(x => x.CodECommerce == ecommerce.Cod && x.IntegracaoID == pedido.CodigoNaturezaOperacaoIntegracao).Select(x => (int?)x.CodNaturezaOperacao).FirstOrDefault();
                if (codNaturezaOperacao.HasValue)
                    return codNaturezaOperacao;
            }

            // The store's default may itself be null, leaving the order without a nature.
            return ecommerce.CodNaturezaOperacao;
        }

        /// <summary>
        /// Sets each item's product and grade from the store's codes: a variant line by the
        /// variant's code (TAB_ProdutosECommerceVariantes), any line by its product's code
        /// (TAB_ProdutosECommerce). An item whose product is not linked to the store is refused.
        /// Without grade control (TAB_ConfiguradorGeral.UsarControleGrade) the variant lines of one
        /// product at one price are merged.
        /// </summary>
        internal static void VinculaProdutos(DataBaseEntities db, ref Jalritor.Integracoes.ECommerces.Entidades.Pedido pedido, int codECommerce)
        {
            // An empty order is refused before any link is read.
            if (pedido.ListaPedidoItens.Count == 0)
                throw new RegraDeNegocioException("Pedido " + pedido.Numero + " sem itens.");

            // Left join: each store product yields one row per variant, or a single row with null
            // variant fields. All the store's links are loaded once and matched in memory.
            var vinculos = (from pe in db.TAB_ProdutosECommerce
                            from va in db.TAB_ProdutosECommerceVariantes.Where(x => x.CodProdutosECommerce == pe.Cod).DefaultIfEmpty()
                            where pe.CodECommerce == codECommerce
                            select new PedidosItemVinculadoECommerce
                            {
                                CodProdutos = pe.CodProdutos,
                                CodProdutosGradeTipo = va == null ? null : va.CodProdutosGradeTipo,
                                CodigoProdutoIntegracao = pe.CodigoProdutoIntegracao,
                                CodigoVarianteIntegracao = va == null ? null : va.CodigoVarianteIntegracao
                            }).ToList();

            foreach (var item in pedido.ListaPedidoItens)
            {
                PedidosItemVinculadoECommerce vinculo = null;
                // Variant lines try the variant code first. Empty codes are skipped so an empty
                // CodigoIntegracao cannot match a link with no variant code.
                if (item.ProdutoVariante)
                    vinculo = vinculos.FirstOrDefault(x => !string.IsNullOrEmpty(x.CodigoVarianteIntegracao) && x.CodigoVarianteIntegracao == item.CodigoIntegracao);

                if (vinculo == null)
                {
                    // The fallback uses the parent product's code when given, else the item's own
                    // code. It also applies to variant lines whose variant has no link.
                    var codigoProduto = string.IsNullOrWhiteSpace(item.CodigoIntegracaoProdutoPai) ? item.CodigoIntegracao : item.CodigoIntegracaoProdutoPai;
                    vinculo = vinculos.FirstOrDefault(x => !string.IsNullOrEmpty(x.CodigoProdutoIntegracao) && x.CodigoProdutoIntegracao == codigoProduto);
                }

                if (vinculo == null)
                    throw new RegraDeNegocioException("Produto '" + item.Nome + "' (código " + item.CodigoIntegracao + ") do pedido " + pedido.Numero + " não está vinculado a um produto do ERP.");

                item.CodProdutos = vinculo.CodProdutos;
                // An item with no grade gets grade type 0.
                item.CodProdutosGradeTipo = vinculo.CodProdutosGradeTipo ?? 0;
            }

            // A null UsarControleGrade counts as off, so variants are merged.
            if (!db.ConfGeral.UsarControleGrade.GetValueOrDefault())
                IntegrarPedidos.RemoverVariantes(ref pedido);
        }
    }
}
