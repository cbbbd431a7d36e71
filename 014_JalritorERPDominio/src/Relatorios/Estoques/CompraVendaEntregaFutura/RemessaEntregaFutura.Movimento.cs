// The movements of the future-delivery report, which Gerar loads through CarregaMovimento; written
// from the report's grouping and filters, the movements table (TAB_ProdutosVendaCompraFuturaMovimentacao)
// that links each movement note to its future-delivery item (TAB_ProdutosVendaCompraFutura) and the
// natures' future-delivery flags.
using System;
using System.Linq;
using LinqKit;
using static Jalritor.ERP.Dominio.Repositorio.Enumeradores.Enumeradores;

namespace Jalritor.ERP.Dominio.Relatorios.Estoques.CompraVendaEntregaFutura
{
    public partial class RemessaEntregaFutura
    {
        /// <summary>
        /// Every movement of a future-delivery item that MontaFiltros keeps, with its original
        /// invoice. The kind comes from the movement note's nature: a returned balance
        /// (DevolucaoCompraVendaEntregaFutura), a returned delivery (DevolucaoRemessaEntregaFutura)
        /// or a delivery (RemessaEntregaFutura). Its value is the movement note item's value for
        /// the quantity moved.
        /// </summary>
        private void CarregaMovimento()
        {
            // Every join is an inner join, so a movement is dropped when its future-delivery item,
            // either note, either nature, either note item, the client or the product has no
            // matching row. TAB_Notas and TAB_NaturezaOperacao are each joined twice: ntOrigem and
            // natOrigem belong to the original invoice of the future-delivery item, and nt and nat
            // belong to the movement note. The product is taken from the future-delivery item, not
            // from the movement note item.
            var query = from mov in _db.TAB_ProdutosVendaCompraFuturaMovimentacao
                        join vf in _db.TAB_ProdutosVendaCompraFutura on mov.CodProdutosVendaCompraFutura equals vf.Cod
                        join ntOrigem in _db.TAB_Notas on vf.CodNotas equals ntOrigem.Cod
                        join natOrigem in _db.TAB_NaturezaOperacao on ntOrigem.CodNaturezaOperacao equals natOrigem.Cod
                        join cli in _db.TAB_Clientes on ntOrigem.CodClientes equals cli.Cod
                        join itOrigem in _db.TAB_NotasItens on vf.CodNotasItens equals itOrigem.Cod
                        join nt in _db.TAB_Notas on mov.CodNotas equals nt.Cod
                        join nat in _db.TAB_NaturezaOperacao on nt.CodNaturezaOperacao equals nat.Cod
                        join it in _db.TAB_NotasItens on mov.CodNotasItens equals it.Cod
                        join prod in _db.TAB_Produtos on vf.CodProdutos equals prod.Cod
                        select new MV_CompraVendaFuturaMovimento
                        {
                            // Company, client and salespeople come from the original invoice, not
                            // the movement note. Valor spreads the movement item's total over its
                            // net quantity, then multiplies by the quantity moved. For example,
                            // ValorTotal 100, QuantidadeLiquida 4 and a movement of 3 give 100 / 4
                            // * 3 = 75.00. A net quantity of 0 yields 0 instead of dividing. For
                            // TipoMovimento, the returned-balance flag is checked first, so a
                            // nature flagged as both kinds of return counts as Pendente. A nature
                            // with none of the three flags gets Outros, and Devolucao false.
                            CodEmpresas = ntOrigem.CodEmpresas,
                            CodClientes = ntOrigem.CodClientes,
                            Cliente = cli.Descricao,
                            CodVendedores = ntOrigem.CodVendedor,
                            CodVendedoresAuxiliar = ntOrigem.CodVendedorAuxiliar,
                            CodNotasOrigem = ntOrigem.Cod,
                            NumeroNotaOrigem = ntOrigem.NumeroNota,
                            DataOrigem = ntOrigem.DataEmissao,
                            CodNaturezaOperacaoOrigem = natOrigem.Cod,
                            NaturezaOperacaoOrigem = natOrigem.Descricao,
                            ValorOrigem = ntOrigem.ValorContabil ?? 0,
                            QuantidadeVendaFutura = vf.QuantidadeFutura ?? 0,
                            CodNotas = nt.Cod,
                            NumeroNota = nt.NumeroNota,
                            Data = nt.DataEmissao,
                            CodNaturezaOperacao = nat.Cod,
                            NaturezaOperacao = nat.Descricao,
                            CodProdutos = vf.CodProdutos,
                            Produto = prod.Descricao,
                            UnidadeProduto = prod.UnidadeVenda,
                            CodProdutosGrupos = prod.CodProdutosGrupos,
                            CodProdutosMarcas = prod.CodProdutosMarcas,
                            Quantidade = mov.Quantidade ?? 0,
                            Valor = it.QuantidadeLiquida != 0 ? Math.Round((it.ValorTotal ?? 0) / it.QuantidadeLiquida * (mov.Quantidade ?? 0), 2) : 0,
                            TipoMovimento = nat.DevolucaoCompraVendaEntregaFutura == true ? (int)TIPOMOVIMENTO.Pendente
                                          : nat.DevolucaoRemessaEntregaFutura == true ? (int)TIPOMOVIMENTO.Entrada
                                          : nat.RemessaEntregaFutura == true ? (int)TIPOMOVIMENTO.Saida
                                          : (int)TIPOMOVIMENTO.Outros,
                            Devolucao = nat.DevolucaoCompraVendaEntregaFutura == true || nat.DevolucaoRemessaEntregaFutura == true,
                            TipoCompraVenda = vf.Tipo ?? 0,
                            Situacao = mov.Situacao
                        };

            // AsExpandable lets LinqKit inline the MontaFiltros predicate so the database can run
            // it. The first ToList runs the query, and the sort then happens in memory. Sorting by
            // original date and number, then by movement date and number, keeps each original
            // invoice's movements together in date order. The result replaces whatever list was
            // there.
            listCompraVendaFuturaMovimento = query.AsExpandable().Where(MontaFiltros()).ToList()
                .OrderBy(x => x.DataOrigem).ThenBy(x => x.NumeroNotaOrigem).ThenBy(x => x.Data).ThenBy(x => x.NumeroNota)
                .ToList();
        }
    }
}
