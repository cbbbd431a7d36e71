/*
 * Builds the sales-by-category panel. It runs the sales SQL produced by Vendas and groups the rows
 * into panel lines. It then spreads each line's net value across the report periods and works out
 * totals, margin, share of revenue and sort order. The same database context is handed to Vendas,
 * so both work through one context. The grid level decides indentation and whether shares are
 * taken against the lines' own sum or a revenue figure the caller supplies.
 */
using Evvavex.Util;

using System.Collections.Generic;
using System.Linq;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Relatorios.Gerencial.Vendas.CategoriasProdutos.ModelView;
using Jalritor.Util.UI.Mensagens.Exception;

namespace Jalritor.ERP.Dominio.Relatorios.Gerencial.Vendas.CategoriasProdutos
{
    public class CategoriasProdutos
    {
        private DataBaseEntities _db = null;
        /// <summary>
        /// Uses the given context when there is one, otherwise creates its own.
        /// </summary>
        public CategoriasProdutos(DataBaseEntities db = null)
        {
            if (db != null) _db = db;
            else _db = new DataBaseEntities();
        }

        public MV_PainelVendas CarregaDados(MV_FiltrosConsultas filtros)
        {
            int mes,
                ano;
            string sql = string.Empty;
            List<int> periodos = new List<int>();
            List<MV_ConsultaDados> consultaPeriodo = new List<MV_ConsultaDados>();
            MV_PainelVendas dados = new MV_PainelVendas();
            Vendas oVendas = new Vendas(_db);
            decimal totalPeriodo = 0, totalGeralPeriodo = 0, totalCustoMedio = 0, totalCustoMedioDevolucao = 0, totalImpostos = 0, valor = 0,
                 valorDevolucao = 0, valorDescontoFinanceiro = 0;

            // Both dates are required because they feed the period list below; an empty one stops
            // the load with a business-rule error.
            if (string.IsNullOrEmpty(filtros.DataInicial) || string.IsNullOrEmpty(filtros.DataFinal)) throw new RegraDeNegocioException("Período não informado.").asError();

            sql = oVendas.RetornaSQLVenda(filtros, null);
            List<MV_ConsultaDados> consulta = _db.Database.SqlQuery<MV_ConsultaDados>(sql).ToList();


            // One panel line per distinct Cod, CodPai, Tipo and Descricao; CodProdutos comes from
            // the first row of each group.
            dados.DadosPainel = consulta.GroupBy(prod => new { prod.Cod, CodGrupoPai = prod.CodPai, prod.Tipo, prod.Descricao }).Select(g => new MV_DadosPainel { Cod = g.Key.Cod, Tipo = g.Key.Tipo, Descricao = g.Key.Descricao, CodPai = g.Key.CodGrupoPai, CodProdutos = g.Select(x => x.CodProdutos).FirstOrDefault() }).ToList();

            periodos = oVendas.MontaPeriodos(new MV_FiltrosPeriodo()
            {
                Agrupamento = filtros.Agrupamento,
                DataInicial = filtros.DataInicial.Date(),
                DataFinal = filtros.DataFinal.Date(),
                AnoComparacao = filtros.AnoComparacao
            });
            foreach (var item in dados.DadosPainel)
            {
                totalPeriodo = 0;
                valorDevolucao = 0;
                valorDescontoFinanceiro = 0;
                totalCustoMedio = 0;
                totalImpostos = 0;
                totalCustoMedioDevolucao = 0;
                valor = 0;
                totalGeralPeriodo = 0;

                // Level 1 gets two and level 2 four HTML non-breaking spaces before the
                // description, so deeper levels render indented; any other level is left as is.
                switch (filtros.NivelGrid.Int())
                {
                    case 1:
                        item.Descricao = "&nbsp;&nbsp;" + item.Descricao;
                        break;
                    case 2:
                        item.Descricao = "&nbsp;&nbsp;&nbsp;&nbsp;" + item.Descricao;
                        break;
                }

                for (int i = 0; i < periodos.Count; i++)
                {
                    switch (filtros.Agrupamento)
                    {
                        case Enumerados.Agrupamento.Anual:
                            consultaPeriodo = consulta.Where(x => x.Cod == item.Cod && x.Ano == periodos[i]).ToList();
                            break;
                        case Enumerados.Agrupamento.Mensal:
                        case Enumerados.Agrupamento.ComparativoMensal:
                            // A monthly period is a number whose first four digits are the year
                            // and the remaining digits the month, e.g. 202403 gives year 2024 and
                            // month digits "03".
                            ano = periodos[i].ToString().Substring(0, 4).Int();
                            mes = periodos[i].ToString().Remove(0, 4).Int();
                            consultaPeriodo = consulta.Where(x => x.Cod == item.Cod && x.Mes == mes && x.Ano == ano).ToList();
                            break;
                    }

                    if (consultaPeriodo.Count > 0)
                    {
                        totalGeralPeriodo = consultaPeriodo.Sum(x => x.ValorLiquido);
                        // Each period's net value goes into the line at index i, matching the
                        // order MontaPeriodos returned and MontaCabecalhoGrid uses for the
                        // headers.
                        oVendas.PopulaValorPeriodo(item, i, totalGeralPeriodo);
                        totalPeriodo += totalGeralPeriodo;
                        // Each component is rounded per period before being added, so these totals
                        // are sums of rounded period values, while totalPeriodo is not rounded.
                        valor += consultaPeriodo.Sum(x => x.Valor).Round(2);
                        valorDevolucao += consultaPeriodo.Sum(x => x.ValorDevolucao).Round(2);
                        valorDescontoFinanceiro += consultaPeriodo.Sum(x => x.ValorTotalDescontoFinanceiro).Round(2);
                        totalCustoMedio += consultaPeriodo.Sum(x => x.TotalCustoMedio).Round(2);
                        totalCustoMedioDevolucao += consultaPeriodo.Sum(x => x.TotalCustoMedioDevolucao).Round(2);
                        totalImpostos += consultaPeriodo.Sum(x => x.ValorTotalImpostos).Round(2);
                    }
                }

                item.Total = totalPeriodo;
                // Margin is the percent of net sales left after net cost and taxes. E.g. valor
                // 1000, no discount or returns, cost 600, taxes 100 gives 100 - 70 = 30. With net
                // sales zero or below it is 0.
                if ((valor - valorDescontoFinanceiro - valorDevolucao) > 0)
                    item.Margem = (100 - ((totalCustoMedio - totalCustoMedioDevolucao + totalImpostos) / (valor - valorDescontoFinanceiro - valorDevolucao) * 100)).Round(2);
                else item.Margem = 0;
            }

            if (filtros.NivelGrid == 0)
            {
                // At the top level each share is taken against the sum of all lines, e.g. totals
                // 300 and 700 give 30.0 and 70.0. When that sum is not positive, Perc is not set.
                decimal totalSoma = dados.DadosPainel.Sum(x => x.Total);
                if (totalSoma > 0)
                {
                    foreach (var item in dados.DadosPainel)
                    {
                        item.Perc = (item.Total / totalSoma * 100).Round(1);
                    }
                }
                dados.FaturamentoTotal = totalSoma;
            }
            else
            {
                // Below the top level, shares use filtros.Faturamento, and that same figure is
                // returned as the panel's total.
                if (filtros.Faturamento > 0)
                {
                    foreach (var item in dados.DadosPainel)
                    {
                        item.Perc = (item.Total / filtros.Faturamento * 100).Round(1);
                    }
                }
                dados.FaturamentoTotal = filtros.Faturamento;
            }

            // Highest total first, ties broken by CodProdutos and then by description.
            if (dados.DadosPainel.Count > 0) dados.DadosPainel = dados.DadosPainel.OrderByDescending(x => x.Total).ThenBy(x => x.CodProdutos).ThenBy(x => x.Descricao).ToList();


            dados.CabecalhoTextos = oVendas.MontaCabecalhoGrid(filtros.Agrupamento, periodos);
            return dados;
        }
    }
}
