/*
 * Builds and runs one SQL query that lists active products with their net sold quantity per
 * monthly period, available stock and a cost, then adds totals and, unless the analysis is by
 * product, rolls rows up into parent rows for groups, brands or categories. A caller first gets
 * the yyyyMM list from RetornaPeriodosMovimentacao, places it in MV_Filtros.PeriodosMovimentacao,
 * then calls CarregaDados. CarregaDados stores the filters in _filtros, which
 * CalculaTotaisProdutos and RetornaPais read afterwards. Filter text goes into the SQL through
 * TextoSql, which doubles quotes, or ListaCodigos, which strips characters other than code-list
 * ones.
 */
using System;
using System.Data;
using System.Collections.Generic;
using System.Text;
using System.Linq;

using Evvavex.Util;

using Jalritor.Util.UI.Mensagens.Exception;
using Jalritor.ERP.Dominio.Relatorios.Gerencial.Estoques.ModelView;
using Jalritor.ERP.Dominio.Repositorio;
using static Evvavex.Util.ConversorHelper;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Produto.Estoque.Entidades;

namespace Jalritor.ERP.Dominio.Relatorios.Gerencial.Estoques.Movimentacao
{
    public class Movimentacao
    {
        /// <summary>
        /// Shared by every query in this class; either the context passed in or a new one.
        /// </summary>
        DataBaseEntities _db = null;
        /// <summary>
        /// Set by CarregaDados and read by the private methods, so they only work after it.
        /// </summary>
        MV_Filtros _filtros = null;
        /// <summary>
        /// Reused between calls and cleared at the start of CarregaDados.
        /// </summary>
        StringBuilder _sqlGeral = null;

        public Movimentacao(DataBaseEntities db = null)
        {
            if (db != null)
                _db = db;
            else
                _db = new DataBaseEntities();

            _sqlGeral = new StringBuilder();
        }

        #region Métodos Públicos
        /// <summary>
        /// Returns one row per active product matching the filters, with columns
        /// QuantidadeLiquidaP0..Pn-1, Disponivel and Custo, plus the columns added by
        /// CalculaTotaisProdutos. Throws RegraDeNegocioException when either date is blank.
        /// </summary>
        public DataTable CarregaDados(MV_Filtros mvFiltros)
        {
            _filtros = mvFiltros;
            string dataInicial = string.Empty;

            DataTable dtProdutos = new DataTable();

            if (string.IsNullOrWhiteSpace(_filtros.DataInicial) || string.IsNullOrWhiteSpace(_filtros.DataFinal))
                throw new RegraDeNegocioException("Período não informado.");

            _sqlGeral.Clear();
            // The 'P' prefix keeps product codes apart from the numeric parent codes that
            // CalculaTotaisProdutos later writes into the same Cod column. A lookup like Cod='5'
            // then finds only the parent row.
            _sqlGeral.AppendLine(" Select 'P' + convert(varchar, prod.Cod) as Cod, ");

            // CodGrupoPai links each product to its parent row. For brand and category, a null or
            // 0 code becomes -1, which matches the 'Sem … cadastrada' row that RetornaPais adds.
            switch (_filtros.Analise)
            {
                case Enumerados.Analise.Grupo:
                    _sqlGeral.AppendLine(" Convert(Varchar, prod.CodProdutosGrupos) as CodGrupoPai, ");
                    break;
                case Enumerados.Analise.Produto:
                    _sqlGeral.AppendLine(" '' as CodGrupoPai, ");
                    break;
                case Enumerados.Analise.Marca:
                    _sqlGeral.AppendLine(" Convert(Varchar, isnull(nullif(prod.CodProdutosMarcas, 0), -1)) as CodGrupoPai, ");
                    break;
                case Enumerados.Analise.Categoria:
                    _sqlGeral.AppendLine(" Convert(Varchar, isnull(nullif(prod.CodCategorias, 0), -1)) as CodGrupoPai, ");
                    break;
            }

            _sqlGeral.AppendLine(" prod.Descricao, ");
            if (_filtros.UsarControleReferencias)
                _sqlGeral.AppendLine(" prod.Referencia, ");

            if (_filtros.UsarControleMarcas)
                _sqlGeral.AppendLine(" marca.Descricao as Marca, ");

            if (_filtros.ExibirCategoriaProduto)
                _sqlGeral.AppendLine(" cat.Descricao as Categoria, ");

            _sqlGeral.AppendLine(" convert(varchar,prod.Cod) as CodProdutos, ");

            // One column per period. With periods for March, April and May, P0 runs from
            // DataInicial to the last day of March, P1 covers all of April, and P2 runs from 1 May
            // to DataFinal.
            for (int i = 0; i < _filtros.PeriodosMovimentacao.Count; i++)
            {
                if (i == 0)
                    dataInicial = _filtros.DataInicial;
                else
                    dataInicial = string.Format("01/{0}/{1}", TextoHelper.Substring(_filtros.PeriodosMovimentacao[i], 4, 2), TextoHelper.Substring(_filtros.PeriodosMovimentacao[i], 0, 4));

                // Sums sales and bonus notes with Situacao 'N' in the period and companies. The
                // outer isnull turns a missing sum into 0.
                _sqlGeral.AppendLine(" isnull((Select isnull(Sum(nt.QuantidadeLiquida),0) ");
                _sqlGeral.AppendLine(" 	From est.TAB_Notas nt ");
                _sqlGeral.AppendLine("    Inner Join TAB_NaturezaOperacao nat on nat.Cod = nt.CodNaturezaOperacao ");
                _sqlGeral.AppendLine(" 	where nt.CodProdutos = prod.Cod ");
                _sqlGeral.AppendLine(" 	and (nt.VendaMercadorias = 1 or (nat.Tipo = 1 and nat.Bonificacao = 1)) ");
                _sqlGeral.AppendLine("    and nt.Situacao = 'N' ");
                _sqlGeral.AppendLine("    and nt.dataEmissao >= convert(datetime,'" + TextoSql(dataInicial) + "', 103) ");

                // Only the last period ends at DataFinal. Earlier periods end on the last day of
                // their own month.
                if (i == (_filtros.PeriodosMovimentacao.Count - 1))
                    _sqlGeral.AppendLine(" and nt.dataEmissao <= convert(datetime,'" + TextoSql(_filtros.DataFinal) + "', 103) ");
                else
                    _sqlGeral.AppendLine(string.Format(" and nt.dataEmissao <= convert(datetime,'{0}', 103) ", Evvavex.Util.DateHelper.UltimoDiaMes(ConversorHelper.Date(dataInicial))));

                // Company codes go into the IN list after ListaCodigos keeps only digits, commas,
                // minus signs and spaces.
                _sqlGeral.AppendLine(" and nt.CodEmpresas in (" + ListaCodigos(_filtros.CodEmpresas) + ")");
                _sqlGeral.AppendLine(" ), 0) ");

                //DEVOLUÇÕES
                _sqlGeral.AppendLine(" - isnull((Select isnull(Sum(nt.QuantidadeLiquida), 0) ");
                _sqlGeral.AppendLine(" 	From est.TAB_Notas nt ");
                _sqlGeral.AppendLine(" 	where nt.CodProdutos = prod.Cod ");
                // Return notes with Tipo 0 in the same period and companies are subtracted, so the
                // column holds net quantity.
                _sqlGeral.AppendLine(" 	and nt.DevolucaoNotaOrigem = 1 ");
                _sqlGeral.AppendLine("    and nt.Tipo = 0 ");
                _sqlGeral.AppendLine("    and nt.Situacao = 'N' ");
                _sqlGeral.AppendLine("    and nt.dataEmissao >= convert(datetime,'" + TextoSql(dataInicial) + "', 103) ");

                if (i == (_filtros.PeriodosMovimentacao.Count - 1))
                    _sqlGeral.AppendLine(" and nt.dataEmissao <= convert(datetime,'" + TextoSql(_filtros.DataFinal) + "', 103) ");
                else
                    _sqlGeral.AppendLine(string.Format(" and nt.dataEmissao <= convert(datetime,'{0}', 103) ", Evvavex.Util.DateHelper.UltimoDiaMes(ConversorHelper.Date(dataInicial))));

                _sqlGeral.AppendLine(" and nt.CodEmpresas in (" + ListaCodigos(_filtros.CodEmpresas) + ")");
                // The alias must stay QuantidadeLiquidaP{i}, because CalculaTotaisProdutos reads
                // columns by that name. The trailing comma is there because Disponivel follows.
                _sqlGeral.AppendLine(string.Format(" ), 0) as QuantidadeLiquidaP{0}, ", i));
            }

            // Settings for the shared stock SQL builder: it correlates on prod.Cod, uses the
            // report's companies and asks for stock type Estoque.
            Jalritor.ERP.Dominio.RegrasDeNegocio.Produto.Estoque.Entidades.MV_FiltrosConsultas mvFiltros2 = new Jalritor.ERP.Dominio.RegrasDeNegocio.Produto.Estoque.Entidades.MV_FiltrosConsultas()
            {
                AliasGrupo = string.Empty,
                AliasProduto = "prod.Cod",
                CodEmpresas = _filtros.CodEmpresas,
                CodOrdensServicosNewEX = string.Empty,
                CodPedidosItensEX = string.Empty,
                CodPreVendaEX = string.Empty,
                DesconsiderarEmpresasConfiguradorGeral = false,
                Formula = string.Empty,
                Mobile = false,
                RemoveParentesesCodEmpresasEstoqueAtual = true,
                TipoEstoque = (int)Jalritor.ERP.Dominio.RegrasDeNegocio.Produto.Estoque.Entidades.TipoEstoque.Estoque,
            };

            _sqlGeral.AppendLine(new Jalritor.ERP.Dominio.RegrasDeNegocio.Produto.Estoque.Estoque(_db).EstoqueDisponivelSQL(mvFiltros2) + " as Disponivel, ");

            // With totals on, TipoCusto chooses the Custo expression. Otherwise Custo is 0, which
            // makes TotalEstoqueDisponivel 0 for every row.
            if (_filtros.MostrarTotalEstoque)
            {
                Jalritor.ERP.Dominio.RegrasDeNegocio.Produto.Estoque.Estoque estoque = new Jalritor.ERP.Dominio.RegrasDeNegocio.Produto.Estoque.Estoque(_db);

                switch (_filtros.TipoCusto)
                {
                    case Enumerados.TipoCusto.Custo:
                        _sqlGeral.AppendLine(estoque.SQLCusto(_filtros.CodEmpresas, "prod.Cod ", _filtros.TipoEstoque, "", "", 0, "", "") + " as Custo ");
                        break;
                    case Enumerados.TipoCusto.CustoMedio:
                        _sqlGeral.AppendLine(estoque.SQLCustoMedio(_filtros.CodEmpresas, "prod.Cod ", _filtros.TipoEstoque, "", "", 0, "", "") + " as Custo ");
                        break;
                    case Enumerados.TipoCusto.CustoReposicao:
                        // Replacement cost is read from the product itself, with null counted as
                        // 0.
                        _sqlGeral.AppendLine(" isnull(prod.CustoCotacaoLiquido,0) as Custo ");
                        break;
                    case Enumerados.TipoCusto.ValorComercial:
                        _sqlGeral.AppendLine(estoque.SQLValorComercial(_filtros.CodEmpresas, "prod.Cod ") + " as Custo ");
                        break;
                }
            }
            else
            {
                _sqlGeral.AppendLine(" 0 as Custo ");
            }

            _sqlGeral.AppendLine(" From TAB_Produtos prod ");

            // The brand join is also needed for a text search, since MontaFiltroPesquisaQualquer
            // receives the alias "marca".
            if (_filtros.UsarControleMarcas || !string.IsNullOrWhiteSpace(_filtros.FiltroPesquisa))
                _sqlGeral.AppendLine(" Left Outer Join TAB_ProdutosMarcas marca on marca.Cod = prod.CodProdutosMarcas ");

            if (_filtros.ExibirCategoriaProduto)
                _sqlGeral.AppendLine(" Left Outer Join TAB_Categorias cat on cat.Cod = prod.CodCategorias ");

            _sqlGeral.AppendLine(" where isnull(prod.Ativo,0) = 1 ");

            // Zero or less means no category filter.
            if (_filtros.CodCategorias > 0)
                _sqlGeral.AppendLine(string.Format(" And prod.CodCategorias = {0} ", _filtros.CodCategorias));

            // Product codes are ints, so they are joined into the IN list as they are.
            if (_filtros.CodProdutos.Any())
                _sqlGeral.AppendLine(" AND prod.Cod in (" + string.Join(",", _filtros.CodProdutos) + ") ");

            if (!string.IsNullOrWhiteSpace(_filtros.CodMarcas))
            {
                // Several brand codes use IN; a single code uses equality.
                if (_filtros.CodMarcas.Contains(","))
                    _sqlGeral.AppendLine(" And prod.CodProdutosMarcas in (" + ListaCodigos(_filtros.CodMarcas) + ") ");
                else
                    _sqlGeral.AppendLine(" And prod.CodProdutosMarcas  = " + ListaCodigos(_filtros.CodMarcas) + " ");
            }

            if (!string.IsNullOrWhiteSpace(_filtros.FiltroPesquisa))
                new Estoques(_db).MontaFiltroPesquisaQualquer(ref _sqlGeral, _filtros, "prod", "marca");

            // ComMovimento keeps only products whose net quantity is above zero in at least one
            // period. It repeats the per-period expressions above, joined by OR.
            if (_filtros.RotatividadeProdutos == Enumerados.RotatividadeProdutos.ComMovimento)
            {
                _sqlGeral.AppendLine(" And ( ");

                for (int i = 0; i < _filtros.PeriodosMovimentacao.Count; i++)
                {
                    if (i == 0)
                        dataInicial = _filtros.DataInicial;
                    else
                    {
                        dataInicial = string.Format("01/{0}/{1}", TextoHelper.Substring(_filtros.PeriodosMovimentacao[i], 4, 2), TextoHelper.Substring(_filtros.PeriodosMovimentacao[i], 0, 4));
                        // OR goes before every term except the first.
                        _sqlGeral.AppendLine(" Or ");
                    }

                    _sqlGeral.AppendLine(" isnull((Select Sum(nt.QuantidadeLiquida) ");
                    _sqlGeral.AppendLine(" 	From est.TAB_Notas nt ");
                    _sqlGeral.AppendLine("    Inner Join TAB_NaturezaOperacao nat On nat.Cod = nt.CodNaturezaOperacao ");
                    _sqlGeral.AppendLine(" 	where nt.CodProdutos = prod.Cod ");
                    _sqlGeral.AppendLine(" 	And (nt.VendaMercadorias = 1 Or (nat.Tipo = 1 And nat.Bonificacao = 1)) ");
                    _sqlGeral.AppendLine("    And nt.Situacao = 'N' ");
                    _sqlGeral.AppendLine("    And nt.dataEmissao >= convert(datetime,'" + TextoSql(dataInicial) + "', 103) ");

                    if (i == (_filtros.PeriodosMovimentacao.Count - 1))
                        _sqlGeral.AppendLine(" and nt.dataEmissao <= convert(datetime,'" + TextoSql(_filtros.DataFinal) + "', 103) ");
                    else
                        _sqlGeral.AppendLine(string.Format(" and nt.dataEmissao <= convert(datetime,'{0}', 103) ", Evvavex.Util.DateHelper.UltimoDiaMes(ConversorHelper.Date(dataInicial))));

                    _sqlGeral.AppendLine(" and nt.CodEmpresas in (" + ListaCodigos(_filtros.CodEmpresas) + ")");
                    _sqlGeral.AppendLine(" ), 0) ");

                    //DEVOLUÇÕES
                    _sqlGeral.AppendLine(" - isnull((Select Sum(nt.QuantidadeLiquida) ");
                    _sqlGeral.AppendLine(" 	From est.TAB_Notas nt ");
                    _sqlGeral.AppendLine(" 	where nt.CodProdutos = prod.Cod ");
                    _sqlGeral.AppendLine(" 	And nt.DevolucaoNotaOrigem = 1 ");
                    _sqlGeral.AppendLine("    and nt.Tipo = 0 ");
                    _sqlGeral.AppendLine("    and nt.Situacao = 'N' ");
                    _sqlGeral.AppendLine("    And nt.dataEmissao >= convert(datetime,'" + TextoSql(dataInicial) + "', 103) ");
                    _sqlGeral.AppendLine(" and nt.CodEmpresas in (" + ListaCodigos(_filtros.CodEmpresas) + ")");

                    // This return term checks DataFinal or the month end after the company filter,
                    // but the date range is the same as in the SELECT column.
                    if (i == (_filtros.PeriodosMovimentacao.Count - 1))
                        _sqlGeral.AppendLine(" and nt.dataEmissao <= convert(datetime,'" + TextoSql(_filtros.DataFinal) + "', 103) ");
                    else
                        _sqlGeral.AppendLine(string.Format(" and nt.dataEmissao <= convert(datetime,'{0}', 103) ", Evvavex.Util.DateHelper.UltimoDiaMes(ConversorHelper.Date(dataInicial))));

                    _sqlGeral.AppendLine(" ), 0) > 0 ");
                }

                _sqlGeral.AppendLine(") ");
            }

            // The whole statement runs once; the filters are already part of its text.
            dtProdutos = _db.GerarTabela(_sqlGeral.ToString(), "tab");

            //CALCULA SOMATÓRIOS DOS PRODUTOS
            CalculaTotaisProdutos(dtProdutos);

            return dtProdutos;
        }

        /// <summary>
        /// Adds Total, MediaMensal, DispMeses and TotalEstoqueDisponivel to each product row, then
        /// builds parent total rows. Example with 3 periods of 30, 0 and 30 and Disponivel 50:
        /// Total is 60, MediaMensal is 20 and DispMeses is 2.5. With a DispMeses filter of 2, the
        /// row is removed.
        /// </summary>
        private void CalculaTotaisProdutos(DataTable dtProdutos)
        {
            decimal decTotalAuxiliar = 0;
            string strCodPaiAuxiliar = string.Empty;

            // Loaded before the rows are processed. For analysis by product no case matches, so
            // the table stays empty.
            DataTable dtCodigosPais = RetornaPais();
            dtProdutos.Columns.Add("Total", typeof(decimal));
            dtProdutos.Columns.Add("MediaMensal", typeof(decimal));
            dtProdutos.Columns.Add("DispMeses", typeof(decimal));
            dtProdutos.Columns.Add("TotalEstoqueDisponivel", typeof(decimal));

            // The loop walks backwards so that removing row i does not shift rows still to be
            // visited.
            for (int i = dtProdutos.Rows.Count - 1; i >= 0; i--)
            {
                decTotalAuxiliar = 0;

                for (int prd = 0; prd <= _filtros.PeriodosMovimentacao.Count - 1; prd++)
                    decTotalAuxiliar += dtProdutos.Rows[i]["QuantidadeLiquidaP" + prd.ToString()].Decimal();

                dtProdutos.Rows[i]["Total"] = decTotalAuxiliar;
                dtProdutos.Rows[i]["MediaMensal"] = decTotalAuxiliar / _filtros.PeriodosMovimentacao.Count;
                // A zero monthly average is replaced by 1, so DispMeses then equals Disponivel.
                dtProdutos.Rows[i]["DispMeses"] = dtProdutos.Rows[i]["Disponivel"].Decimal() / (dtProdutos.Rows[i]["MediaMensal"].Decimal() == 0 ? 1 : dtProdutos.Rows[i]["MediaMensal"]).Decimal();
                dtProdutos.Rows[i]["TotalEstoqueDisponivel"] = dtProdutos.Rows[i]["Disponivel"].Decimal() * dtProdutos.Rows[i]["Custo"].Decimal();

                //TRATAMENTO DISPONIBILIDADE NO ESTOQUE (SE EXISTIR VALOR INFORMADO)
                if (_filtros.DispMeses > 0)
                {
                    if (dtProdutos.Rows[i]["DispMeses"].Decimal() > _filtros.DispMeses)
                        dtProdutos.Rows.Remove(dtProdutos.Rows[i]);
                }
            }

            //SE O RELATÓRIO NÃO FOR ANALÍTICO SÓ MONTA AS LINHAS TOTALIZADORAS
            if (_filtros.Analise != Enumerados.Analise.Produto)
            {
                // Distinct parent codes of the product rows that remain, used to find the first
                // level of parents.
                strCodPaiAuxiliar = string.Join(",", dtProdutos.AsEnumerable().Select(x => x.Field<string>("CodGrupoPai")).ToArray().Distinct());

                // Climbs the hierarchy one level per pass. The next list is the CodGrupoPai of
                // this pass's parents, and the loop stops when no parent row matches. Brands and
                // categories have CodGrupoPai 0, so their second pass looks up Cod 0.
                while (dtProdutos.Rows.Count > 0)
                {
                    DataRow[] dtrPais = dtCodigosPais.Select("Cod in (" + strCodPaiAuxiliar + ") ");

                    if (dtrPais.Count() == 0)
                        break;

                    strCodPaiAuxiliar = string.Empty;

                    foreach (DataRow dtrPai in dtrPais)
                    {
                        //SE NÃO EXISTIR A LINHA DO PAI, CRIA
                        if (dtProdutos.Select("Cod='" + dtrPai["Cod"] + "'").Count() == 0)
                        {
                            DataRow dtrLinha = dtProdutos.NewRow();
                            dtrLinha["Cod"] = dtrPai["Cod"];

                            // A parent whose own parent is 0 gets an empty CodGrupoPai and becomes
                            // a top-level row.
                            if (dtrPai["CodGrupoPai"].Int() == 0)
                                dtrLinha["CodGrupoPai"] = string.Empty;
                            else
                                dtrLinha["CodGrupoPai"] = dtrPai["CodGrupoPai"];

                            dtrLinha["Descricao"] = dtrPai["Descricao"];
                            dtrLinha["CodProdutos"] = string.Empty;

                            // The sums use the rows whose CodGrupoPai is this parent: products and
                            // any sub-group rows added in earlier passes. Parent rows get only
                            // these sums, with Total, MediaMensal and DispMeses left unset.
                            for (int prd = 0; prd <= _filtros.PeriodosMovimentacao.Count - 1; prd++)
                                dtrLinha["QuantidadeLiquidaP" + prd.ToString()] = dtProdutos.Compute("Sum(QuantidadeLiquidaP" + prd.ToString() + ")", "CodGrupoPai='" + dtrPai["Cod"] + "'").Decimal();

                            dtrLinha["Disponivel"] = dtProdutos.Compute("Sum(Disponivel)", "CodGrupoPai='" + dtrPai["Cod"] + "'").Decimal();
                            dtrLinha["TotalEstoqueDisponivel"] = dtProdutos.Compute("Sum(TotalEstoqueDisponivel)", "CodGrupoPai='" + dtrPai["Cod"] + "'").Decimal();

                            dtProdutos.Rows.Add(dtrLinha);
                        }
                        else
                        {
                            // The row may exist from an earlier pass. Its sums are recomputed so
                            // that child rows added since then are included.
                            DataRow dtrLinha = dtProdutos.Select("Cod='" + dtrPai["Cod"] + "'").First();

                            for (int prd = 0; prd <= _filtros.PeriodosMovimentacao.Count - 1; prd++)
                                dtrLinha["QuantidadeLiquidaP" + prd.ToString()] = dtProdutos.Compute("Sum(QuantidadeLiquidaP" + prd.ToString() + ")", "CodGrupoPai='" + dtrPai["Cod"] + "'").Decimal();

                            dtrLinha["Disponivel"] = dtProdutos.Compute("Sum(Disponivel)", "CodGrupoPai='" + dtrPai["Cod"] + "'").Decimal();
                            dtrLinha["TotalEstoqueDisponivel"] = dtProdutos.Compute("Sum(TotalEstoqueDisponivel)", "CodGrupoPai='" + dtrPai["Cod"] + "'").Decimal();
                        }
                    }

                    // Reads CodGrupoPai as an int, which holds for the group table and for the
                    // literal 0 in the brand and category queries.
                    strCodPaiAuxiliar = string.Join(",", dtrPais.AsEnumerable().Select(x => x.Field<int>("CodGrupoPai").ToString()).ToArray().Distinct());
                }
            }
        }
        /// <summary>
        /// Returns the possible parent rows (Cod, Descricao, CodGrupoPai) for the current analysis.
        /// Groups come with their own parents. Brands and categories form a flat list plus a -1 row
        /// for products that have none.
        /// </summary>
        private DataTable RetornaPais()
        {
            DataTable dtPais = new DataTable();
            StringBuilder sqlGeral = new StringBuilder();

            switch (_filtros.Analise)
            {
                case Enumerados.Analise.Grupo:
                    dtPais = _db.GerarTabela("Select Cod, Descricao, CodGrupoPai From TAB_ProdutosGrupos", "tab");
                    break;
                case Enumerados.Analise.Marca:
                    sqlGeral.AppendLine(" Select Cod, Descricao, 0 as CodGrupoPai ");
                    sqlGeral.AppendLine(" From TAB_ProdutosMarcas ");
                    sqlGeral.AppendLine(" Union ");
                    sqlGeral.AppendLine(" Select -1 as Cod, 'Sem marca cadastrada' as Descricao, 0 as CodGrupoPai ");
                    dtPais = _db.GerarTabela(sqlGeral.ToString(), "tab");
                    break;
                case Enumerados.Analise.Categoria:
                    sqlGeral.AppendLine(" Select Cod, Descricao, 0 as CodGrupoPai ");
                    sqlGeral.AppendLine(" From TAB_Categorias ");
                    sqlGeral.AppendLine(" Union ");
                    sqlGeral.AppendLine(" Select -1 as Cod, 'Sem categoria cadastrada' as Descricao, 0 as CodGrupoPai ");
                    dtPais = _db.GerarTabela(sqlGeral.ToString(), "tab");
                    break;
            }

            return dtPais;
        }
        /// <summary>
        /// Lists every month from the initial month to the final month, inclusive, as yyyyMM.
        /// Example: November to February of the next year gives 4 entries. The do-while always adds
        /// the first month, even when the final date is earlier. Throws when either date is
        /// DateTime.MinValue.
        /// </summary>
        public List<string> RetornaPeriodosMovimentacao(DateTime datainicial, DateTime dataFinal)
        {
            if (datainicial == DateTime.MinValue || dataFinal == DateTime.MinValue)
                throw new RegraDeNegocioException("Período não informado.");

            int ano = Int(datainicial.ToString("yyyy"));
            int mes = Int(datainicial.ToString("MM"));
            int competenciaFinal = Int(dataFinal.ToString("yyyyMM"));
            int competenciaAuxiliar = 0;

            List<string> periodos = new List<string>();

            do
            {
                //ADD DATA AUXILIAR NA LISTA
                periodos.Add(ano.ToString("0000") + mes.ToString("00"));

                // December rolls over to January of the next year.
                if (mes == 12)
                {
                    mes = 1;
                    ano += 1;
                }
                else
                    mes += 1;

                // The next month as a yyyyMM number, so it compares in calendar order with
                // competenciaFinal.
                competenciaAuxiliar = Int(ano.ToString("0000") + mes.ToString("00"));
            }
            while (competenciaAuxiliar <= competenciaFinal);

            return periodos;
        }
        #endregion

        /// <summary>
        /// Doubles single quotes so the value stays inside its SQL string literal. Null stays null.
        /// </summary>
        private static string TextoSql(string valor)
        {
            return valor == null ? null : valor.Replace("'", "''");
        }

        /// <summary>
        /// Keeps only digits, commas, minus signs and spaces. For example "1, 2;3" becomes "1, 23".
        /// Null stays null.
        /// </summary>
        private static string ListaCodigos(string valor)
        {
            if (valor == null)
                return null;

            return new string(valor.Where(x => char.IsDigit(x) || x == ',' || x == '-' || x == ' ').ToArray());
        }
    }
}
