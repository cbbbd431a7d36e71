// The sources of available stock that the formula names (OS, PRV, PRDS, PRDSET) and whose SQL
// forms stand in EstoqueDisponivel.ConsultasSQL.cs/.ProducoesSQL.cs, as queries on the context like the other sources.
using System.Collections.Generic;
using System.Linq;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Produto.Estoque
{
    public partial class EstoqueDisponivel
    {
        /// <summary>
        /// Products of service orders not cancelled, whose status updates the available stock, as in
        /// QueryOrdensServicosSQL (groups of family '09' left out).
        /// </summary>
        private IQueryable<Entidades.EstoqueDisponivel> QueryOrdensServicos(List<int> codEmpresas)
        {
            // The local holds whichever list is chosen now, so a null
            // CodOrdensServicosNewDesconsiderar becomes an empty list. With an empty list, the
            // !Contains test below is true for every row, so no service order is excluded. Because
            // the query closes over this local and not over the property, assigning a new list to
            // the property after this call has no effect on the returned query.
            var desconsiderar = CodOrdensServicosNewDesconsiderar ?? new List<int>();
            // Each "from ... Where" pair works as an inner join. A product line is dropped when
            // its service order, its product or the product's group has no matching row. A null
            // group Familia is compared as "" and so is kept. Only family "09" is filtered out. A
            // service order with a null CodEmpresas counts as company 0, so it passes only when
            // codEmpresas contains 0. The query stays deferred until the caller enumerates it.
            return from it in db.TAB_OrdensServicosNewProdutos
                   from os in db.TAB_OrdensServicosNew.Where(x => x.Cod == it.CodOrdensServicosNew)
                   from prod in db.TAB_Produtos.Where(x => x.Cod == it.CodProdutos)
                   from grup in db.TAB_ProdutosGrupos.Where(x => x.Cod == prod.CodProdutosGrupos)
                   where (grup.Familia ?? "") != "09"
                         && os.Situacao != "C"
                         && db.TAB_OrdensServicosNewStatus.Any(st => st.Cod == os.CodOrdensServicosNewStatus && st.AtualizaEstoqueDisponivel == true)
                         && codEmpresas.Contains(os.CodEmpresas ?? 0)
                         && !desconsiderar.Contains(os.Cod)
                   select new Entidades.EstoqueDisponivel
                   {
                           // Each surviving service-order product line gives one row. Only
                           // OrdensServicos and CodOrdensServicosNew carry data beyond the product
                           // and company. Example: a line of product 10 with Quantidade 3 on an
                           // order of company 1 gives CodProdutos 10, CodEmpresas 1,
                           // OrdensServicos 3, with every other quantity and Saldo at 0. LoteGrade
                           // is always empty here, even when the class queries by lot.
                           CodProdutos = it.CodProdutos ?? 0, CodEmpresas = os.CodEmpresas ?? 0, LoteGrade = string.Empty,
                           EstoqueAtual1 = 0, OperadorEstoqueAtual1 = _mvFormulaEstoqueDisponivel.Estoque1Operador,
                           EstoqueAtual2 = 0, OperadorEstoqueAtual2 = _mvFormulaEstoqueDisponivel.Estoque2Operador,
                           EstoqueAtual3 = 0, OperadorEstoqueAtual3 = _mvFormulaEstoqueDisponivel.Estoque3Operador,
                           EstoqueAtual4 = 0, OperadorEstoqueAtual4 = _mvFormulaEstoqueDisponivel.Estoque4Operador,
                           EstoqueAtual5 = 0, OperadorEstoqueAtual5 = _mvFormulaEstoqueDisponivel.Estoque5Operador,
                           EstoqueAtual6 = 0, OperadorEstoqueAtual6 = _mvFormulaEstoqueDisponivel.Estoque6Operador,
                           EstoqueAtual7 = 0, OperadorEstoqueAtual7 = _mvFormulaEstoqueDisponivel.Estoque7Operador,
                           EstoqueAtual8 = 0, OperadorEstoqueAtual8 = _mvFormulaEstoqueDisponivel.Estoque8Operador,
                           EstoqueAtual9 = 0, OperadorEstoqueAtual9 = _mvFormulaEstoqueDisponivel.Estoque9Operador,
                           EstoqueAtual10 = 0, OperadorEstoqueAtual10 = _mvFormulaEstoqueDisponivel.Estoque10Operador,
                           EstoqueAtual11 = 0, OperadorEstoqueAtual11 = _mvFormulaEstoqueDisponivel.Estoque11Operador,
                           EstoqueAtual12 = 0, OperadorEstoqueAtual12 = _mvFormulaEstoqueDisponivel.Estoque12Operador,
                           EstoqueAtual13 = 0, OperadorEstoqueAtual13 = _mvFormulaEstoqueDisponivel.Estoque13Operador,
                           EstoqueAtual14 = 0, OperadorEstoqueAtual14 = _mvFormulaEstoqueDisponivel.Estoque14Operador,
                           EstoqueAtual15 = 0, OperadorEstoqueAtual15 = _mvFormulaEstoqueDisponivel.Estoque15Operador,
                           CodOrdensServicosNew = os.Cod, OrdensServicos = it.Quantidade ?? 0, OperadorOrdensServicos = _mvFormulaEstoqueDisponivel.OrdensServicosOperador,
                           CodPreVenda = 0, PreVenda = 0, OperadorPreVenda = _mvFormulaEstoqueDisponivel.PreVendaOperador,
                           CodPedidosItensCompra = 0, PedidosCompra = 0, OperadorPedidosCompra = _mvFormulaEstoqueDisponivel.PedidosCompraOperador,
                           CodPedidosItensVenda = 0, PedidosVenda = 0, OperadorPedidosVenda = _mvFormulaEstoqueDisponivel.PedidosVendaOperador,
                           VendaEntregaFutura = 0, OperadorVendaEntregaFutura = _mvFormulaEstoqueDisponivel.VendaEntregaFuturaOperador,
                           CompraEntregaFutura = 0, OperadorCompraEntregaFutura = _mvFormulaEstoqueDisponivel.CompraEntregaFuturaOperador,
                           Producao = 0, OperadorProducao = _mvFormulaEstoqueDisponivel.ProducaoOperador,
                           Producoes = 0, OperadorProducoes = _mvFormulaEstoqueDisponivel.ProducoesOperador,
                           ProducoesComponentes = 0, OperadorProducoesComponentes = _mvFormulaEstoqueDisponivel.ProducoesComponentesOperador,
                           ProducoesSementesEtapas = 0, OperadorProducoesSementesEtapas = _mvFormulaEstoqueDisponivel.ProducoesSementesEtapasOperador,
                           Saldo = 0
                   };
        }

        /// <summary>
        /// Items of open pre-sales whose status counts in the available stock, as in
        /// QueryPreVendasSQL: the item's own company when set, else the pre-sale's.
        /// </summary>
        private IQueryable<Entidades.EstoqueDisponivel> QueryPreVendas(List<int> codEmpresas)
        {
            // As with service orders, a null CodPreVendasDesconsiderar is replaced by an empty
            // list, so nothing is excluded. The query captures this local rather than the
            // property. The exclusion is checked against the pre-sale's own Cod, so excluding one
            // pre-sale removes all of its items together.
            var desconsiderar = CodPreVendasDesconsiderar ?? new List<int>();
            // The let picks the company once, and that value is used both for the company filter
            // and for the row's CodEmpresas. A row is therefore filtered under the same company it
            // is reported for. Examples: an item with CodEmpresas 5 on a pre-sale of company 2
            // gives 5. An item with 0 or null on that pre-sale gives 2. When both are null the
            // result is 0. An item whose pre-sale row is missing is dropped by the join. Only
            // Situacao exactly "N" passes.
            return from it in db.TAB_PreVendaItens
                   from pv in db.TAB_PreVenda.Where(x => x.Cod == it.CodPreVenda)
                   let codEmpresa = (it.CodEmpresas == null || it.CodEmpresas == 0) ? (pv.CodEmpresas ?? 0) : (it.CodEmpresas ?? 0)
                   where pv.Situacao == "N"
                         && db.TAB_PreVendaConfiguradorStatus.Any(st => st.Cod == pv.Status && st.Disponivel == true)
                         && codEmpresas.Contains(codEmpresa)
                         && !desconsiderar.Contains(pv.Cod)
                   select new Entidades.EstoqueDisponivel
                   {
                           // PreVenda takes the item quantity, with null read as 0. CodPreVenda
                           // records the pre-sale so rows can be traced back to it. Unlike service
                           // orders, no product or group join is made here, so no family is
                           // filtered out. Items pass whatever their product's group is. LoteGrade
                           // stays empty in every mode.
                           CodProdutos = it.CodProdutos ?? 0, CodEmpresas = codEmpresa, LoteGrade = string.Empty,
                           EstoqueAtual1 = 0, OperadorEstoqueAtual1 = _mvFormulaEstoqueDisponivel.Estoque1Operador,
                           EstoqueAtual2 = 0, OperadorEstoqueAtual2 = _mvFormulaEstoqueDisponivel.Estoque2Operador,
                           EstoqueAtual3 = 0, OperadorEstoqueAtual3 = _mvFormulaEstoqueDisponivel.Estoque3Operador,
                           EstoqueAtual4 = 0, OperadorEstoqueAtual4 = _mvFormulaEstoqueDisponivel.Estoque4Operador,
                           EstoqueAtual5 = 0, OperadorEstoqueAtual5 = _mvFormulaEstoqueDisponivel.Estoque5Operador,
                           EstoqueAtual6 = 0, OperadorEstoqueAtual6 = _mvFormulaEstoqueDisponivel.Estoque6Operador,
                           EstoqueAtual7 = 0, OperadorEstoqueAtual7 = _mvFormulaEstoqueDisponivel.Estoque7Operador,
                           EstoqueAtual8 = 0, OperadorEstoqueAtual8 = _mvFormulaEstoqueDisponivel.Estoque8Operador,
                           EstoqueAtual9 = 0, OperadorEstoqueAtual9 = _mvFormulaEstoqueDisponivel.Estoque9Operador,
                           EstoqueAtual10 = 0, OperadorEstoqueAtual10 = _mvFormulaEstoqueDisponivel.Estoque10Operador,
                           EstoqueAtual11 = 0, OperadorEstoqueAtual11 = _mvFormulaEstoqueDisponivel.Estoque11Operador,
                           EstoqueAtual12 = 0, OperadorEstoqueAtual12 = _mvFormulaEstoqueDisponivel.Estoque12Operador,
                           EstoqueAtual13 = 0, OperadorEstoqueAtual13 = _mvFormulaEstoqueDisponivel.Estoque13Operador,
                           EstoqueAtual14 = 0, OperadorEstoqueAtual14 = _mvFormulaEstoqueDisponivel.Estoque14Operador,
                           EstoqueAtual15 = 0, OperadorEstoqueAtual15 = _mvFormulaEstoqueDisponivel.Estoque15Operador,
                           CodOrdensServicosNew = 0, OrdensServicos = 0, OperadorOrdensServicos = _mvFormulaEstoqueDisponivel.OrdensServicosOperador,
                           CodPreVenda = pv.Cod, PreVenda = it.Quantidade ?? 0, OperadorPreVenda = _mvFormulaEstoqueDisponivel.PreVendaOperador,
                           CodPedidosItensCompra = 0, PedidosCompra = 0, OperadorPedidosCompra = _mvFormulaEstoqueDisponivel.PedidosCompraOperador,
                           CodPedidosItensVenda = 0, PedidosVenda = 0, OperadorPedidosVenda = _mvFormulaEstoqueDisponivel.PedidosVendaOperador,
                           VendaEntregaFutura = 0, OperadorVendaEntregaFutura = _mvFormulaEstoqueDisponivel.VendaEntregaFuturaOperador,
                           CompraEntregaFutura = 0, OperadorCompraEntregaFutura = _mvFormulaEstoqueDisponivel.CompraEntregaFuturaOperador,
                           Producao = 0, OperadorProducao = _mvFormulaEstoqueDisponivel.ProducaoOperador,
                           Producoes = 0, OperadorProducoes = _mvFormulaEstoqueDisponivel.ProducoesOperador,
                           ProducoesComponentes = 0, OperadorProducoesComponentes = _mvFormulaEstoqueDisponivel.ProducoesComponentesOperador,
                           ProducoesSementesEtapas = 0, OperadorProducoesSementesEtapas = _mvFormulaEstoqueDisponivel.ProducoesSementesEtapasOperador,
                           Saldo = 0
                   };
        }

        /// <summary>
        /// The product to be produced by open productions (Situacao 'N', status other than 1 and
        /// flagged for it), as the first part of QueryProducoesSQL.
        /// </summary>
        private IQueryable<Entidades.EstoqueDisponivel> QueryProducoes(List<int> codEmpresas)
        {
            // A single table is read with no join. A production counts only when Situacao is "N"
            // and its status code is not 1. That status must also exist with
            // AtualizarEstoqueDisponivelProdutoASerProduzido set true, so status 1 is left out
            // even if it carries the flag. There is no exclusion list for productions. A null
            // CodEmpresas is read as 0.
            return from produ in db.TAB_Producoes
                   where produ.Situacao == "N"
                         && produ.CodProducoesStatus != 1
                         && db.TAB_ProducoesStatus.Any(st => st.Cod == produ.CodProducoesStatus && st.AtualizarEstoqueDisponivelProdutoASerProduzido == true)
                         && codEmpresas.Contains(produ.CodEmpresas ?? 0)
                   select new Entidades.EstoqueDisponivel
                   {
                           // Producoes holds the production's own Quantidade, with null read as 0,
                           // for the product being produced. No member of the row records which
                           // production it came from. Two open productions of the same product and
                           // company therefore give two rows that differ only in quantity.
                           // LoteGrade is empty in every mode.
                           CodProdutos = produ.CodProdutos ?? 0, CodEmpresas = produ.CodEmpresas ?? 0, LoteGrade = string.Empty,
                           EstoqueAtual1 = 0, OperadorEstoqueAtual1 = _mvFormulaEstoqueDisponivel.Estoque1Operador,
                           EstoqueAtual2 = 0, OperadorEstoqueAtual2 = _mvFormulaEstoqueDisponivel.Estoque2Operador,
                           EstoqueAtual3 = 0, OperadorEstoqueAtual3 = _mvFormulaEstoqueDisponivel.Estoque3Operador,
                           EstoqueAtual4 = 0, OperadorEstoqueAtual4 = _mvFormulaEstoqueDisponivel.Estoque4Operador,
                           EstoqueAtual5 = 0, OperadorEstoqueAtual5 = _mvFormulaEstoqueDisponivel.Estoque5Operador,
                           EstoqueAtual6 = 0, OperadorEstoqueAtual6 = _mvFormulaEstoqueDisponivel.Estoque6Operador,
                           EstoqueAtual7 = 0, OperadorEstoqueAtual7 = _mvFormulaEstoqueDisponivel.Estoque7Operador,
                           EstoqueAtual8 = 0, OperadorEstoqueAtual8 = _mvFormulaEstoqueDisponivel.Estoque8Operador,
                           EstoqueAtual9 = 0, OperadorEstoqueAtual9 = _mvFormulaEstoqueDisponivel.Estoque9Operador,
                           EstoqueAtual10 = 0, OperadorEstoqueAtual10 = _mvFormulaEstoqueDisponivel.Estoque10Operador,
                           EstoqueAtual11 = 0, OperadorEstoqueAtual11 = _mvFormulaEstoqueDisponivel.Estoque11Operador,
                           EstoqueAtual12 = 0, OperadorEstoqueAtual12 = _mvFormulaEstoqueDisponivel.Estoque12Operador,
                           EstoqueAtual13 = 0, OperadorEstoqueAtual13 = _mvFormulaEstoqueDisponivel.Estoque13Operador,
                           EstoqueAtual14 = 0, OperadorEstoqueAtual14 = _mvFormulaEstoqueDisponivel.Estoque14Operador,
                           EstoqueAtual15 = 0, OperadorEstoqueAtual15 = _mvFormulaEstoqueDisponivel.Estoque15Operador,
                           CodOrdensServicosNew = 0, OrdensServicos = 0, OperadorOrdensServicos = _mvFormulaEstoqueDisponivel.OrdensServicosOperador,
                           CodPreVenda = 0, PreVenda = 0, OperadorPreVenda = _mvFormulaEstoqueDisponivel.PreVendaOperador,
                           CodPedidosItensCompra = 0, PedidosCompra = 0, OperadorPedidosCompra = _mvFormulaEstoqueDisponivel.PedidosCompraOperador,
                           CodPedidosItensVenda = 0, PedidosVenda = 0, OperadorPedidosVenda = _mvFormulaEstoqueDisponivel.PedidosVendaOperador,
                           VendaEntregaFutura = 0, OperadorVendaEntregaFutura = _mvFormulaEstoqueDisponivel.VendaEntregaFuturaOperador,
                           CompraEntregaFutura = 0, OperadorCompraEntregaFutura = _mvFormulaEstoqueDisponivel.CompraEntregaFuturaOperador,
                           Producao = 0, OperadorProducao = _mvFormulaEstoqueDisponivel.ProducaoOperador,
                           Producoes = produ.Quantidade ?? 0, OperadorProducoes = _mvFormulaEstoqueDisponivel.ProducoesOperador,
                           ProducoesComponentes = 0, OperadorProducoesComponentes = _mvFormulaEstoqueDisponivel.ProducoesComponentesOperador,
                           ProducoesSementesEtapas = 0, OperadorProducoesSementesEtapas = _mvFormulaEstoqueDisponivel.ProducoesSementesEtapasOperador,
                           Saldo = 0
                   };
        }

        /// <summary>
        /// The components those productions consume, the second part of QueryProducoesSQL; the
        /// formula's PRDS term gives them the operator "-".
        /// </summary>
        private IQueryable<Entidades.EstoqueDisponivel> QueryProducoesComponentes(List<int> codEmpresas)
        {
            // The components are inner-joined to their production, and the filter uses the same
            // Situacao "N" and status-not-1 rules as QueryProducoes. The flag checked is
            // AtualizarEstoqueDisponivelComponentes instead, so one status can count the produced
            // product, its components, both, or neither. The company comes from the production,
            // not from the component row.
            return from it in db.TAB_ProducoesComponentes
                   from produ in db.TAB_Producoes.Where(x => x.Cod == it.CodProducoes)
                   where produ.Situacao == "N"
                         && produ.CodProducoesStatus != 1
                         && db.TAB_ProducoesStatus.Any(st => st.Cod == produ.CodProducoesStatus && st.AtualizarEstoqueDisponivelComponentes == true)
                         && codEmpresas.Contains(produ.CodEmpresas ?? 0)
                   select new Entidades.EstoqueDisponivel
                   {
                           // ProducoesComponentes holds the component quantity as stored, without
                           // a sign. Example: a production of 5 units of product 20 that consumes
                           // 10 of product 30, under a status flagged for both, gives two rows.
                           // QueryProducoes yields product 20 with Producoes 5, and this query
                           // yields product 30 with ProducoesComponentes 10.
                           CodProdutos = it.CodProdutos ?? 0, CodEmpresas = produ.CodEmpresas ?? 0, LoteGrade = string.Empty,
                           EstoqueAtual1 = 0, OperadorEstoqueAtual1 = _mvFormulaEstoqueDisponivel.Estoque1Operador,
                           EstoqueAtual2 = 0, OperadorEstoqueAtual2 = _mvFormulaEstoqueDisponivel.Estoque2Operador,
                           EstoqueAtual3 = 0, OperadorEstoqueAtual3 = _mvFormulaEstoqueDisponivel.Estoque3Operador,
                           EstoqueAtual4 = 0, OperadorEstoqueAtual4 = _mvFormulaEstoqueDisponivel.Estoque4Operador,
                           EstoqueAtual5 = 0, OperadorEstoqueAtual5 = _mvFormulaEstoqueDisponivel.Estoque5Operador,
                           EstoqueAtual6 = 0, OperadorEstoqueAtual6 = _mvFormulaEstoqueDisponivel.Estoque6Operador,
                           EstoqueAtual7 = 0, OperadorEstoqueAtual7 = _mvFormulaEstoqueDisponivel.Estoque7Operador,
                           EstoqueAtual8 = 0, OperadorEstoqueAtual8 = _mvFormulaEstoqueDisponivel.Estoque8Operador,
                           EstoqueAtual9 = 0, OperadorEstoqueAtual9 = _mvFormulaEstoqueDisponivel.Estoque9Operador,
                           EstoqueAtual10 = 0, OperadorEstoqueAtual10 = _mvFormulaEstoqueDisponivel.Estoque10Operador,
                           EstoqueAtual11 = 0, OperadorEstoqueAtual11 = _mvFormulaEstoqueDisponivel.Estoque11Operador,
                           EstoqueAtual12 = 0, OperadorEstoqueAtual12 = _mvFormulaEstoqueDisponivel.Estoque12Operador,
                           EstoqueAtual13 = 0, OperadorEstoqueAtual13 = _mvFormulaEstoqueDisponivel.Estoque13Operador,
                           EstoqueAtual14 = 0, OperadorEstoqueAtual14 = _mvFormulaEstoqueDisponivel.Estoque14Operador,
                           EstoqueAtual15 = 0, OperadorEstoqueAtual15 = _mvFormulaEstoqueDisponivel.Estoque15Operador,
                           CodOrdensServicosNew = 0, OrdensServicos = 0, OperadorOrdensServicos = _mvFormulaEstoqueDisponivel.OrdensServicosOperador,
                           CodPreVenda = 0, PreVenda = 0, OperadorPreVenda = _mvFormulaEstoqueDisponivel.PreVendaOperador,
                           CodPedidosItensCompra = 0, PedidosCompra = 0, OperadorPedidosCompra = _mvFormulaEstoqueDisponivel.PedidosCompraOperador,
                           CodPedidosItensVenda = 0, PedidosVenda = 0, OperadorPedidosVenda = _mvFormulaEstoqueDisponivel.PedidosVendaOperador,
                           VendaEntregaFutura = 0, OperadorVendaEntregaFutura = _mvFormulaEstoqueDisponivel.VendaEntregaFuturaOperador,
                           CompraEntregaFutura = 0, OperadorCompraEntregaFutura = _mvFormulaEstoqueDisponivel.CompraEntregaFuturaOperador,
                           Producao = 0, OperadorProducao = _mvFormulaEstoqueDisponivel.ProducaoOperador,
                           Producoes = 0, OperadorProducoes = _mvFormulaEstoqueDisponivel.ProducoesOperador,
                           ProducoesComponentes = it.Quantidade ?? 0, OperadorProducoesComponentes = _mvFormulaEstoqueDisponivel.ProducoesComponentesOperador,
                           ProducoesSementesEtapas = 0, OperadorProducoesSementesEtapas = _mvFormulaEstoqueDisponivel.ProducoesSementesEtapasOperador,
                           Saldo = 0
                   };
        }

        /// <summary>
        /// Seed production stages that update the available stock, as in
        /// QueryProducoesSementesEtapasSQL: an entry stage ('E') adds, any other subtracts. By lot
        /// when the query is by lot.
        /// </summary>
        private IQueryable<Entidades.EstoqueDisponivel> QueryProducoesSementesEtapas(List<int> codEmpresas)
        {
            // ConsultaPorLoteGrade is read once, when the query is built. The projection then
            // tests this fixed local, not the property, so changing the property before
            // enumeration does not change how LoteGrade is filled.
            bool porLote = ConsultaPorLoteGrade;
            // Stage rows are inner-joined to their seed item and then to the seed production. A
            // row is dropped if either parent is missing. Only productions with Situacao "N" from
            // the listed companies pass, and the stage type must exist with AtualizaDisponivel
            // true. There is no status-not-1 rule and no exclusion list here, unlike the other
            // production sources.
            return from et in db.TAB_ProducoesSementesItensEtapas
                   from psit in db.TAB_ProducoesSementesItens.Where(x => x.Cod == et.CodProducoesSementesItens)
                   from ps in db.TAB_ProducoesSementes.Where(x => x.Cod == psit.CodProducoesSementes)
                   where ps.Situacao == "N"
                         && codEmpresas.Contains(ps.CodEmpresas ?? 0)
                         && db.TAB_ProducoesSementesEtapas.Any(e => e.Cod == et.CodProducoesSementesEtapas && e.AtualizaDisponivel == true)
                   select new Entidades.EstoqueDisponivel
                   {
                           // In lot mode the seed item's Lote fills LoteGrade, with null read as
                           // "". Otherwise LoteGrade is empty, so rows of different lots share the
                           // key. Unlike the other sources, the sign is put into the quantity
                           // itself. Example: an "E" stage of 8 gives 8, and a stage of any other
                           // type with 3 gives -3. A null Quantidade gives 0 either way.
                           CodProdutos = psit.CodProdutos ?? 0, CodEmpresas = ps.CodEmpresas ?? 0, LoteGrade = porLote ? (psit.Lote ?? "") : "",
                           EstoqueAtual1 = 0, OperadorEstoqueAtual1 = _mvFormulaEstoqueDisponivel.Estoque1Operador,
                           EstoqueAtual2 = 0, OperadorEstoqueAtual2 = _mvFormulaEstoqueDisponivel.Estoque2Operador,
                           EstoqueAtual3 = 0, OperadorEstoqueAtual3 = _mvFormulaEstoqueDisponivel.Estoque3Operador,
                           EstoqueAtual4 = 0, OperadorEstoqueAtual4 = _mvFormulaEstoqueDisponivel.Estoque4Operador,
                           EstoqueAtual5 = 0, OperadorEstoqueAtual5 = _mvFormulaEstoqueDisponivel.Estoque5Operador,
                           EstoqueAtual6 = 0, OperadorEstoqueAtual6 = _mvFormulaEstoqueDisponivel.Estoque6Operador,
                           EstoqueAtual7 = 0, OperadorEstoqueAtual7 = _mvFormulaEstoqueDisponivel.Estoque7Operador,
                           EstoqueAtual8 = 0, OperadorEstoqueAtual8 = _mvFormulaEstoqueDisponivel.Estoque8Operador,
                           EstoqueAtual9 = 0, OperadorEstoqueAtual9 = _mvFormulaEstoqueDisponivel.Estoque9Operador,
                           EstoqueAtual10 = 0, OperadorEstoqueAtual10 = _mvFormulaEstoqueDisponivel.Estoque10Operador,
                           EstoqueAtual11 = 0, OperadorEstoqueAtual11 = _mvFormulaEstoqueDisponivel.Estoque11Operador,
                           EstoqueAtual12 = 0, OperadorEstoqueAtual12 = _mvFormulaEstoqueDisponivel.Estoque12Operador,
                           EstoqueAtual13 = 0, OperadorEstoqueAtual13 = _mvFormulaEstoqueDisponivel.Estoque13Operador,
                           EstoqueAtual14 = 0, OperadorEstoqueAtual14 = _mvFormulaEstoqueDisponivel.Estoque14Operador,
                           EstoqueAtual15 = 0, OperadorEstoqueAtual15 = _mvFormulaEstoqueDisponivel.Estoque15Operador,
                           CodOrdensServicosNew = 0, OrdensServicos = 0, OperadorOrdensServicos = _mvFormulaEstoqueDisponivel.OrdensServicosOperador,
                           CodPreVenda = 0, PreVenda = 0, OperadorPreVenda = _mvFormulaEstoqueDisponivel.PreVendaOperador,
                           CodPedidosItensCompra = 0, PedidosCompra = 0, OperadorPedidosCompra = _mvFormulaEstoqueDisponivel.PedidosCompraOperador,
                           CodPedidosItensVenda = 0, PedidosVenda = 0, OperadorPedidosVenda = _mvFormulaEstoqueDisponivel.PedidosVendaOperador,
                           VendaEntregaFutura = 0, OperadorVendaEntregaFutura = _mvFormulaEstoqueDisponivel.VendaEntregaFuturaOperador,
                           CompraEntregaFutura = 0, OperadorCompraEntregaFutura = _mvFormulaEstoqueDisponivel.CompraEntregaFuturaOperador,
                           Producao = 0, OperadorProducao = _mvFormulaEstoqueDisponivel.ProducaoOperador,
                           Producoes = 0, OperadorProducoes = _mvFormulaEstoqueDisponivel.ProducoesOperador,
                           ProducoesComponentes = 0, OperadorProducoesComponentes = _mvFormulaEstoqueDisponivel.ProducoesComponentesOperador,
                           ProducoesSementesEtapas = et.Tipo == "E" ? (et.Quantidade ?? 0) : -(et.Quantidade ?? 0), OperadorProducoesSementesEtapas = _mvFormulaEstoqueDisponivel.ProducoesSementesEtapasOperador,
                           Saldo = 0
                   };
        }
    }
}
