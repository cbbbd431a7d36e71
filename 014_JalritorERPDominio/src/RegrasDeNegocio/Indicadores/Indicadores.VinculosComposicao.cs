/*
 * Turns an indicator's saved filters and formula into SQL text and reads query results back into
 * chart data. The AjustaVinculos methods scan the custom filters in _parametros and raise link
 * flags that mark which related data a filter depends on. RetornaFiltrosIndicadores writes each
 * filter as an AND clause under the alias of the data source. MontaSelecaoComposicao and
 * RetornaSqlSelecaoComposicao walk formula tokens, check operators through ValidaOperadorFormula,
 * turn names into SQL terms and guard divisors against zero. The second also computes each
 * component's value first and emits DECLARE/SET statements before a final SELECT, and
 * RetornaDadosIndicador runs a finished query and maps each row into Dados objects.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Linq;
using System.Text;
using Jalritor.ERP.Dominio.RegrasDeNegocio.FiltrosParametros;
using Jalritor.ERP.Dominio.RegrasDeNegocio.FiltrosParametros.Entidades;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Graficos.Entidades;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Indicadores.Entidades;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Indicadores.Entidades.Vinculos;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Util.UI.Mensagens.Exception;
using Evvavex.Util;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Indicadores
{
    public partial class Indicadores
    {
        /// <summary>
        /// Raises a link flag on vinculosNotas for each kind of custom filter in _parametros. Flags
        /// are only ever set to true, never cleared, so any flag already true when the method is
        /// called stays true. An empty filter list leaves the object unchanged. Several filters
        /// mapping to the same flag simply set it again.
        /// </summary>
        private void AjustaVinculosNotas(ref MV_VinculosNotas vinculosNotas)
        {
            if (_parametros.FiltrosParametrosPersonalizados.Count > 0)
            {
                foreach (TAB_FiltrosParametrosPersonalizados filtro in _parametros.FiltrosParametrosPersonalizados)
                {
                    // Product attribute filters need the product link, filters on individual
                    // products, packaging, crops or price tables need the note items, and city,
                    // region and route filters need the client link. Components not listed here
                    // raise no flag.
                    switch (filtro.Componente)
                    {
                        case ComponenteFiltrosParametros.ListaProdutosCategorias:
                        case ComponenteFiltrosParametros.ListaComponentes:
                        case ComponenteFiltrosParametros.ListaProdutosGrades:
                        case ComponenteFiltrosParametros.ListaProdutosGrupos:
                        case ComponenteFiltrosParametros.ListaProdutosMarcas:
                        case ComponenteFiltrosParametros.ListaGrupoSimilaridade:
                            vinculosNotas.VincularProdutos = true;
                            break;
                        case ComponenteFiltrosParametros.ListaProdutosCulturas:
                        case ComponenteFiltrosParametros.ListaProdutosEmbalagens:
                        case ComponenteFiltrosParametros.ListaProdutos:
                        case ComponenteFiltrosParametros.ListaTabelasPreco:
                            vinculosNotas.VincularNotasItens = true;
                            break;
                        case ComponenteFiltrosParametros.ListaCidades:
                        case ComponenteFiltrosParametros.ListaRegioes:
                        case ComponenteFiltrosParametros.ListaRotas:
                            vinculosNotas.VincularClientes = true;
                            break;
                        case ComponenteFiltrosParametros.ListaCentrosCusto:
                            vinculosNotas.VincularCentroDeCusto = true;
                            break;
                        case ComponenteFiltrosParametros.ListaProdutosFornecedores:
                            vinculosNotas.VincularProdutosFornecedores = true;
                            break;
                        case ComponenteFiltrosParametros.ListaHistoricos:
                            vinculosNotas.VincularFinanceiroBancosCaixa = true;
                            break;
                        case ComponenteFiltrosParametros.ListaPedidosStatus:
                            vinculosNotas.VincularPedidos = true;
                            break;
                        case ComponenteFiltrosParametros.ListaTipoEstoque:
                            vinculosNotas.VincularProdutosEstoque = true;
                            break;
                        case ComponenteFiltrosParametros.ListaEstados:
                            vinculosNotas.VincularEstados = true;
                            break;
                        // Employee and seller filters share the seller link.
                        case ComponenteFiltrosParametros.ListaFuncionarios:
                        case ComponenteFiltrosParametros.ListaVendedores:
                            vinculosNotas.VincularVendedor = true;
                            break;
                    }
                }
            }
        }

        /// <summary>
        /// Same mapping as AjustaVinculosNotas but for orders: item-level filters set
        /// VincularPedidosItens, and the technician filter sets VincularReceitaAgronomica. There is
        /// no order-status case here. As with notes, flags are only raised, never lowered.
        /// </summary>
        private void AjustaVinculosPedidos(ref MV_VinculosPedidos vinculosPedidos)
        {
            if (_parametros.FiltrosParametrosPersonalizados.Count > 0)
            {
                foreach (TAB_FiltrosParametrosPersonalizados filtro in _parametros.FiltrosParametrosPersonalizados)
                {
                    switch (filtro.Componente)
                    {
                        case ComponenteFiltrosParametros.ListaProdutosCategorias:
                        case ComponenteFiltrosParametros.ListaComponentes:
                        case ComponenteFiltrosParametros.ListaProdutosGrades:
                        case ComponenteFiltrosParametros.ListaProdutosGrupos:
                        case ComponenteFiltrosParametros.ListaProdutosMarcas:
                        case ComponenteFiltrosParametros.ListaGrupoSimilaridade:
                            vinculosPedidos.VincularProdutos = true;
                            break;
                        case ComponenteFiltrosParametros.ListaProdutosCulturas:
                        case ComponenteFiltrosParametros.ListaProdutosEmbalagens:
                        case ComponenteFiltrosParametros.ListaProdutos:
                        case ComponenteFiltrosParametros.ListaTabelasPreco:
                            vinculosPedidos.VincularPedidosItens = true;
                            break;
                        case ComponenteFiltrosParametros.ListaCidades:
                        case ComponenteFiltrosParametros.ListaRegioes:
                        case ComponenteFiltrosParametros.ListaRotas:
                            vinculosPedidos.VincularClientes = true;
                            break;
                        case ComponenteFiltrosParametros.ListaCentrosCusto:
                            vinculosPedidos.VincularCentroDeCusto = true;
                            break;
                        case ComponenteFiltrosParametros.ListaProdutosFornecedores:
                            vinculosPedidos.VincularProdutosFornecedores = true;
                            break;
                        case ComponenteFiltrosParametros.ListaHistoricos:
                            vinculosPedidos.VincularFinanceiroBancosCaixa = true;
                            break;
                        case ComponenteFiltrosParametros.ListaTecnicoReceitas:
                            vinculosPedidos.VincularReceitaAgronomica = true;
                            break;
                        case ComponenteFiltrosParametros.ListaTipoEstoque:
                            vinculosPedidos.VincularProdutosEstoque = true;
                            break;
                        case ComponenteFiltrosParametros.ListaEstados:
                            vinculosPedidos.VincularEstado = true;
                            break;
                        case ComponenteFiltrosParametros.ListaFuncionarios:
                        case ComponenteFiltrosParametros.ListaVendedores:
                            vinculosPedidos.VincularVendedor = true;
                            break;
                    }
                }
            }
        }

        /// <summary>
        /// For cash-regime financial movements only the cost center filter matters; it sets
        /// VincularCentroDeCusto and every other filter is ignored.
        /// </summary>
        private void AjustaVinculosFinanceiroMovimentacaoRegimeCaixa(ref MV_VinculosFinanceiroMovimentacaoRegimeCaixa vinculosFinanceiroMovimentacaoRegimeCaixa)
        {
            if (_parametros.FiltrosParametrosPersonalizados.Count > 0)
            {
                foreach (TAB_FiltrosParametrosPersonalizados filtro in _parametros.FiltrosParametrosPersonalizados)
                {
                    switch (filtro.Componente)
                    {
                        case ComponenteFiltrosParametros.ListaCentrosCusto:
                            vinculosFinanceiroMovimentacaoRegimeCaixa.VincularCentroDeCusto = true;
                            break;
                    }
                }
            }
        }

        /// <summary>
        /// Builds the WHERE fragment for the custom filters of the given data source. The result
        /// has one "AND &lt;condition&gt;" line per applicable filter, or is empty when no filter
        /// applies.
        /// </summary>
        private string RetornaFiltrosIndicadores(FonteDados fonteDados)
        {
            StringBuilder filtros = new StringBuilder();
            string filtro = string.Empty;

            // The alias object is set up for this data source once, then reused in the loop;
            // changing Componente selects which table alias that component is filtered against.
            FiltrosAliasFonteDados aliasFonteDados = new FiltrosAliasFonteDados().asFonteDados(fonteDados);
            FiltrosParametrosPersonalizados servicoFiltrosPersonalizados = new FiltrosParametrosPersonalizados(_db);
            // The list view selections and cost center grid items are passed along so the filter
            // service can read the values the user picked.
            var filtroParam = new MV_FiltrosParametrosPersonalizadosListView
            {
                ListView = _parametros.LstFiltrosParametrosPersonalizados,
                CentrosCustoGridItens = _parametros.CentrosCustoGridItens
            };

            foreach (TAB_FiltrosParametrosPersonalizados filtrosParametrosPersonalizado in _parametros.FiltrosParametrosPersonalizados)
            {
                aliasFonteDados.Componente = filtrosParametrosPersonalizado.Componente;
                // A blank alias means this data source has no table for the component, so the
                // filter is skipped rather than producing a condition on a missing alias.
                if (!string.IsNullOrWhiteSpace(aliasFonteDados.Alias))
                {
                    filtro = servicoFiltrosPersonalizados.RetornaFiltroPersonalizado(aliasFonteDados.Alias, filtrosParametrosPersonalizado, filtroParam, true);
                    // Each condition is prefixed with AND, so the caller must place the result
                    // after an existing WHERE condition.
                    if (!string.IsNullOrWhiteSpace(filtro))
                        filtros.AppendLine("AND " + filtro);
                }
            }

            return filtros.ToString();
        }

        /// <summary>
        /// Lets a token through only when every character is a digit, whitespace, or one of + - * /
        /// ( ) and the dot; anything else raises RegraDeNegocioException with the token in the
        /// message. An empty string passes, since All on no characters is true.
        /// </summary>
        private static string ValidaOperadorFormula(string itemFormula)
        {
            if (!itemFormula.All(c => char.IsDigit(c) || char.IsWhiteSpace(c) || "+-*/().".IndexOf(c) >= 0))
                throw new RegraDeNegocioException("Fórmula do indicador inválida: " + itemFormula);
            return itemFormula;
        }

        /// <summary>
        /// Turns formula tokens into a SQL select expression over the table alias given. Operators
        /// pass through as they are, numbers stay literal, and every other token is read as a
        /// column from the composition enum named by tipoEnum and summed with ISNULL so missing
        /// values count as 0.
        /// </summary>
        private string MontaSelecaoComposicao(string[] formula, string aliasTabela, Type tipoEnum)
        {
            string conteudoSelecao = string.Empty;
            // Set right after a "/" token so that the next operand can be wrapped against a zero
            // divisor.
            bool ehDivisor = false;
            string auxiliar = string.Empty;

            // The loop stops before the last element, so the final array entry is never read.
            for (int i = 0; i < formula.Count() - 1; i++)
            {
                string itemFormula = formula[i];
                // Any token containing one of these characters is treated as an operator and must
                // pass the character check, so a mixed token such as "a+1" throws instead of
                // reaching the SQL.
                if (itemFormula.Contains("+") || itemFormula.Contains("-") || itemFormula.Contains("*") || itemFormula.Contains("/") || itemFormula.Contains("(") || itemFormula.Contains(")"))
                {
                    conteudoSelecao += ValidaOperadorFormula(itemFormula) + " ";
                    if (itemFormula.Equals("/")) ehDivisor = true;
                }
                else if (ConversorHelper.IsNumeric(itemFormula))
                {
                    auxiliar = itemFormula + " ";
                    // A literal 0 used as a divisor becomes "Case 0 When 0 THEN 1 else 0 end",
                    // which yields 1, so "x / 0" runs as "x / 1" instead of failing in SQL. The
                    // flag is cleared only when this wrap is written.
                    if (ehDivisor && itemFormula == "0")
                    {
                        auxiliar = " Case " + auxiliar + "When 0 THEN 1 else " + auxiliar + " end ";
                        ehDivisor = false;
                    }

                    conteudoSelecao += auxiliar;
                }
                else
                {
                    // The token is resolved through EnumHelper.RetornaEnum to an enum member whose
                    // name is used as the column after the alias.
                    auxiliar = "SUM(ISNULL( ";
                    if (tipoEnum == typeof(ComposicaoFinanceiro))
                    {
                        auxiliar += aliasTabela + "." + EnumHelper.RetornaEnum<ComposicaoFinanceiro>(itemFormula);
                    }
                    else if (tipoEnum == typeof(ComposicaoNotas))
                    {
                        var composicaoEnum = EnumHelper.RetornaEnum<ComposicaoNotas>(itemFormula);
                        // For these two notes values the sum is weighted by quantity: the column
                        // becomes SUM(ISNULL(alias.ValorComercial, 0) *
                        // ISNULL(alias.QuantidadeLiquida, 0)), closed by the ", 0)) " appended
                        // below.
                        if (composicaoEnum == ComposicaoNotas.ValorComercial || composicaoEnum == ComposicaoNotas.ValorMedioComercial)
                            auxiliar += aliasTabela + "." + composicaoEnum + ", 0) * ISNULL(" + aliasTabela + ".QuantidadeLiquida";
                        else
                            auxiliar += aliasTabela + "." + composicaoEnum;
                    }
                    else if (tipoEnum == typeof(ComposicaoPedidos))
                    {
                        auxiliar += aliasTabela + "." + EnumHelper.RetornaEnum<ComposicaoPedidos>(itemFormula);
                    }

                    auxiliar += ", 0)) ";

                    // A column sum used as a divisor is wrapped so that a zero total divides by 1
                    // instead.
                    if (ehDivisor)
                    {
                        auxiliar = " Case " + auxiliar + " When 0 THEN 1 else " + auxiliar + " end ";
                        ehDivisor = false;
                    }

                    conteudoSelecao += auxiliar;
                }
            }

            return conteudoSelecao;
        }

        /// <summary>
        /// Builds a SQL batch that evaluates a composite indicator's formula. Tokens come from
        /// ComposicaoFormula split on '#'. Components become SQL variables, whose values are
        /// computed here in C# and written as Declare/Set lines before a final Select. Only
        /// OperacoesEntreIndicadores and FinanceiroDRE sources produce text; any other source
        /// returns an empty string.
        /// </summary>
        private string RetornaSqlSelecaoComposicao(TAB_IndicadoresNew indicadoresNew, string periodoInicial, string periodoFinal)
        {
            StringBuilder conteudoSelecao = new StringBuilder();
            conteudoSelecao.Clear();
            bool ehDivisor = false;
            string auxiliar = string.Empty;
            List<MV_SelecaoComposicao> lstComposicaoIndicador = new List<MV_SelecaoComposicao>();

            string[] idsIndicadoresComposicao = indicadoresNew.ComposicaoFormula.Split(new char[] { '#' });
            // The last piece of the split is not read; with a formula ending in '#' that piece is
            // the empty string after the final separator.
            for (int i = 0; i < idsIndicadoresComposicao.Count() - 1; i++)
            {
                string itemFormula = idsIndicadoresComposicao[i];
                if (itemFormula.Contains("+") || itemFormula.Contains("-") || itemFormula.Contains("*") || itemFormula.Contains("/") || itemFormula.Contains("(") || itemFormula.Contains(")"))
                {
                    conteudoSelecao.Append(ValidaOperadorFormula(itemFormula) + " ");
                    if (itemFormula.Equals("/")) ehDivisor = true;
                }
                else if (ConversorHelper.IsNumeric(itemFormula))
                {
                    // A literal 0 after "/" becomes "(Case 0 When 0 Then 1 Else 0 End)", making
                    // the divisor 1.
                    auxiliar = itemFormula + " ";
                    if (ehDivisor && itemFormula == "0")
                    {
                        auxiliar = " (Case " + auxiliar + " When 0 Then 1 Else " + auxiliar + " End) ";
                        ehDivisor = false;
                    }
                    conteudoSelecao.Append(auxiliar);
                }
                else
                {
                    // A component token is Name_Cod or Name_Cod_Column, and it needs at least one
                    // "_" or the index access throws. For example, "Faturamento_12" becomes the
                    // variable @Faturamento12Valor and reads column "Valor".
                    var splitFormula = itemFormula.Split(new char[] { '_' });
                    int codControle = ConversorHelper.Int(splitFormula[1]);
                    auxiliar = "@" + new string(splitFormula[0].Where(char.IsLetterOrDigit).ToArray()) + codControle + new string((splitFormula.Count() == 3 ? splitFormula[2] : "Valor").Where(char.IsLetterOrDigit).ToArray());
                    // Only the first token for a given Cod and column adds an entry, so that
                    // occurrence fixes the variable name and column used for the DECLARE and SET.
                    if (lstComposicaoIndicador.Where(x => x.VariavelSql == auxiliar).Count() == 0)
                    {
                        lstComposicaoIndicador.Add(new MV_SelecaoComposicao
                        {
                            Cod = ConversorHelper.Int(splitFormula[1]),
                            VariavelSql = auxiliar,
                            ColunaSqlIndicador = splitFormula.Count() == 3 ? splitFormula[2] : "Valor"
                        });
                    }

                    // A component used as a divisor is wrapped, e.g. "/" then
                    // "@Faturamento12Valor" gives " (Case @Faturamento12Valor When 0 Then 1 Else
                    // @Faturamento12Valor End) ", so a zero value divides by 1.
                    if (ehDivisor)
                    {
                        auxiliar = " (Case " + auxiliar + " When 0 Then 1 Else " + auxiliar + " End) ";
                        ehDivisor = false;
                    }

                    conteudoSelecao.Append(auxiliar);
                }
            }

            StringBuilder declareIndicadorComposicao = new StringBuilder();
            declareIndicadorComposicao.Clear();

            DataTable dtValor = new DataTable();
            decimal valorVariavel = 0;

            // The expression in conteudoSelecao is the same for both sources; only the way each
            // variable gets its value differs.
            switch (indicadoresNew.FonteDados)
            {
                case (FonteDados.OperacoesEntreIndicadores):

                    // All referenced indicators are loaded in one query, keyed by the distinct
                    // component codes.
                    List<int> codigosIndicadores = lstComposicaoIndicador.Select(x => x.Cod).Distinct().ToList();
                    var lstIndicadoresAux = _db.TAB_IndicadoresNew.Where(ind => codigosIndicadores.Contains(ind.Cod)).ToList();

                    foreach (var selecaoComposicao in lstComposicaoIndicador)
                    {
                        // Every variable is declared, but it is only set when its indicator is
                        // found; an unknown code leaves the SQL variable NULL, which makes the
                        // whole expression NULL.
                        declareIndicadorComposicao.AppendLine(" Declare " + selecaoComposicao.VariavelSql + " decimal(18,4); ");

                        var indicador = lstIndicadoresAux.Where(x => x.Cod == selecaoComposicao.Cod).FirstOrDefault();
                        if (indicador != null)
                        {
                            // Runs the component indicator's own query and sums the chosen column
                            // over all its rows; e.g. rows with Valor 10 and 2.5 give 12.5.
                            dtValor = _db.GerarTabela(RetornaConsultaIndicador(indicador), "tab");
                            valorVariavel = dtValor.AsEnumerable().Sum(row => ConversorHelper.Decimal(row[selecaoComposicao.ColunaSqlIndicador ?? ""].ToString()));

                            // decimal.ToString follows the current culture, so a comma decimal
                            // separator is replaced with a dot to make a valid SQL literal, e.g.
                            // "12,5" becomes 12.5.
                            declareIndicadorComposicao.AppendLine(" Set " + selecaoComposicao.VariavelSql + " = " + valorVariavel.ToString().Replace(",", ".") + "; ");
                        }
                    }

                    declareIndicadorComposicao.AppendLine("");
                    declareIndicadorComposicao.AppendLine(string.Format(" Select {0} As Valor ", conteudoSelecao));

                    break;

                case (FonteDados.FinanceiroDRE):

                    // Company restrictions for the DRE come from the indicator's conditions, each
                    // condition's Valor being one company.
                    List<TAB_IndicadoresNewCondicoes> lstCondicoesIndicador = indicadoresNew.TAB_IndicadoresNewCondicoes.Select(cond => cond).Distinct().ToList();
                    var financeiroDRE = new RegrasDeNegocio.Financeiro.FinanceiroDRE.FinanceiroDRE(_db);
                    financeiroDRE.MostrarContasZeradas = false;
                    financeiroDRE.CodDre = indicadoresNew.CodFinanceiroDre.GetValueOrDefault();
                    financeiroDRE.DataInicial = periodoInicial;
                    financeiroDRE.DataFinal = periodoFinal;
                    financeiroDRE.Agrupamento = RegrasDeNegocio.Financeiro.FinanceiroDRE.Enumerados.TipoAgrupamentoDRE.Periodo;

                    // Without conditions the DRE covers every company the session user is
                    // permitted to see.
                    if (lstCondicoesIndicador.Count > 0)
                        lstCondicoesIndicador.ForEach(x => financeiroDRE.VetEmpresas.Add(x.Valor));
                    else
                    {
                        var vetEmpresas = new RegrasDeNegocio.Usuario.Permissao(_db).QueryEmpresas(_db.SessionUser.Cod).ToList();
                        if (vetEmpresas.Count > 0)
                            vetEmpresas.ForEach(x => financeiroDRE.VetEmpresas.Add(x));
                    }

                    // Gerar can return a string; one containing "Erro:" is raised as a business
                    // exception with that text. The table used below comes from a further Gerar
                    // call cast to DataTable.
                    var gerarDre = financeiroDRE.Gerar();
                    if (gerarDre.GetType() == typeof(string) && gerarDre.ToString().Contains("Erro:"))
                        throw new RegraDeNegocioException(gerarDre.ToString());
                    dtValor = (DataTable)financeiroDRE.Gerar();
                    foreach (var selecaoComposicao in lstComposicaoIndicador)
                    {
                        declareIndicadorComposicao.AppendLine(" Declare " + selecaoComposicao.VariavelSql + " decimal(18,4); ");
                        // Each variable takes the Valor of the DRE row whose Cod equals the
                        // component code; with no matching row FirstOrDefault gives 0. The column
                        // named in the token is not used here.
                        valorVariavel = dtValor.AsEnumerable().Where(row => ConversorHelper.Int(row["Cod"].ToString()) == selecaoComposicao.Cod)
                            .Select(row => ConversorHelper.Decimal(row["Valor"].ToString())).FirstOrDefault();
                        declareIndicadorComposicao.AppendLine(" Set " + selecaoComposicao.VariavelSql + " = " + valorVariavel.ToString().Replace(",", ".") + "; ");
                    }

                    declareIndicadorComposicao.AppendLine("");
                    // Besides Valor, the Select returns fixed CodAgrupamento, Agrupamento,
                    // DataEmissao and Meta columns, giving the single result row the columns
                    // RetornaDadosIndicador reads.
                    declareIndicadorComposicao.AppendLine(string.Format(" Select {0} As Valor, ", conteudoSelecao));
                    declareIndicadorComposicao.AppendLine(string.Format("         '{0}' As CodAgrupamento, ", EnumHelper.RetornaIdDoEnumerado<AgrupamentoIndicadorFinanceiroDre>(AgrupamentoIndicadorFinanceiroDre.Periodo)));
                    declareIndicadorComposicao.AppendLine("         'Período' As Agrupamento, ");
                    declareIndicadorComposicao.AppendLine("         '' As DataEmissao, ");
                    declareIndicadorComposicao.AppendLine("         0.0 As Meta ");

                    break;
            }

            return declareIndicadorComposicao.ToString();
        }

        /// <summary>
        /// Runs a finished indicator query and maps each row to a Dados object. Columns that are
        /// absent take defaults: empty text, 0 or DateTime.MinValue. An empty query, a result with
        /// no rows, or any exception while querying or converting gives an empty list.
        /// </summary>
        private List<Dados> RetornaDadosIndicador(string consultaIndicador, string aliasLimiarIndicador)
        {
            try
            {
                if (string.IsNullOrEmpty(consultaIndicador)) return new List<Dados>();
                List<Dados> listaDados = new List<Dados>();

                var dadosConsulta = _db.GerarTabela(consultaIndicador, "tab");
                // When GerarTabela returns null this comparison is false, and the loop below
                // throws; the catch then turns that into an empty list.
                if (dadosConsulta?.Rows.Count == 0) return new List<Dados>();

                foreach (DataRow dataRow in dadosConsulta.Rows)
                {
                    Dados dados = new Dados();
                    // The object is added before its fields are filled; it is the same reference,
                    // so the filled values end up in the list.
                    listaDados.Add(dados);

                    dados.CodAgrupamento = dadosConsulta.Columns.Contains("CodAgrupamento") ? dataRow["CodAgrupamento"]?.ToString() ?? string.Empty : string.Empty;
                    // Single and double quotes are stripped from the grouping text.
                    dados.Agrupamento = dadosConsulta.Columns.Contains("Agrupamento") ? (dataRow["Agrupamento"] == null ? string.Empty : dataRow["Agrupamento"]?.ToString().Replace("'", "").Replace("\"", "")) ?? string.Empty : string.Empty;
                    dados.Valor = dadosConsulta.Columns.Contains("Valor") ? (dataRow["Valor"] != null ? ConversorHelper.Decimal(dataRow["Valor"].ToString()) : 0) : 0;
                    dados.Meta = dadosConsulta.Columns.Contains("Meta") ? (dataRow["Meta"] != null ? ConversorHelper.Decimal(dataRow["Meta"].ToString()) : 0) : 0;
                    dados.Estilo = dadosConsulta.Columns.Contains("Estilo") ? dataRow["Estilo"]?.ToString() ?? string.Empty : string.Empty;
                    // Informacao keeps the raw text of the Valor column, separate from the
                    // converted decimal in Valor.
                    dados.Informacao = dadosConsulta.Columns.Contains("Valor") ? dataRow["Valor"]?.ToString() ?? string.Empty : string.Empty;
                    dados.DataInicialSemana = dadosConsulta.Columns.Contains("DataInicialSemana") ? (dataRow["DataInicialSemana"] != null ? ConversorHelper.Date(dataRow["DataInicialSemana"]) : DateTime.MinValue) : DateTime.MinValue;
                    dados.DataEmissao = dadosConsulta.Columns.Contains("DataEmissao") ? (dataRow["DataEmissao"] != null ? ConversorHelper.Date(dataRow["DataEmissao"]) : DateTime.MinValue) : DateTime.MinValue;

                    // The threshold is read only when a column alias is given; if that column is
                    // missing, the row's own Valor is used as the threshold.
                    if (!string.IsNullOrWhiteSpace(aliasLimiarIndicador))
                        dados.ValorLimiar = dadosConsulta.Columns.Contains(aliasLimiarIndicador) ? (dataRow[aliasLimiarIndicador] != null ? ConversorHelper.Decimal(dataRow[aliasLimiarIndicador].ToString()) : dados.Valor) : dados.Valor;

                    // Reads numbered series Valor1, Valor2 and so on, each with optional Descricao
                    // and Estilo columns of the same number. The scan stops at the first missing
                    // number, so with Valor1, Valor2 and Valor4 only the first two are read.
                    int i = 1;
                    while (true)
                    {
                        if (!dadosConsulta.Columns.Contains($"Valor{i}")) break;

                        var descricao = string.Empty;
                        var estilo = string.Empty;

                        if (dadosConsulta.Columns.Contains($"Descricao{i}"))
                            descricao = dataRow[$"Descricao{i}"]?.ToString() ?? string.Empty;

                        if (dadosConsulta.Columns.Contains($"Estilo{i}"))
                            estilo = dataRow[$"Estilo{i}"]?.ToString() ?? string.Empty;

                        dados.DadosValores.Add(new DadosValor(descricao,
                            dataRow[$"Valor{i}"] != null ? ConversorHelper.Decimal(dataRow[$"Valor{i}"].ToString()) : 0,
                            estilo));

                        i++;
                    }
                }

                return listaDados;
            }
            catch (Exception)
            {
                return new List<Dados>();
            }
        }
    }
}
