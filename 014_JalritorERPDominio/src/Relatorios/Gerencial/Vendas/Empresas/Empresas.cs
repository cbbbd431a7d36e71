/*
 * Builds a sales panel per code and description over a chosen date range. A Vendas helper sharing
 * the same context supplies the SQL, the list of periods, the per-period cell filling and the grid
 * headers. Query rows are grouped into panel rows, then each row's net value is summed period by
 * period and added up into its total. Finally each row's share of the grand total is set and rows
 * are sorted by total, highest first.
 */
using Evvavex.Util;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Relatorios.Gerencial.Vendas.Empresas.ModelView;
using Jalritor.Util.UI.Mensagens.Exception;
using System;
using System.Collections.Generic;
using System.Linq;

namespace Jalritor.ERP.Dominio.Relatorios.Gerencial.Vendas.Empresas
{
    public class Empresas
    {
        DataBaseEntities _db = null;
        /// <summary>
        /// Uses the supplied context when given, so callers can share one; otherwise opens its own.
        /// </summary>
        public Empresas(DataBaseEntities db = null)
        {
            if (db != null)
                _db = db;
            else
                _db = new DataBaseEntities();
        }

        public MV_PainelVendas CarregaDados(MV_FiltrosConsultas filtros)
        {
            string consulta = string.Empty;
            List<int> periodos = new List<int>();
            List<MV_ConsultaDados> consultaDados = new List<MV_ConsultaDados>();
            var painel = new MV_PainelVendas();
            var atualizacao = new Vendas(_db);
            decimal valor = 0;
            decimal faturamentoTotal = 0;
            decimal valorCustoMedio = 0;
            decimal totalValorPeriodo = 0;

            // Both dates are required before any query runs, because they are converted with
            // Date() further down to build the periods.
            if (String.IsNullOrEmpty(filtros.DataInicial) || String.IsNullOrEmpty(filtros.DataFinal))
                throw new RegraDeNegocioException("Período não informado.").asError();

            consulta = atualizacao.RetornaSQLVenda(filtros, null);

            // The SQL from RetornaSQLVenda runs as raw text, and its columns are mapped onto
            // MV_ConsultaDados by property name.
            var result = _db.Database.SqlQuery<MV_ConsultaDados>(consulta).ToList();

            // One panel row per distinct Cod and Descricao pair; the values are filled in by the
            // loop below.
            painel.DadosPainel = result.GroupBy(prod => new { prod.Cod, prod.Descricao }).Select(g => new MV_DadosPainel
            {
                Descricao = g.Key.Descricao,
                Cod = g.Select(x => x.Cod).FirstOrDefault()
            }).ToList();

            periodos = atualizacao.MontaPeriodos(new MV_FiltrosPeriodo
            {
                Agrupamento = filtros.Agrupamento,
                DataInicial = filtros.DataInicial.Date(),
                DataFinal = filtros.DataFinal.Date(),
                AnoComparacao = filtros.AnoComparacao
            });

            foreach (var item in painel.DadosPainel)
            {
                // Accumulators are reset per row so that totals from one row do not carry into the
                // next.
                valor = 0;
                valorCustoMedio = 0;
                faturamentoTotal = 0;
                totalValorPeriodo = 0;

                for (int i = 0; i < periodos.Count; i++)
                {
                    switch (filtros.Agrupamento)
                    {
                        case Enumerados.Agrupamento.Anual:
                            {
                                consultaDados = result.Where(x => x.Cod == item.Cod && x.Ano == periodos[i]).ToList();

                                break;
                            }
                        case Enumerados.Agrupamento.Mensal:
                        case Enumerados.Agrupamento.ComparativoMensal:
                            {
                                int per = periodos[i];
                                // The period number holds the year in its first four digits and
                                // the month in the rest, e.g. 202403 gives ano 2024 and mes 3.
                                var ano = (per.ToString().Substring(0, 4)).Int();
                                per = periodos[i];
                                var mes = (per.ToString().Remove(0, 4)).Int();

                                consultaDados = result.Where(x => x.Cod == item.Cod && x.Mes == mes && x.Ano == ano).ToList();

                                break;
                            }
                    }

                    // A period with no matching rows leaves its cell untouched and adds nothing to
                    // the total.
                    if (consultaDados.Count > 0)
                    {
                        totalValorPeriodo = consultaDados.Sum(x => x.ValorLiquido);

                        // The index i ties the value to the same position as the period in
                        // periodos, and therefore to its header column.
                        atualizacao.PopulaValorPeriodo(item, i, totalValorPeriodo);

                        valor += totalValorPeriodo;

                        faturamentoTotal += consultaDados.Sum(x => x.Valor).Round(2);

                        valorCustoMedio += consultaDados.Sum(x => x.TotalCustoMedio).Round(2);
                    }
                }

                item.Total = valor;
            }

            decimal totalGeral = painel.DadosPainel.Sum(x => x.Total);
            // Skips the division when the grand total is zero, leaving every Perc at its default;
            // e.g. totals 300 and 100 give 75 and 25.
            if (totalGeral > 0)
            {
                foreach (var item in painel.DadosPainel)
                {
                    item.Perc = (item.Total / totalGeral * 100).Round(2);
                }
            }

            painel.FaturamentoTotal = totalGeral;

            if (painel.DadosPainel.Count > 0)
                painel.DadosPainel = painel.DadosPainel.OrderByDescending(x => x.Total).ToList();

            // Headers are built from the same periods list so that the columns line up with the
            // values.
            painel.CabecalhoTextos = atualizacao.MontaCabecalhoGrid(filtros.Agrupamento, periodos);

            return painel;
        }
    }
}
