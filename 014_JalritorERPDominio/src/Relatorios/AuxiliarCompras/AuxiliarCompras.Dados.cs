/*
 * Builds the purchase assistant's rows from sales, stock and package data. The periods are ordered
 * and capped at five, then passed to MontaPeriodos; the month list in _periodos drives the empty
 * check, the date window, every month cell and the overall average. Sales are read from V_Notas
 * and summed per product, company and month. Product details, stock and, optionally, available
 * stock are then loaded for the products that had sales. Each product and company pair becomes one
 * MV_AuxiliarCompras row. _analizarPorEmpresa decides whether companies are kept apart or merged
 * under code 0.
 */
using System;
using System.Collections.Generic;
using System.Globalization;
using System.Linq;
using Jalritor.ERP.Dominio.Relatorios.AuxiliarCompras.Entidades;

namespace Jalritor.ERP.Dominio.Relatorios.AuxiliarCompras
{
    public partial class AuxiliarCompras
    {
        /// <summary>
        /// The products sold in the filter's periods (net of sales returns), per company when the
        /// general setting analyses by company: the quantity of each month of each period with the
        /// period's average and total, the total and monthly average of all months, the current
        /// (or available) stock, and the purchase suggested to hold one month of average sales
        /// (to whole packages when the product has a package quantity; never below zero).
        /// </summary>
        public List<MV_AuxiliarCompras> CarregarDados(FiltrosAuxiliarCompras filtros)
        {
            // A null list counts as empty, and only the first five periods by sequence are kept
            // because the row has five column pairs.
            var periodos = (filtros.Periodos ?? new List<Periodo>()).OrderBy(x => x.SequencialPeriodo).Take(5).ToList();
            // The empty check and all month loops below read _periodos after this call, so it has
            // to run first.
            MontaPeriodos(periodos);
            // With no months or no companies there is nothing to read, and an empty list is
            // returned.
            if (_periodos.Count == 0 || filtros.CodEmpresas == null || filtros.CodEmpresas.Count == 0)
                return new List<MV_AuxiliarCompras>();

            // The window covers whole months. For example, periods spanning 15/03 to 10/05 give
            // inicio 01/03 and fim 01/06, and fim is exclusive in the query.
            DateTime inicio = periodos.Min(x => new DateTime(x.DataInicial.Year, x.DataInicial.Month, 1));
            DateTime fim = periodos.Max(x => new DateTime(x.DataFinal.Year, x.DataFinal.Month, 1)).AddMonths(1);
            var empresas = filtros.CodEmpresas;
            var grupos = filtros.CodProdutosGrupos ?? new List<int>();
            var marcas = filtros.CodProdutosMarcas ?? new List<int>();

            // Counts sales of goods or services that are not returns, plus return notes with Tipo
            // false. Empty group or brand lists mean no filter, and a product with no group or
            // brand is matched as 0. When companies are not analysed apart, the key uses company
            // 0, so all companies merge into one row.
            var vendas = (from nt in _db.V_Notas
                          join prod in _db.TAB_Produtos on nt.CodProdutos equals (int?)prod.Cod
                          where empresas.Contains(nt.CodEmpresas) && nt.DataEmissao >= inicio && nt.DataEmissao < fim
                             && (((nt.VendaMercadorias == true || nt.PrestacaoServicos == true) && nt.DevolucaoNotaOrigem != true) || (nt.DevolucaoNotaOrigem == true && nt.Tipo == false))
                             && (grupos.Count == 0 || grupos.Contains(prod.CodProdutosGrupos ?? 0))
                             && (marcas.Count == 0 || marcas.Contains(prod.CodProdutosMarcas ?? 0))
                          group nt by new { CodProdutos = prod.Cod, CodEmpresas = _analizarPorEmpresa ? nt.CodEmpresas : 0, nt.DataEmissao.Year, nt.DataEmissao.Month } into g
                          select new
                          {
                              // Returns are subtracted. For example, 10 sold and 3 returned in a
                              // month gives 7, which can go negative.
                              g.Key.CodProdutos,
                              g.Key.CodEmpresas,
                              g.Key.Year,
                              g.Key.Month,
                              Quantidade = g.Sum(x => x.DevolucaoNotaOrigem == true ? -(x.QuantidadeLiquida ?? 0) : (x.QuantidadeLiquida ?? 0))
                          }).ToList();

            // Only products with sales in the window get a row, so the following loads are limited
            // to these codes.
            var codProdutos = vendas.Select(x => x.CodProdutos).Distinct().ToList();
            // The left join keeps products without a brand, with Marca null.
            var produtos = (from prod in _db.TAB_Produtos
                            join mar in _db.TAB_ProdutosMarcas on prod.CodProdutosMarcas equals (int?)mar.Cod into ms
                            from mar in ms.DefaultIfEmpty()
                            where codProdutos.Contains(prod.Cod)
                            select new { prod.Cod, prod.Referencia, prod.Descricao, Marca = mar.Descricao, prod.QuantidadeProdutosEmbalagem, prod.UnidadeVendaEmbalagem }).ToList();

            // Stock is summed across the grouped companies, while the cost is the highest among
            // them.
            var estoques = (from est in _db.TAB_ProdutosEstoque
                            where codProdutos.Contains(est.CodProdutos) && empresas.Contains(est.CodEmpresas)
                            group est by new { est.CodProdutos, CodEmpresas = _analizarPorEmpresa ? est.CodEmpresas : 0 } into g
                            select new { g.Key.CodProdutos, g.Key.CodEmpresas, Estoque = g.Sum(x => x.EstoqueAtual) ?? 0, Custo = g.Max(x => x.Custo) ?? 0 }).ToList();

            // Keyed by product code and company code (0 when merged), matching the keys of vendas.
            var disponiveis = new Dictionary<Tuple<int, int>, decimal>();
            if (filtros.EstoqueAtualDisponivel == EstoqueAtualDisponivel.Disponivel && codProdutos.Count > 0)
            {
                // Either one group per company or a single group coded 0 holding every company, so
                // the dictionary keys line up with the sales keys.
                var grupoEmpresas = _analizarPorEmpresa ? empresas.Select(e => new { Cod = e, Lista = new List<int> { e } }).ToList() : new[] { new { Cod = 0, Lista = empresas } }.ToList();
                foreach (var empresa in grupoEmpresas)
                {
                    // Builds one row per product with the available-stock expression for this
                    // group's companies, filtered to the sold product codes.
                    string sql = "Select prod.Cod as CodProdutos, " + new RegrasDeNegocio.Produto.Estoque.EstoqueDisponivel(_db).QuerySQL(string.Join(",", empresa.Lista), "prod.Cod")
                        + " as Disponivel From TAB_Produtos prod Where prod.Cod in (" + string.Join(",", codProdutos) + ")";
                    // Columns map to EstoqueProduto by name, and a repeated key keeps the last
                    // value read.
                    foreach (var linha in _db.Database.SqlQuery<EstoqueProduto>(sql).ToList())
                        disponiveis[Tuple.Create(linha.CodProdutos, empresa.Cod)] = linha.Disponivel;
                }
            }

            var nomesEmpresas = _db.TAB_Empresas.Where(e => empresas.Contains(e.Cod)).Select(e => new { e.Cod, e.Descricao }).ToList();
            // This count of months divides the overall total; the earlier check keeps it above
            // zero.
            int totalMeses = _periodos.Count;
            var cultura = new CultureInfo("pt-BR");
            var lista = new List<MV_AuxiliarCompras>();

            // One row is produced for each distinct product and company pair found in the sales.
            foreach (var chave in vendas.Select(x => new { x.CodProdutos, x.CodEmpresas }).Distinct())
            {
                // produtos was loaded from the same codes as vendas, so each key has its product.
                var produto = produtos.First(p => p.Cod == chave.CodProdutos);
                var vendasLinha = vendas.Where(x => x.CodProdutos == chave.CodProdutos && x.CodEmpresas == chave.CodEmpresas).ToList();
                // A null package quantity becomes 0, which turns off the rounding to whole
                // packages.
                decimal embalagem = produto.QuantidadeProdutosEmbalagem ?? 0;
                var linha = new MV_AuxiliarCompras
                {
                    Cod = produto.Cod,
                    CodEmpresa = chave.CodEmpresas,
                    Empresa = nomesEmpresas.Where(e => e.Cod == chave.CodEmpresas).Select(e => e.Descricao).FirstOrDefault(),
                    Referencia = produto.Referencia,
                    Descricao = produto.Descricao,
                    Marca = produto.Marca,
                    QuantidadeProdutosEmbalagem = embalagem
                };

                var colunas = new List<Tuple<string, string>>();
                foreach (var periodo in periodos)
                {
                    // Month cells of this period, labelled like "2º Período" with the pt-BR short
                    // month name. A month without sales sums to 0.
                    var meses = _periodos.Where(m => m.Periodo == periodo.SequencialPeriodo).Select(m => new MV_AgrupamentoMeses
                    {
                        DescricaoPeriodo = periodo.SequencialPeriodo + "º Período",
                        Ano = m.Ano,
                        Mes = cultura.DateTimeFormat.GetAbbreviatedMonthName(m.Mes),
                        Quantidade = vendasLinha.Where(v => v.Year == m.Ano && v.Month == m.Mes).Sum(v => v.Quantidade),
                        QuantidadeEmbalagem = embalagem,
                        UnidadeEmbalagem = produto.UnidadeVendaEmbalagem
                    }).ToList();
                    // A period with no months adds no column, so the later periods move into
                    // earlier columns.
                    if (meses.Count == 0) continue;
                    decimal totalPeriodo = meses.Sum(m => m.Quantidade);
                    // Average and total are appended after the months. For example, 10, 0 and 5
                    // give a total of 15 and an average of 5.00.
                    meses.Add(new MV_AgrupamentoMeses { DescricaoPeriodo = meses[0].DescricaoPeriodo, Mes = _MediaMensalNome, Quantidade = decimal.Round(totalPeriodo / meses.Count, 2), QuantidadeEmbalagem = embalagem, UnidadeEmbalagem = produto.UnidadeVendaEmbalagem });
                    meses.Add(new MV_AgrupamentoMeses { DescricaoPeriodo = meses[0].DescricaoPeriodo, Mes = _TotalMensalNome, Quantidade = totalPeriodo, QuantidadeEmbalagem = embalagem, UnidadeEmbalagem = produto.UnidadeVendaEmbalagem });
                    // The first call, with true, renders the header labels into Item1, and the
                    // second renders the values into Item2.
                    colunas.Add(Tuple.Create(MontaPeriodosValores(new List<MV_AgrupamentoMeses>(meses), true), MontaPeriodosValores(meses)));
                }
                // Columns fill in order, and slots without a period get an empty string.
                linha.Periodo1 = colunas.Count > 0 ? colunas[0].Item1 : string.Empty; linha.ValoresPeriodo1 = colunas.Count > 0 ? colunas[0].Item2 : string.Empty;
                linha.Periodo2 = colunas.Count > 1 ? colunas[1].Item1 : string.Empty; linha.ValoresPeriodo2 = colunas.Count > 1 ? colunas[1].Item2 : string.Empty;
                linha.Periodo3 = colunas.Count > 2 ? colunas[2].Item1 : string.Empty; linha.ValoresPeriodo3 = colunas.Count > 2 ? colunas[2].Item2 : string.Empty;
                linha.Periodo4 = colunas.Count > 3 ? colunas[3].Item1 : string.Empty; linha.ValoresPeriodo4 = colunas.Count > 3 ? colunas[3].Item2 : string.Empty;
                linha.Periodo5 = colunas.Count > 4 ? colunas[4].Item1 : string.Empty; linha.ValoresPeriodo5 = colunas.Count > 4 ? colunas[4].Item2 : string.Empty;

                linha.TotalVendas = _periodos.Sum(m => vendasLinha.Where(v => v.Year == m.Ano && v.Month == m.Mes).Sum(v => v.Quantidade));
                // For example, a total of 90 over 6 months gives 15.00.
                linha.MediaGeral = decimal.Round(linha.TotalVendas / totalMeses, 2);

                var estoque = estoques.FirstOrDefault(e => e.CodProdutos == chave.CodProdutos && e.CodEmpresas == chave.CodEmpresas);
                decimal disponivel;
                // For Disponivel, a product missing from the dictionary counts as 0. Otherwise the
                // summed current stock is used, or 0 when there is no stock row.
                linha.Estoque = filtros.EstoqueAtualDisponivel == EstoqueAtualDisponivel.Disponivel
                    ? (disponiveis.TryGetValue(Tuple.Create(chave.CodProdutos, chave.CodEmpresas), out disponivel) ? disponivel : 0)
                    : estoque?.Estoque ?? 0;
                linha.CustoReposicao = estoque?.Custo ?? 0;
                linha.EstoqueMinimoSugerido = filtros.SugerirEstoqueMinimo ? linha.MediaGeral : 0;

                // For example, an average of 15, stock of 4 and a package of 6 give 11, rounded up
                // to 2 packages, so 12. Stock above the average gives 0.
                decimal sugestao = Math.Max(0, linha.MediaGeral - linha.Estoque);
                if (embalagem > 0)
                    sugestao = Math.Ceiling(sugestao / embalagem) * embalagem;
                linha.SugestaoCompra = sugestao;

                lista.Add(linha);
            }
            return lista;
        }

        /// <summary>
        /// Target of the raw SQL query; its property names must match the column aliases.
        /// </summary>
        private class EstoqueProduto
        {
            public int CodProdutos { get; set; }
            public decimal Disponivel { get; set; }
        }
    }
}
