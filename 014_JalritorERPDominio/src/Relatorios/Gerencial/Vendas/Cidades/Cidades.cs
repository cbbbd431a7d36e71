/*
 * Builds a sales panel for one level of a location hierarchy. It runs the SQL that
 * `Vendas.RetornaSQLVenda` produces and groups the result rows into panel rows. For each panel row
 * it then sums net sales into one slot per period from `MontaPeriodos`, and from the running
 * totals it derives margin and markup. Share percentages are taken against the panel's own grand
 * total at the state level, or against the caller's `Faturamento` at deeper levels. Rows come back
 * sorted by total, with column headers built from the same period list.
 */
using System.Collections.Generic;
using System.Linq;
using System.Data;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Relatorios.Gerencial.Vendas.Cidades.ModelView;
using Evvavex.Util;
using System;
using System.Data.SqlClient;
using Jalritor.Util.UI.Mensagens.Exception;
using VendasEnumerados = Jalritor.ERP.Dominio.Relatorios.Gerencial.Vendas.Enumerados;

namespace Jalritor.ERP.Dominio.Relatorios.Gerencial.Vendas.Cidades
{
    public class Cidades
    {
        private DataBaseEntities _db = null;

        /// <summary>
        /// Uses the caller's context when one is given, so the queries here run on it; otherwise it
        /// creates its own.
        /// </summary>
        public Cidades(DataBaseEntities db = null)
        {
            if (db != null)
                _db = db;
            else
                _db = new DataBaseEntities();
        }

        public MV_PainelVendas CarregaDados(MV_FiltrosConsultas filtros)
        {
            int mes, ano;
            string sql = string.Empty;
            List<int> periodos = new List<int>();
            List<MV_ConsultaDados> dadosConsulta = new List<MV_ConsultaDados>();

            MV_PainelVendas dados = new MV_PainelVendas();

            Vendas metodo = new Vendas(_db);

            decimal Total = 0, TotalLiquido = 0, TotalDevolucao = 0;
            decimal TotalCusto = 0, TotalCustoLiquido = 0, TotalCustoDevolucao = 0, TotalImpostos = 0;
            decimal TotalLinha = 0;


            // Both dates must be present before any SQL is built; `DataInicial` and `DataFinal`
            // are also parsed with `Date()` further down.
            if (string.IsNullOrEmpty(filtros.DataInicial) || string.IsNullOrEmpty(filtros.DataFinal))
                throw new RegraDeNegocioException("Período não informado.").asError();

            sql = metodo.RetornaSQLVenda(filtros, null);

            List<MV_ConsultaDados> resultadoConsulta = _db.Database.SqlQuery<MV_ConsultaDados>(sql).ToList();

            // Each panel row keeps the `Cod` of the first result row in its group, and the period
            // filters below match result rows by that `Cod` alone.
            dados.DadosPainel = resultadoConsulta.GroupBy(cid => new { cid.CodPai, cid.Tipo, cid.Descricao, cid.GrupoEconomico }).Select(
                g => new MV_DadosPainel()
                {
                    Tipo = g.Key.Tipo,
                    Descricao = g.Key.Descricao,
                    CodPai = g.Key.CodPai,
                    GrupoEconomico = (g.Key.GrupoEconomico > 0),
                    Cod = g.Select(x => x.Cod).FirstOrDefault()
                }).ToList();

            periodos = metodo.MontaPeriodos(new MV_FiltrosPeriodo()
            {
                Agrupamento = filtros.Agrupamento,
                DataInicial = filtros.DataInicial.Date(),
                DataFinal = filtros.DataFinal.Date(),
                AnoComparacao = filtros.AnoComparacao
            });

            // `item` is a panel row; its totals, margin, markup and percentage are all filled in
            // place.
            foreach (var item in dados.DadosPainel)
            {
                // Every total is reset for each row, so margin and markup cover all its periods.
                Total = 0;
                TotalLinha = 0;
                TotalLiquido = 0;
                TotalDevolucao = 0;
                TotalCusto = 0;
                TotalCustoLiquido = 0;
                TotalCustoDevolucao = 0;
                TotalImpostos = 0;

                // Indents the description with two HTML non-breaking spaces per level below
                // `Estados`: `Cidades` gets 2, `Produtos` gets 8. A value outside the enum leaves
                // the text unchanged.
                switch ((Enumerados.NivelGrid)ConversorHelper.Int(filtros.NivelGrid)) //dados de cidades
                {
                    case Enumerados.NivelGrid.Estados: break;
                    case Enumerados.NivelGrid.Cidades: item.Descricao = "&nbsp;&nbsp;" + item.Descricao; break;
                    case Enumerados.NivelGrid.GrupoEconomico: item.Descricao = "&nbsp;&nbsp;&nbsp;&nbsp;" + item.Descricao; break;
                    case Enumerados.NivelGrid.Clientes: item.Descricao = "&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;" + item.Descricao; break;
                    case Enumerados.NivelGrid.Produtos: item.Descricao = "&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;" + item.Descricao; break;
                }

                // The index `i` is the period's slot in the row, matching the order of the headers
                // built from the same `periodos` list.
                for (int i = 0; i < periodos.Count; i++) // Preenche os valores para cada período
                {
                    switch (filtros.Agrupamento)
                    {
                        case VendasEnumerados.Agrupamento.Anual:
                            dadosConsulta = resultadoConsulta.Where(x => x.Cod == item.Cod && x.Ano == periodos[i]).ToList();
                            break;
                        case VendasEnumerados.Agrupamento.Mensal:
                        case VendasEnumerados.Agrupamento.ComparativoMensal:
                            // Monthly periods are integers whose first four digits are the year
                            // and whose remaining digits are the month, so the string is split 4 +
                            // rest.
                            ano = periodos[i].ToString().Substring(0, 4).Int();
                            mes = periodos[i].ToString().Remove(0, 4).Int();

                            dadosConsulta = resultadoConsulta.Where(x => x.Cod == item.Cod && x.Mes == mes && x.Ano == ano).ToList();
                            break;
                    }

                    // A period with no rows leaves its slot unset and adds nothing to the totals.
                    if (dadosConsulta.Count() > 0)
                    {
                        // The row's `Total` adds these unrounded sums, while the `TotalLiquido`
                        // and cost totals add each period's sum rounded to 2 places.
                        TotalLinha = dadosConsulta.Sum(x => x.ValorLiquido);
                        metodo.PopulaValorPeriodo(item, i, TotalLinha);

                        Total += TotalLinha;
                        TotalLiquido += dadosConsulta.Sum(x => x.ValorLiquido).Round(2);
                        TotalDevolucao += dadosConsulta.Sum(x => x.ValorDevolucao).Round(2);
                        TotalCusto += dadosConsulta.Sum(x => x.TotalCustoMedio).Round(2);
                        TotalCustoLiquido += dadosConsulta.Sum(x => x.TotalCustoMedioLiquido).Round(2);
                        TotalCustoDevolucao += dadosConsulta.Sum(x => x.TotalCustoMedioDevolucao).Round(2);
                        TotalImpostos += dadosConsulta.Sum(x => x.ValorTotalImpostos).Round(2);
                    }
                }

                item.Total = Total;

                // Margin is the percentage of net sales left after net cost and taxes. For
                // example, net 1000, net cost 600 and taxes 100 give 100 - 70 = 30. Zero or
                // negative net sales give 0.
                item.Margem = TotalLiquido > 0
                    ? (100 - (TotalCustoLiquido + TotalImpostos) / TotalLiquido * 100).Round(2)
                    : 0;

                // Markup is profit over net cost as a percentage. For example, net 1000 with cost
                // 600 and no returns gives 400 / 600 * 100 = 66.67. Zero net cost gives 100.
                item.MRK = (TotalCusto - TotalCustoDevolucao) != 0
                    ? ((TotalLiquido - (TotalCusto - TotalCustoDevolucao)) / (TotalCusto - TotalCustoDevolucao) * 100).Round(2)
                    : 100;
            }

            // At the state level the shares are against the sum of this panel's rows. For example,
            // 250 out of 1000 gives 25.0. If that sum is not positive, `Perc` is left unset.
            if(filtros.NivelGrid == (int)Enumerados.NivelGrid.Estados)
            {
                decimal faturamentoTotal = dados.DadosPainel.Sum(x => x.Total);

                if (faturamentoTotal > 0)
                {
                    foreach (var item in dados.DadosPainel)
                    {
                        item.Perc = (item.Total / faturamentoTotal * 100).Round(1);
                    }
                }

                dados.FaturamentoTotal = faturamentoTotal;
            }
            else
            {
                // At deeper levels the caller's `Faturamento` is the denominator and is returned
                // as the panel total, so the shares stay relative to that figure.
                if(filtros.Faturamento > 0)
                {
                    foreach (var item in dados.DadosPainel)
                    {
                        item.Perc = (item.Total / filtros.Faturamento * 100).Round(1);
                    }
                }
                dados.FaturamentoTotal = filtros.Faturamento;
            }

            if (dados.DadosPainel.Count > 0)
                dados.DadosPainel = dados.DadosPainel.OrderByDescending(x => x.Total).ToList();

            // The headers come from the same period list used to fill the slots, so the columns
            // line up with the values.
            dados.CabecalhoTextos = metodo.MontaCabecalhoGrid(filtros.Agrupamento, periodos);

            return dados;
        }
    }
}
