/*
 * Builds the product summary with total net and gross weights, which is skipped when the summary
 * filter is off. CarregaResumoProdutos first fills the shared listaResumoProdutos. Weight rows
 * then come either from the weight view joined to the movement items (lot-based weighing) or from
 * each item's unit weights in listaMovimentacoesItens, which must already be loaded. The weights
 * are summed per product onto the summary rows, and the list is replaced, sorted by product name.
 */
using Jalritor.ERP.Dominio.Relatorios.Estoques.Movimentacoes.ModelView;
using System.Collections.Generic;
using System.Linq;

namespace Jalritor.ERP.Dominio.Relatorios.Estoques.Movimentacoes
{
    public partial class Movimentacoes
    {
        private void CarregaResumoProdutosPesos()
        {
            // With the filter off, the summary becomes an empty list and no weight queries run.
            if (!filtros.ResumoProdutos)
            {
                listaResumoProdutos = new List<MV_ResumoProdutos>();
                return;
            }

            // A null setting counts as false, so unit weights are used.
            var calcularPeso = _db.ConfGeral.CalcularPesoPorLote ?? false;

            // When this is 1, a weight row must belong to the item's company; otherwise any
            // company's row for the item matches.
            var ControlarProdutosLotesDetalhesEmpresas = _db.ConfGeral.ControlarProdutosLotesDetalhesEmpresas == 1;

            CarregaResumoProdutos();

            List<MV_ResumoProdutos> listaPeso;

            if (calcularPeso)
            {
                // This is a left join: an item with several weight rows (for example several lots)
                // yields one row each, and an item with none yields product 0 with zero weights.
                // The nullable casts cover the missing side.
                listaPeso = (from it in QueryMovimentacoesItens()
                             from itPeso in _db.VIEW_NotasItensPesos
                                               .Where(x => it.CodNotasItens == x.CodNotasItens &&
                                                           (it.CodEmpresas == x.CodEmpresas || ControlarProdutosLotesDetalhesEmpresas == false))
                                               .DefaultIfEmpty()
                             select new MV_ResumoProdutos()
                             {
                                 CodProdutos = (int?)itPeso.CodProdutos ?? 0,
                                 PesoLiquido = (decimal?)itPeso.PesoLiquido ?? 0,
                                 PesoBruto = (decimal?)itPeso.PesoBruto ?? 0
                             }).ToList();
            }
            else
            {
                // The unit weight is multiplied by the net quantity, e.g. 2.5 × 4 gives 10. If
                // either value is null, the result falls back to 0, because ?? applies to the
                // whole product.
                listaPeso = listaMovimentacoesItens.Select(it =>
                {
                    return new MV_ResumoProdutos()
                    {
                        CodProdutos = it.CodProdutos ?? 0,
                        PesoLiquido = it.PesoLiquido * it.QuantidadeLiquida ?? 0,
                        PesoBruto = it.PesoBruto * it.QuantidadeLiquida ?? 0
                    };
                }).ToList();
            }

            // This is a left join, so products without any weight row stay in the summary with zero weights.
            // Within each product the weights are summed and the other fields come from its first
            // row.
            var query = from prod in listaResumoProdutos
                        from itPeso in listaPeso.Where(p => p.CodProdutos == prod.CodProdutos).DefaultIfEmpty(new MV_ResumoProdutos())
                        group new { prod, itPeso } by prod.CodProdutos into g
                        select new MV_ResumoProdutos
                        {
                            CodProdutos = g.Key,
                            Produto = g.Select(x => x.prod.Produto).FirstOrDefault(),
                            NCM = g.Select(x => x.prod.NCM).FirstOrDefault(),
                            QuantidadeEntrada = g.Select(x => x.prod.QuantidadeEntrada).FirstOrDefault(),
                            ValorTotalEntrada = g.Select(x => x.prod.ValorTotalEntrada).FirstOrDefault(),
                            QuantidadeSaida = g.Select(x => x.prod.QuantidadeSaida).FirstOrDefault(),
                            ValorTotalSaida = g.Select(x => x.prod.ValorTotalSaida).FirstOrDefault(),
                            PesoLiquido = g.Sum(x => x.itPeso.PesoLiquido),
                            PesoBruto = g.Sum(x => x.itPeso.PesoBruto),
                            CodNotasItens = g.Select(x => x.prod.CodNotasItens).FirstOrDefault(),
                            ExibirLotesEmResumoProdutos = g.Select(x => x.prod.ExibirLotesEmResumoProdutos).FirstOrDefault()
                        };

            // Sorts by product name, and this list replaces the one CarregaResumoProdutos
            // produced.
            listaResumoProdutos = query.OrderBy(x => x.Produto).ToList();
        }
    }
}
