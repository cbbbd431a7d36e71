/*
 * Builds the sales-by-product panel for one filter. It loads the child groups of the selected
 * group, then runs a sales query for products, adding a grouped part when child groups exist.
 * Group rows and product rows are merged into panel lines. For each line and each period from
 * Vendas.MontaPeriodos, it picks the matching query rows, stores the net value per period and
 * accumulates the totals used for margin and markup. Lines with no data are dropped, percentages
 * and revenue are set by grid level, and the lines are sorted.
 */
using Jalritor.ERP.Dominio.Relatorios.Gerencial.Vendas.Produtos.ModelView;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.Util.UI.Mensagens.Exception;
using System;
using System.Collections.Generic;
using System.Linq;
using Evvavex.Util;
using System.Data.SqlClient;

namespace Jalritor.ERP.Dominio.Relatorios.Gerencial.Vendas.Produtos {
    public class Produtos {
        /// <summary>
        /// Set at the start of CarregaDados and read by both SQL builders, so those builders depend
        /// on CarregaDados having stored the filter first.
        /// </summary>
        MV_FiltrosConsultas _filtrosConsultas;
        DataBaseEntities _db = null;

        /// <summary>
        /// Uses the given context when one is passed, so the Vendas helpers created below share it;
        /// otherwise it creates its own.
        /// </summary>
        public Produtos(DataBaseEntities db = null) {
            if (db != null)
                _db = db;
            else
                _db = new DataBaseEntities();
        }

        public MV_PainelVendas CarregaDados(MV_FiltrosConsultas filtros) {
            _filtrosConsultas = filtros;
            string sql = string.Empty;
            string strAgrupamento = string.Empty;
            List<int> periodos = new List<int>();
            MV_PainelVendas resultado = new MV_PainelVendas();
            List<MV_DadosPainel> _listDadosPainel = new List<MV_DadosPainel>();
            List<MV_ProdutosConsulta> _listDadosPainelFilho = new List<MV_ProdutosConsulta>();
            Vendas vendas = new Vendas(_db);
            decimal custoMerc;
            decimal custMercDev;
            decimal vTotalProd;
            decimal vTotalNota;
            decimal vTotalDevolucao;
            decimal vTotalDesconto;
            decimal totalLinha;
            decimal vTotalImpostos;
            decimal vDevolucao;
            decimal valorLiquido = 0;
            bool adicionaLinha = false;
            // A period is required; a missing start or end date raises a business-rule exception
            // before any query runs.
            if (string.IsNullOrEmpty(filtros.DataInicial) || string.IsNullOrEmpty(filtros.DataFinal))
                throw new Jalritor.Util.UI.Mensagens.Exception.RegraDeNegocioException("Período não informado.").asError();

            strAgrupamento += RetornaSQLAgrupamentos();

            // @CodPai only fills the CodPai column, and a null group code becomes an empty string.
            // The parent filter itself is written into the SQL text.
            List<MV_Agrupamentos> res = _db.Database.SqlQuery<MV_Agrupamentos>(strAgrupamento, new SqlParameter("@CodPai", (object)_filtrosConsultas.CodigoAgrupamento ?? string.Empty)).ToList();

            // The product-only query always runs. The grouped query is appended with UNION only
            // when the selected group has child groups, and UNION also drops duplicate rows.
            sql += RetornaSQLProdutos(false);
            if (res.Count() > 0) {
                sql += System.Environment.NewLine + " Union " + System.Environment.NewLine;
                sql += RetornaSQLProdutos(true, res);
            }


            var DadosProdutos = _db.Database.SqlQuery<MV_ProdutosConsulta>(sql).ToList();

            // Rows typed "P" are product rows. Tipo must be non-null here, or Equals throws.
            List<MV_ProdutosConsulta> Produtos = DadosProdutos
                .Where(x => x.Tipo.Equals("P"))
                .Select(x => x)
                .ToList();

            // Turns each product row into an entry with the filter's group as parent, so child
            // groups and products become a single list of candidate lines.
            foreach (MV_ProdutosConsulta produtos in Produtos) {
                res.Add(new MV_Agrupamentos
                {
                    Cod = produtos.Cod,
                    CodPai = filtros.CodigoAgrupamento,
                    Tipo = produtos.Tipo,
                    CodProdutos = produtos.CodProdutos,
                    Descricao = produtos.Descricao,
                    Nivel = produtos.NivelGrupo
                });

            }

            // A product appears once per period in the query result, so grouping by code, type,
            // description, parent and level collapses those rows into one line. The line's
            // CodProdutos comes from the first member of its group.
            _listDadosPainel = res.GroupBy(prod => new { prod.Cod, prod.Tipo, prod.Descricao, CodGrupoPai = prod.CodPai, prod.Nivel })
                             .Select(g => new MV_DadosPainel
                             {
                                 Cod = g.Key.Cod,
                                 Tipo = g.Key.Tipo,
                                 Descricao = g.Key.Descricao,
                                 CodPai = g.Key.CodGrupoPai,
                                 Nivel = g.Key.Nivel,
                                 CodProdutos = g.Select(x => x.CodProdutos).FirstOrDefault(),
                             }).ToList();


            // The periods come back as integers. Annual ones are compared to Ano directly; monthly
            // ones are split below as yyyymm.
            periodos = vendas.MontaPeriodos(new MV_FiltrosPeriodo
            {
                Agrupamento = filtros.Agrupamento,
                DataInicial = filtros.DataInicial.Date(),
                DataFinal = filtros.DataFinal.Date(),
                AnoComparacao = filtros.AnoComparacao
            });

            // All accumulators are reset for each line, so no totals carry over from the previous
            // line.
            foreach (MV_DadosPainel item in _listDadosPainel) {
                custoMerc = 0;
                custMercDev = 0;
                vTotalProd = 0;
                vTotalNota = 0;
                vTotalDevolucao = 0;
                vTotalDesconto = 0;
                valorLiquido = 0;
                totalLinha = 0;
                vTotalImpostos = 0;
                vDevolucao = 0;
                adicionaLinha = false;

                // Indents by grid depth, two &nbsp; per level. The level comes from the filter, so
                // every line gets the same indent; levels 0 and above 4 get none.
                switch (((decimal)filtros.NivelGrid).Int()) {
                    case 1:
                        item.Descricao = "&nbsp;&nbsp;" + item.Descricao;
                        break;
                    case 2:
                        item.Descricao = "&nbsp;&nbsp;&nbsp;&nbsp;" + item.Descricao;
                        break;
                    case 3:
                        item.Descricao = "&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;" + item.Descricao;
                        break;
                    case 4:
                        item.Descricao = "&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;" + item.Descricao;
                        break;
                    default:
                        break;
                }

                for (int i = 0; i < periodos.Count; i++) {
                    switch (filtros.Agrupamento) {
                        case Enumerados.Agrupamento.Anual:
                            // The level match is a substring test, so a line collects every row
                            // whose NivelGrupo contains its own level. Product lines are narrowed
                            // further to their own product code.
                            var lstAnual = DadosProdutos.Where(a => a.NivelGrupo.Contains(item.Nivel) && a.Ano == periodos[i]);
                            if (item.Tipo.Equals("P"))
                                lstAnual = lstAnual.Where(x => x.CodProdutos.Equals(item.CodProdutos));

                            _listDadosPainelFilho = lstAnual.ToList();
                            if (_listDadosPainelFilho.Count > 0)
                                adicionaLinha = true;

                            break;
                        case Enumerados.Agrupamento.Mensal:
                        case Enumerados.Agrupamento.ComparativoMensal:
                            // Splits a yyyymm period. For example, 202403 gives year 2024 (first
                            // four digits) and month 3 (the remainder).
                            var ano = periodos[i].ToString().Substring(0, 4).Int();
                            var mes = periodos[i].ToString().Remove(0, 4).Int();
                            var lstmensal = DadosProdutos.Where(m => m.NivelGrupo.Contains(item.Nivel) && m.Ano == ano && m.Mes == mes).ToList();
                            if (item.Tipo.Equals("P"))
                                lstmensal = lstmensal.Where(x => x.CodProdutos.Equals(item.CodProdutos)).ToList();

                            _listDadosPainelFilho = lstmensal.ToList();
                            if (_listDadosPainelFilho.Count > 0)
                                adicionaLinha = true;

                            break;
                        default:
                            break;
                    }

                    // The unrounded net for period i is stored in that period's column. The
                    // rounded sums below feed only margin and markup.
                    totalLinha = _listDadosPainelFilho.Sum(x => x.ValorLiquido);
                    vendas.PopulaValorPeriodo(item,i,totalLinha);
                    
                    vTotalProd += totalLinha;

                    vTotalNota += _listDadosPainelFilho.Sum(x => x.Valor).Round(2);
                    valorLiquido += _listDadosPainelFilho.Sum(x => x.ValorLiquido).Round(2);
                    vTotalDevolucao += _listDadosPainelFilho.Sum(x => x.ValorDevolucao).Round(2);
                    vTotalDesconto += _listDadosPainelFilho.Sum(x => x.ValorDevolucao).Round(2);

                    custoMerc += _listDadosPainelFilho.Sum(x => x.TotalCustoMedio).Round(2);
                    custMercDev += _listDadosPainelFilho.Sum(x => x.TotalCustoMedioDevolucao).Round(2);

                    vDevolucao += _listDadosPainelFilho.Sum(x => x.ValorTotalDescontoFinanceiro).Round(2);
                    vTotalImpostos += _listDadosPainelFilho.Sum(x => x.ValorTotalImpostos).Round(2);


                }

                // Total is the sum of the per-period net values.
                item.Total = vTotalProd;

                // Margin is 100 minus (net cost + taxes) as a percentage of (gross - returns - the
                // financial discount held in vDevolucao). For example, gross 1000, returns 100 and
                // discount 0 give a base of 900; cost 500 - 50 + taxes 90 = 540, which is 60%, so
                // margin is 40. A non-positive base gives 0.
                if (vTotalNota - vTotalDevolucao - vDevolucao > 0)
                    item.Margem = (100 - ((custoMerc - custMercDev + vTotalImpostos) / (vTotalNota - vTotalDevolucao - vDevolucao) * 100)).Round(2);
                else
                    item.Margem = 0;

                // Markup is (net - net cost) / net cost × 100. For example, net 850 and cost 450
                // give 88.89. A net cost of zero yields 100.
                if (custoMerc - custMercDev != 0)
                    item.MRK = (((valorLiquido - (custoMerc-custMercDev))/(custoMerc-custMercDev))*100).Round(2);
                else
                    item.MRK = 100;


                // Lines with no rows in every period are left out of the panel.
                if (adicionaLinha)
                    resultado.DadosPainel.Add(item);
            }

            // At level 0, each share is taken of the panel's own grand total; for example, 250 of
            // 1000 gives 25.0. At deeper levels, shares use the revenue passed in the filter,
            // which is returned unchanged as FaturamentoTotal.
            if (filtros.NivelGrid == 0) {
                decimal totalMes = resultado.DadosPainel.Sum(x => x.Total);
                if (totalMes > 0) {
                    foreach (MV_DadosPainel itm in resultado.DadosPainel) {
                        itm.Perc = (itm.Total / totalMes * 100).Round(1);
                    }
                }
                resultado.FaturamentoTotal = totalMes;
            } else {

                if (filtros.Faturamento > 0) {
                    foreach (MV_DadosPainel itm in resultado.DadosPainel) {
                        itm.Perc = (itm.Total / filtros.Faturamento * 100).Round(1);
                    }
                }

                resultado.FaturamentoTotal = filtros.Faturamento;
            }

            // Sorts by total, highest first, then by product code and description to settle ties.
            if (resultado.DadosPainel.Count > 0)
                resultado.DadosPainel = resultado.DadosPainel.OrderByDescending(x => x.Total)
                                                             .ThenBy(x => x.CodProdutos)
                                                             .ThenBy(x => x.Descricao)
                                                             .ToList();

            // The header texts come from the same period list, so each header sits in the same
            // position as the value stored for that period.
            resultado.CabecalhoTextos=vendas.MontaCabecalhoGrid(filtros.Agrupamento, periodos);

            return resultado;
        }
        
        /// <summary>
        /// Selects the direct child groups of the filter's group and marks them with empty Tipo and
        /// CodProdutos, which sets them apart from product rows. The group code is converted with
        /// Long() before it goes into the SQL text.
        /// </summary>
        string RetornaSQLAgrupamentos() {
            string sql = string.Empty;
            sql = "  Select convert(varchar, Cod) as Cod, " + System.Environment.NewLine;
            sql = sql + " @CodPai as CodPai, " + System.Environment.NewLine;
            sql = sql + " '' as CodProdutos, " + System.Environment.NewLine;
            sql = sql + " '' as Tipo, " + System.Environment.NewLine;
            sql = sql + " Descricao, " + System.Environment.NewLine;
            sql = sql + " isnull(Nivel,'') as Nivel " + System.Environment.NewLine;
            sql = sql + " From TAB_ProdutosGrupos " + System.Environment.NewLine;
            sql = sql + " Where CodGrupoPai = " + _filtrosConsultas.CodigoAgrupamento.Long().ToString() + System.Environment.NewLine;
           
            return sql;
        }


        /// <summary>
        /// The SQL is built by Vendas.RetornaSQLVenda from the stored filter. The flag and the
        /// group list select the grouped form of the query.
        /// </summary>
        string RetornaSQLProdutos(bool montaSQlAgrupamento, List<MV_Agrupamentos> agrupamentos = null) {
            return new Vendas(_db).RetornaSQLVenda(_filtrosConsultas, new MV_FiltrosEspecificos { MontaSQLAgrupamento = montaSQlAgrupamento, Agrupamentos = agrupamentos });
        }

    }
}
