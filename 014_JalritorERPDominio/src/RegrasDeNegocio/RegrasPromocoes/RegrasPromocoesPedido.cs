/*
 * Applies promotion rules to order items through an external rules engine and writes the resulting
 * discounts back onto order-item entities in the shared DataBaseEntities context. AplicarRegras
 * gathers the items, loads the rules that match their products and company, and subscribes two
 * callbacks that the engine raises to fetch sold quantities and product groups. It then hands the
 * engine's results to GravaRegrasPromocoes, which updates each row through GravaRegraItem. Those
 * updates are saved only when the instance was built with persisteEntidade true.
 * RemoveRegrasPromocoes saves unconditionally and then reruns AplicarRegras for the whole order.
 */
using Evvavex.RegrasPromocoes;
using Evvavex.RegrasPromocoes.Entidades;
using Evvavex.RegrasPromocoes.Util;
using static Evvavex.RegrasPromocoes.Util.Enumerados;
using Evvavex.Util;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Pedido.PedidosInteracoes;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Pedido.PedidosInteracoes.Entidades;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Util.UI.Mensagens.Exception;
using System;
using System.Collections.Generic;
using System.Linq;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.RegrasPromocoes
{
    public class RegrasPromocoesPedido
    {
        /// <summary>
        /// Shared context; every query, attach and save in this class goes through it.
        /// </summary>
        private DataBaseEntities _db;
        /// <summary>
        /// When false, GravaRegrasPromocoes only stages changes in the context and leaves
        /// SaveChanges to the caller.
        /// </summary>
        private bool _persisteEntidade;

        public RegrasPromocoesPedido(DataBaseEntities db, bool persisteEntidade = false)
        {
            _db = db;
            _persisteEntidade = persisteEntidade;
        }

        /// <summary>
        /// A codPedidos of 0 selects the session user's items instead of one order's items. When
        /// itemVenda is given, it is evaluated in place of its stored row. Any exception is
        /// rethrown as RegraDeNegocioException with the same message.
        /// </summary>
        public void AplicarRegras(ValidarQuantidadeItens validarQuantidadeItens, int codEmpresas, DateTime dataVencimentoPrazoMaximo, int codPedidos = 0, Itens itemVenda = null)
        {
            try
            {
                // With change detection off, EF does not scan tracked entities by itself, which is
                // why GravaRegraItem flags each written property explicitly. The finally block
                // restores detection even when an exception escapes.
                _db.Configuration.AutoDetectChangesEnabled = false;

                Evvavex.RegrasPromocoes.RegrasPromocoes aplicaRegra = new Evvavex.RegrasPromocoes.RegrasPromocoes();

                // A new engine is built on every call, so these subscriptions never accumulate
                // across calls.
                aplicaRegra.BuscaQuantidadeVendida += BuscaQuantidadeVendida;
                aplicaRegra.BuscaProdutosGrupos += BuscaProdutosGrupos;

                List<Itens> itensVenda = RetornaProdutosPedido(codPedidos, itemVenda);

                List<int> codProdutos = itensVenda.Select(x => x.CodProdutos).ToList();

                List<Regras> listRegras = new RegrasPromocoesHelpers(_db).RetornaRegras(codProdutos, codEmpresas);

                List<RegrasRetorno> regrasRetorno = aplicaRegra.RetornaRegrasPromocoes(itensVenda, listRegras, dataVencimentoPrazoMaximo, validarQuantidadeItens);

                // Results are written before the shortage check, so rows are already changed in
                // the context, or saved when persisting, even if the exception below is thrown.
                GravaRegrasPromocoes(regrasRetorno, itensVenda, validarQuantidadeItens);

                // Results carrying a shortage message mean a promotion could not be applied
                // because of the item's quantity.
                List<RegrasRetorno> semSaldoItem = regrasRetorno.Where(x => x.MensagemItemSemSaldo != "").ToList();

                if (semSaldoItem.Count > 0)
                {
                    string mensagem = string.Join("</br>", semSaldoItem.Select(x => x.MensagemItemSemSaldo).ToList());

                    mensagem += "<br><br><strong>Promoção não aplicada, altere a quantidade caso desejar aplicar a promoção.</strong>";

                    // For two shortages, the text becomes "A</br>B<br><br><strong>…</strong>#12".
                    // The part after the final '#' is the rule code of the first shortage result.
                    mensagem = string.Format("{0}#{1}", mensagem, semSaldoItem[0].CodRegrasPromocoesItemSemSaldo.ToString());

                    throw new RegraDeNegocioException(mensagem);
                }
            }
            catch (Exception ex)
            {
                // This also rewraps the shortage exception above, keeping its message and nesting
                // the original as the inner exception.
                throw new RegraDeNegocioException(ex.Message, ex);
            }
            finally
            {
                _db.Configuration.AutoDetectChangesEnabled = true;
            }
        }

        /// <summary>
        /// Engine callback that supplies the quantity already sold under a rule for the given sale
        /// item, passing two empty lists to the helper.
        /// </summary>
        private void BuscaQuantidadeVendida(object sender, BuscaQuantidadeVendidaEventArgs e)
        {
            e.QuantidadeVendida = new RegrasPromocoesHelpers(_db).RetornaQuantidadeItensVendidos(e.CodRegrasPromocoes, e.CodItensVenda, new List<int>(), new List<int>());
        }

        /// <summary>
        /// Engine callback that supplies the product-group data the engine requests.
        /// </summary>
        private void BuscaProdutosGrupos(object sender, BuscaProdutosGruposEventArgs e)
        {
            e.ProdutosGrupos = new RegrasPromocoesHelpers(_db).RetornaGruposProdutos();
        }

        /// <summary>
        /// Builds the engine input: an optional copy of the in-memory item first, then the stored
        /// items joined to their products. The inner join drops items whose product row is missing.
        /// Items flagged NaoValidarRegraPromocao are skipped, and null quantities and codes become
        /// 0.
        /// </summary>
        private List<Itens> RetornaProdutosPedido(int codPedidos, Itens itemVenda = null)
        {
            List<Itens> retorno = new List<Itens>();

            int chaveRegistro = 0;

            if (itemVenda != null)
            {
                retorno.Add(new Itens()
                {
                    ChaveRegistro = itemVenda.ChaveRegistro,
                    CodProdutos = itemVenda.CodProdutos,
                    CodProdutosGrupos = itemVenda.CodProdutosGrupos,
                    DescricaoProduto = itemVenda.DescricaoProduto,
                    Quantidade = itemVenda.Quantidade,
                    ValorUnitario = itemVenda.ValorUnitario,
                    CodRegrasPromocoes = itemVenda.CodRegrasPromocoes,
                    CodRegrasPromocoesItemSemSaldo = itemVenda.CodRegrasPromocoesItemSemSaldo,
                    PercentualDesconto = itemVenda.PercentualDesconto,
                    ValorDescontoUnitario = itemVenda.ValorDescontoUnitario,
                    CodProdutosMarcas = itemVenda.CodProdutosMarcas,
                    CodProdutosPrecosTipos = itemVenda.CodProdutosPrecosTipos,
                });

                // A positive key excludes the stored row with the same Cod, so the edited
                // in-memory item replaces it rather than being counted twice. A key of 0 excludes
                // nothing.
                chaveRegistro = itemVenda.ChaveRegistro;
            }

            retorno.AddRange(_db.TAB_PedidosItens.Join(_db.TAB_Produtos, it => it.CodProdutos, prod => prod.Cod, (it, prod) => new { it, prod }).Where(it =>
                    (codPedidos > 0 ? it.it.CodPedidos == codPedidos : it.it.CodUsuarios == _db.SessionUser.Cod) &&
                    (it.it.NaoValidarRegraPromocao ?? false) == false &&
                    (chaveRegistro > 0 ? it.it.Cod != chaveRegistro : true)
                ).Select(it => new Itens()
                {
                    ChaveRegistro = it.it.Cod,
                    CodProdutos = it.it.CodProdutos ?? 0,
                    CodProdutosGrupos = it.prod.CodProdutosGrupos ?? 0,
                    DescricaoProduto = it.prod.Descricao,
                    Quantidade = it.it.Quantidade ?? 0,
                    ValorUnitario = it.it.ValorUnidade,
                    CodRegrasPromocoes = it.it.CodRegrasPromocoes,
                    CodRegrasPromocoesItemSemSaldo = it.it.CodRegrasPromocoesItemSemSaldo,
                    PercentualDesconto = it.it.PercentualDesconto,
                    ValorDescontoUnitario = it.it.ValorDescontoUnitario,
                    CodProdutosMarcas = it.prod.CodProdutosMarcas ?? 0,
                    CodProdutosPrecosTipos = it.it.CodProdutosPrecosTipos ?? 0
                }).ToList());

            return retorno;
        }

        /// <summary>
        /// Chooses what to write per item. With quantity validation and no engine results, only
        /// items previously marked as short are cleared. Otherwise every item gets its results or a
        /// reset record. With no items, nothing is written or saved.
        /// </summary>
        private void GravaRegrasPromocoes(List<RegrasRetorno> regrasRetorno, List<Itens> itensVenda, ValidarQuantidadeItens validarQuantidadeItens)
        {
            if (validarQuantidadeItens == ValidarQuantidadeItens.Sim && regrasRetorno.Count == 0)
            {
                // Quando alteração de quantidade deve retirar as regras inválidas
                List<Itens> listSemSaldo = itensVenda.Where(x => x.CodRegrasPromocoesItemSemSaldo > 0).ToList();

                // Only the shortage code is zeroed here; each item's own discounts are copied back
                // unchanged, and its rule code comes from a fresh RegrasRetorno.
                if (listSemSaldo.Count > 0)
                {
                    foreach (Itens itemSemSaldo in listSemSaldo)
                    {
                        RegrasRetorno itemRegra = new RegrasRetorno();

                        itemRegra.ChaveRegistro = itemSemSaldo.ChaveRegistro;
                        itemRegra.Quantidade = itemSemSaldo.Quantidade;
                        itemRegra.ValorUnitario = itemSemSaldo.ValorUnitario;
                        itemRegra.PercentualDesconto = itemSemSaldo.PercentualDesconto;
                        itemRegra.ValorDescontoUnitario = itemSemSaldo.ValorDescontoUnitario;
                        itemRegra.CodRegrasPromocoesItemSemSaldo = 0;

                        GravaRegraItem(itemRegra);
                    }
                }
            }
            else if (itensVenda.Count > 0)
            {
                // An item with several results is written once per result, so the last result's
                // values end up on the row.
                foreach (Itens item in itensVenda)
                {
                    List<RegrasRetorno> listRetorno = regrasRetorno.Where(x => x.ChaveRegistro == item.ChaveRegistro).ToList();

                    if (listRetorno.Count > 0)
                    {
                        foreach (RegrasRetorno regraItem in listRetorno)
                        {
                            GravaRegraItem(regraItem);
                        }
                    }
                    else
                    {
                        // No result for this item means no promotion applies to it, so the rule
                        // code and both rule discounts are reset to 0.
                        RegrasRetorno itemRegra = new RegrasRetorno()
                        {
                            ChaveRegistro = item.ChaveRegistro,
                            Quantidade = item.Quantidade,
                            ValorUnitario = item.ValorUnitario,
                            PercentualDesconto = item.PercentualDesconto,
                            ValorDescontoUnitario = item.ValorDescontoUnitario,
                            CodRegrasPromocoes = 0,
                            CodRegrasPromocoesItemSemSaldo = 0,
                            PercentualDescontoRegraPromocao = 0,
                            ValorDescontoUnitarioRegraPromocao = 0
                        };

                        GravaRegraItem(itemRegra);
                    }
                }
            }
            else
                return;

            // Reached only after one of the two writing branches ran.
            if (_persisteEntidade)
                _db.SaveChanges();
        }

        /// <summary>
        /// Copies a result onto the order-item row and recomputes ValorTotal. Only entities already
        /// tracked are searched (Local), so this step issues no query.
        /// </summary>
        private void GravaRegraItem(RegrasRetorno itemRegra)
        {
            TAB_PedidosItens pedidoItens = _db.TAB_PedidosItens.Local.Where(it => it.Cod == itemRegra.ChaveRegistro).FirstOrDefault();

            System.Data.Entity.Infrastructure.DbEntityEntry<TAB_PedidosItens> entry = null;

            // An untracked row is attached as an Unchanged stub holding only its key. Only the
            // properties flagged below then go into the UPDATE, and the row's other columns are
            // left as stored.
            if (pedidoItens == null)
            {
                pedidoItens = new TAB_PedidosItens();

                pedidoItens.Cod = itemRegra.ChaveRegistro;

                entry = _db.Entry(pedidoItens);

                entry.State = System.Data.Entity.EntityState.Unchanged;
            }
            else
                entry = _db.Entry(pedidoItens);

            // These flags are what make the writes below persist while change detection is off.
            // The same set of seven columns is flagged on every call.
            entry.Property(x => x.CodRegrasPromocoes).IsModified = true;
            entry.Property(x => x.CodRegrasPromocoesItemSemSaldo).IsModified = true;
            entry.Property(x => x.PercentualDescontoRegraPromocao).IsModified = true;
            entry.Property(x => x.ValorDescontoUnitarioRegraPromocao).IsModified = true;
            entry.Property(x => x.PercentualDesconto).IsModified = true;
            entry.Property(x => x.ValorDescontoUnitario).IsModified = true;
            entry.Property(x => x.ValorTotal).IsModified = true;

            pedidoItens.CodRegrasPromocoes = itemRegra.CodRegrasPromocoes;
            pedidoItens.CodRegrasPromocoesItemSemSaldo = itemRegra.CodRegrasPromocoesItemSemSaldo;
            pedidoItens.PercentualDesconto = itemRegra.PercentualDesconto;
            pedidoItens.ValorDescontoUnitario = itemRegra.ValorDescontoUnitario;

            bool recalculaValorTotal = false;

            // A percentage rule discount takes precedence over a per-unit value discount. For
            // example, with ValorUnitario 50 and 10%, a unit discount of 5 is passed to
            // CalculaValorTotal, and the value field is zeroed.
            if (itemRegra.PercentualDescontoRegraPromocao > 0)
            {
                pedidoItens.PercentualDescontoRegraPromocao = itemRegra.PercentualDescontoRegraPromocao;
                pedidoItens.ValorDescontoUnitarioRegraPromocao = 0;
                pedidoItens.ValorTotal = new RegrasPromocoesHelpers(_db).CalculaValorTotal(
                        itemRegra.Quantidade,
                        itemRegra.ValorUnitario,
                        itemRegra.PercentualDesconto,
                        itemRegra.ValorDescontoUnitario,
                        (itemRegra.ValorUnitario ?? 0) * (itemRegra.PercentualDescontoRegraPromocao ?? 0) / 100,
                        itemRegra.ValorAcrescimoUnitario
                );
                recalculaValorTotal = true;
            }
            else if (itemRegra.ValorDescontoUnitarioRegraPromocao > 0)
            {
                pedidoItens.ValorDescontoUnitarioRegraPromocao = itemRegra.ValorDescontoUnitarioRegraPromocao;
                pedidoItens.PercentualDescontoRegraPromocao = 0;
                pedidoItens.ValorTotal = new RegrasPromocoesHelpers(_db).CalculaValorTotal(
                        itemRegra.Quantidade,
                        itemRegra.ValorUnitario,
                        itemRegra.PercentualDesconto,
                        itemRegra.ValorDescontoUnitario,
                        itemRegra.ValorDescontoUnitarioRegraPromocao,
                        itemRegra.ValorAcrescimoUnitario
                );
                recalculaValorTotal = true;
            }
            else if ((itemRegra.PercentualDescontoRegraPromocao ?? 0) == 0 && (itemRegra.ValorDescontoUnitarioRegraPromocao ?? 0) == 0)
            {
                pedidoItens.PercentualDescontoRegraPromocao = 0;
                pedidoItens.ValorDescontoUnitarioRegraPromocao = 0;
                pedidoItens.ValorTotal = new RegrasPromocoesHelpers(_db).CalculaValorTotal(
                        itemRegra.Quantidade,
                        itemRegra.ValorUnitario,
                        itemRegra.PercentualDesconto,
                        itemRegra.ValorDescontoUnitario,
                        null,
                        itemRegra.ValorAcrescimoUnitario
                );
            }

            // This applies only when a rule discount was set above and the global setting equals
            // 1. The item's own discounts are zeroed and the total is recomputed with just the
            // rule discount. In the 50 at 10% case, the result is 50 minus 5 per unit.
            if (recalculaValorTotal && _db.ConfGeral.NaoConcederDescontoGeralItensPromocao == 1)
            {
                // Quando o desconto for aplicado na regra o cálculo do valor total do desconto é alterado para somar com os outros descontos,
                // para isso é forçado que os descontos normais seja 0.

                pedidoItens.PercentualDesconto = 0;
                pedidoItens.ValorDescontoUnitario = 0;
                pedidoItens.ValorTotal = new RegrasPromocoesHelpers(_db).CalculaValorTotal(
                        itemRegra.Quantidade,
                        itemRegra.ValorUnitario,
                        null,
                        null,
                        itemRegra.PercentualDescontoRegraPromocao > 0 ? (itemRegra.ValorUnitario ?? 0) * (itemRegra.PercentualDescontoRegraPromocao ?? 0) / 100 : (itemRegra.ValorDescontoUnitarioRegraPromocao ?? 0),
                        itemRegra.ValorAcrescimoUnitario
                );
            }
        }

        /// <summary>
        /// Detaches the promotion from one order item, logs an interaction, saves, and re-evaluates
        /// the remaining items of the order.
        /// </summary>
        public void RemoveRegrasPromocoes(int codPedidosItens, int codEmpresas, int codPedidos, int codPedidosStatus, DateTime dataVencimentoMaximo)
        {
            // The inner join with the rules table means an item whose rule code is null, or points
            // to no rule, is not found and raises the error below.
            TAB_PedidosItens pedidoItens = _db.TAB_PedidosItens.Join(_db.TAB_RegrasPromocoes, it => it.CodRegrasPromocoes, reg => reg.Cod, (it, reg) => new { it, reg }).Where(x => x.it.Cod == codPedidosItens).Select(x => x.it).FirstOrDefault();

            if (pedidoItens == null)
                throw new RegraDeNegocioException("Não foi possível localizar o item do pedido.");

            // Kept before clearing so the log text can name the removed rule.
            int codRegrasPromocoes = pedidoItens.CodRegrasPromocoes ?? 0;

            pedidoItens.CodRegrasPromocoes = null;
            pedidoItens.PercentualDescontoRegraPromocao = null;
            pedidoItens.ValorDescontoUnitarioRegraPromocao = null;
            pedidoItens.CodRegrasPromocoesItemSemSaldo = null;
            // This flag makes RetornaProdutosPedido and RetornaValorTotalDescontosPromocoesPedidos
            // skip the item from now on.
            pedidoItens.NaoValidarRegraPromocao = true; // Para não aplicar a regra novamente
            // The total is recomputed from quantity, unit price and the item's own discounts, with
            // no rule discount and no surcharge.
            pedidoItens.ValorTotal = new RegrasPromocoesHelpers(_db).CalculaValorTotal(
                    pedidoItens.Quantidade ?? 0,
                    pedidoItens.ValorUnidade,
                    pedidoItens.PercentualDesconto,
                    pedidoItens.ValorDescontoUnitario,
                    null,
                    null
            );

            _db.Entry(pedidoItens).State = System.Data.Entity.EntityState.Modified;
            _db.Entry(pedidoItens).Property(x => x.CodRegrasPromocoes).IsModified = true;
            _db.Entry(pedidoItens).Property(x => x.PercentualDescontoRegraPromocao).IsModified = true;
            _db.Entry(pedidoItens).Property(x => x.ValorDescontoUnitarioRegraPromocao).IsModified = true;
            _db.Entry(pedidoItens).Property(x => x.NaoValidarRegraPromocao).IsModified = true;
            _db.Entry(pedidoItens).Property(x => x.CodRegrasPromocoesItemSemSaldo).IsModified = true;
            _db.Entry(pedidoItens).Property(x => x.ValorTotal).IsModified = true;

            // Read without tracking because it is only used for the log text.
            string descricaoProduto = _db.TAB_Produtos.AsNoTracking().Where(w => w.Cod == pedidoItens.CodProdutos).Select(x => x.Descricao).FirstOrDefault();

            new GravarPedidosInteracoes(_db).Gravar(new MV_PedidosInteracoes()
            {
                CodPedidos = codPedidos,
                CodUsuarios = _db.SessionUser.Cod,
                Status = codPedidosStatus,
                Texto = string.Format("Removida Regra de Promoção [{0}] do produto [{1} - {2}]", codRegrasPromocoes, pedidoItens.CodProdutos, descricaoProduto)
            }, false);

            // The save must happen before AplicarRegras, because that method reads items from the
            // database and needs the NaoValidarRegraPromocao flag to be stored already.
            _db.SaveChanges();

            // Aplica os demais descontos existentes
            AplicarRegras(ValidarQuantidadeItens.Sim, codEmpresas, dataVencimentoMaximo, codPedidos);
        }

        /// <summary>
        /// Sums the rule discounts over active promotion items. For example, quantity 3 at a unit
        /// value of 20 with 10% adds 3 × 2 = 6. Without a positive percentage, it adds quantity
        /// times the per-unit rule value.
        /// </summary>
        public decimal RetornaValorTotalDescontosPromocoesPedidos(int codPedidos)
        {
            List<TAB_PedidosItens> itensPedidos = _db.TAB_PedidosItens.Where(it =>
                    (codPedidos > 0 ? it.CodPedidos == codPedidos : it.CodUsuarios == _db.SessionUser.Cod) &&
                    (it.NaoValidarRegraPromocao ?? false) == false &&
                    it.CodRegrasPromocoes > 0
                ).ToList();

            decimal retorno = 0;

            foreach (TAB_PedidosItens item in itensPedidos)
            {
                if (item.PercentualDescontoRegraPromocao > 0)
                    retorno += (item.Quantidade ?? 0) * ((item.ValorUnidade ?? 0) * (item.PercentualDescontoRegraPromocao ?? 0) / 100);
                else
                    retorno += (item.Quantidade ?? 0) * (item.ValorDescontoUnitarioRegraPromocao ?? 0);
            }

            return retorno;
        }

        /// <summary>
        /// Promotions apply only when the global setting and the given order status both enable
        /// them.
        /// </summary>
        public bool ValidaRegrasPromocao(int codStatus)
        {
            bool utilizaRegraPromocao = _db.ConfGeral.UtilizarRegrasPromocoesPedidos.Bool();

            bool pedidoUtilizaRegraPromocao = _db.TAB_PedidosStatus.Where(x => x.Cod == codStatus).Select(x => x.AplicaRegraPromocao).FirstOrDefault().Bool();

            return utilizaRegraPromocao && pedidoUtilizaRegraPromocao;
        }
    }
}
