/*
 * Builds the similarity-group sales panel. It runs the sales SQL built by Vendas and groups the
 * rows into one entry per code, parent, type and description. Each entry then gets per-period net
 * values, a total and a margin; the periods come from Vendas.MontaPeriodos and are matched against
 * each row's year or its year and month. Percentages are taken either against the panel's own sum
 * or against the faturamento passed in the filters, depending on the grid level. The list is then
 * sorted and given column headers built from the same periods.
 */
using Evvavex.Util;
using Jalritor.ERP.Dominio.Repositorio;
using System.Collections.Generic;
using System.Linq;

namespace Jalritor.ERP.Dominio.Relatorios.Gerencial.Vendas.Similaridades
{
    public class Similaridades
    {
        private DataBaseEntities _db = null;
        /// <summary>
        /// Uses the caller's context when one is given, so queries share it; otherwise the class
        /// creates its own.
        /// </summary>
        public Similaridades(DataBaseEntities db = null)
        {
            if (db != null)
                _db = db;
            else
                _db = new DataBaseEntities();
        }

        public MV_PainelVendas CarregaDados(MV_FiltrosConsultas filtros)
        {
            string sql = string.Empty;
            var periodos = new List<int>();
            var lstConsulta = new List<ModelView.MV_ConsultaDados>();
            var ret = new MV_PainelVendas();
            // Vendas gets the same context, so its SQL and helper methods run against it.
            Vendas vendas = new Vendas(_db);
            decimal totalValor = 0;
            decimal totalValorDevolucao = 0;
            decimal totalCustoMedio = 0;
            decimal totalCustoMedioDevolucao = 0;
            decimal total = 0;

            sql = vendas.RetornaSQLVenda(filtros);
            var lstDados = _db.Database.SqlQuery<ModelView.MV_ConsultaDados>(sql).ToList();
            // Cod is part of the group key, so FirstOrDefault just returns that key value; rows
            // for the same code in different periods fold into one entry.
            ret.DadosPainel = lstDados
                .GroupBy(prod => new { prod.Cod, CodPai = prod.SimilaridadePai, prod.Tipo, prod.Descricao })
                .Select(g => new MV_DadosPainel { Tipo = g.Key.Tipo, Descricao = g.Key.Descricao, CodPai = g.Key.CodPai, Cod = g.Select(x => x.Cod).FirstOrDefault() })
                .ToList();

            periodos = vendas.MontaPeriodos(new MV_FiltrosPeriodo()
            {
                Agrupamento = filtros.Agrupamento,
                DataInicial = filtros.DataInicial.Date(),
                DataFinal = filtros.DataFinal.Date(),
                AnoComparacao = filtros.AnoComparacao
            });

            //PopulaPainel
            foreach (var item in ret.DadosPainel)
            {
                // The accumulators are declared outside the loop, so they must be reset for each
                // panel entry.
                total = 0;
                totalValor = 0;
                totalValorDevolucao = 0;
                totalCustoMedio = 0;
                totalCustoMedioDevolucao = 0;

                // An empty description gets a placeholder label.
                if (item.Descricao.Equals(""))
                    item.Descricao = "Sem Grupo de Similaridade";

                switch (((decimal)filtros.NivelGrid).Int())
                {
                    // At grid level 1 the description is prefixed with two HTML non-breaking
                    // spaces, which indents the row when shown.
                    case 1:
                        item.Descricao = "&nbsp;&nbsp;" + item.Descricao;
                        break;
                }

                for (int i = 0; i < periodos.Count; i++)
                {
                    int ano;

                    switch (filtros.Agrupamento)
                    {
                        case Enumerados.Agrupamento.Anual:
                            // For annual grouping each period is a plain year, compared with Ano.
                            lstConsulta = lstDados.Where(x => x.Cod == item.Cod && x.Ano == periodos[i]).ToList();
                            break;

                        case Enumerados.Agrupamento.Mensal:
                        case Enumerados.Agrupamento.ComparativoMensal:
                            // Monthly periods hold the year in the first four digits: e.g. 202403
                            // gives ano 2024, and Remove(0, 4) leaves "03", so mes is 3.
                            ano = periodos[i].ToString().Substring(0, 4).Int();
                            int mes = periodos[i].ToString().Remove(0, 4).Int();
                            lstConsulta = lstDados.Where(x => x.Cod == item.Cod && x.Mes == mes && x.Ano == ano).ToList();
                            break;
                    }
                    // A period with no rows leaves that period slot of the entry untouched and
                    // adds nothing to the totals.
                    if (lstConsulta.Count > 0)
                    {
                        var periodoValor = lstConsulta.Sum(x => x.ValorLiquido);

                        vendas.PopulaValorPeriodo(item, i, periodoValor);

                        // The total uses unrounded net values, while the margin inputs are rounded
                        // to 2 decimals for each period.
                        total += periodoValor;
                        totalValor += lstConsulta.Sum(x => x.Valor).Round(2);
                        totalValorDevolucao += lstConsulta.Sum(x => x.ValorDevolucao).Round(2);
                        totalCustoMedio += lstConsulta.Sum(x => x.TotalCustoMedio).Round(2);
                        totalCustoMedioDevolucao += lstConsulta.Sum(x => x.TotalCustoMedioDevolucao).Round(2);
                    }
                }
                item.Total = total;

                // Margin is 100 minus cost as a percentage of net sales: e.g. sales 1000, returns
                // 0, cost 700, returned cost 0 gives 100 - 70 = 30. Zero or negative net sales
                // give 0, which avoids dividing by zero.
                if ((totalValor - totalValorDevolucao) > 0)
                    item.Margem = (100 - (((totalCustoMedio - totalCustoMedioDevolucao) / (totalValor - totalValorDevolucao)) * 100)).Round(2);
                else
                    item.Margem = 0;
            }

            //Totaliza
            decimal totalGeral = 0;
            // At grid level 0 the shares are against the panel's own sum, which also becomes
            // FaturamentoTotal: e.g. totals 300 and 700 give 30.0 and 70.0. Other levels use the
            // faturamento the caller supplies.
            if (filtros.NivelGrid == 0)
            {
                totalGeral = ret.DadosPainel.Sum(x => x.Total);
                if (totalGeral > 0)
                {
                    foreach (var item in ret.DadosPainel)
                    {
                        item.Perc = (((item.Total / totalGeral) * 100).Round(1));
                    }
                }
                ret.FaturamentoTotal = totalGeral;
            }
            else
            {
                if (filtros.Faturamento > 0)
                {
                    foreach (var item in ret.DadosPainel)
                    {
                        item.Perc = (((item.Total / filtros.Faturamento) * 100).Round(1));
                    }
                }
                ret.FaturamentoTotal = filtros.Faturamento;
            }

            if (ret.DadosPainel.Count > 0)
            {
                // With a CodigoAgrupamento set, entries are ordered by description; otherwise by
                // total, largest first.
                if (!string.IsNullOrEmpty(filtros.CodigoAgrupamento))
                    ret.DadosPainel = ret.DadosPainel.OrderBy(x => x.Descricao).ToList();
                else
                    ret.DadosPainel = ret.DadosPainel.OrderByDescending(x => x.Total).ToList();
            }

            // Headers come from the same period list, so column positions match the index i passed
            // to PopulaValorPeriodo.
            ret.CabecalhoTextos = vendas.MontaCabecalhoGrid(filtros.Agrupamento, periodos);
            return ret;
        }
    }
}
