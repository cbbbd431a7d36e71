/*
 * Builds the SQL text for an indicator's query, choosing one of several templates by the
 * indicator's data source: invoices by value or quantity, orders by value or quantity, cash
 * movements, a free SQL query, or a composition of other indicators. A first switch writes the
 * SELECT, FROM, joins and WHERE clauses, and injects the user's company, blocked-operation and
 * employee permissions. A date-range step follows, taking the period from the indicator or from
 * the chart parameters. A second switch appends conditions and GROUP BY, wraps the text with the
 * CTEs it depends on, and prefixes a session-language statement. The finished string is returned
 * and is not executed here.
 */
using Evvavex.RegrasPromocoes;
using Evvavex.Util;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Indicadores.Entidades;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Indicadores.Entidades.Vinculos;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Usuario;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Usuario.Entidades;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.SCPC.Entidades;
using Jalritor.Util.UI.Mensagens.Exception;
using System;
using System.Collections.Generic;
using System.Linq;
using System.Text;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Indicadores
{
    public partial class Indicadores
    {
        /// <summary>
        /// Returns the full SQL batch for the indicator. The string is assembled in the shared
        /// builder across two switches, and each branch of the second switch rewrites or wraps what
        /// the first one wrote. Both switches must therefore agree on the source: a source that is
        /// absent from the first switch contributes no text to the builder. The caller receives
        /// text only; nothing is run against the database here.
        /// </summary>
        public string RetornaConsultaIndicador(TAB_IndicadoresNew indicador)
        {
            // Builds the grouping columns, joins, conditions, GROUP BY clauses and CTE fragments.
            // It is handed the same context so that its lookups see the same session and data.
            FonteDadosIndicadores fonteDados = new FonteDadosIndicadores(_db);
            StringBuilder builder = new StringBuilder();
            string sqlPrincipal = string.Empty;
            string campoData = string.Empty;
            AgrupamentoIndicadorNotas agrupamentoNotas;
            AgrupamentoIndicadorPedidos agrupamentoPedidos;
            AgrupamentoIndicadorFinanceiro agrupamentoFinanceiro;
            // The stored interval is converted to the enum once. It is used later only when a
            // relative or retroactive period has to be turned into concrete dates.
            PeriodoIntervalo periodoIntervalo = ConversorHelper.Int(indicador.PeriodoIntervalo).RetornaEnum<PeriodoIntervalo>();
            MV_VinculosNotas vincularNotas = new MV_VinculosNotas();
            MV_VinculosPedidos vincularPedidos = new MV_VinculosPedidos();
            MV_VinculosFinanceiroMovimentacaoRegimeCaixa vincularFinanceiroMovimentacaoRegimeCaixa = new MV_VinculosFinanceiroMovimentacaoRegimeCaixa();

            // The period value is negated before it reaches the period helpers. For example, a
            // PeriodoValor of 3 becomes a range of -3, which is passed to
            // MontaPeriodoIntervaloTempo, AjustaDataPorPeriodoDeAtualizacao or
            // AjustarPeriodoRetroativo.
            int range = ConversorHelper.Int(indicador.PeriodoValor) * -1;
            Permissao usuario = new Permissao(_db);

            // The employee-visibility permission and the blocked operation natures are read once,
            // before the switch. Every notes and orders branch then reuses them, so each of those
            // queries applies the same restrictions for the current user.
            var permissaoFuncionarios = new Permissao(this._db).PermissaoFuncionarios();
            var naturezaOperacaoBloqueadas = usuario.QueryNaturezaOperacaoBloqueadas().ToList();

            // The composition formula split into parts, and the SQL expression built from it.
            // These are shared by the cash, orders and notes composition paths.
            string[] arraySelecoes = null;
            string whereSelecoesComposicao = string.Empty;

            // The first pass writes the body of the query for the five sources it handles. For
            // SQLConsulta, FinanceiroDRE and OperacoesEntreIndicadores it writes nothing here, and
            // the second switch produces their text instead.
            switch ((FonteDados)indicador.FonteDados)
            {
                case FonteDados.NotasValor:

                    // The stored grouping code is read as the notes grouping enum. Here it picks
                    // between the cost-centre row form and the summed form. It also selects the
                    // grouping columns, the joins and, later, the GROUP BY.
                    agrupamentoNotas = (AgrupamentoIndicadorNotas)indicador.Agrupamento.RetornaEnum<AgrupamentoIndicadorNotas>();
                    campoData = "nt.DataEmissao";

                    builder.AppendLine("  SELECT ");

                    // When grouping by cost centre, each distinct cost-centre row is listed with
                    // its own net value instead of a sum. The second switch wraps this query in an
                    // outer SUM grouped by CodAgrupamento and Agrupamento, which prevents a note
                    // split over several centres from being counted once per joined row.
                    if (agrupamentoNotas == AgrupamentoIndicadorNotas.CentrosDeCusto)
                    {
                        builder.AppendLine(" DISTINCT(ntCC.Cod), ntcc.CodItem, ");
                        builder.AppendLine(" ntcc.Valor - ntcc.ValorDevolucao AS Valor, ");
                    }
                    else
                    {
                        builder.AppendLine(" SUM(nt.Valor - nt.ValorDevolucao) AS Valor, ");
                    }

                    builder.AppendLine(fonteDados.MontaAgrupamento(agrupamentoNotas));
                    // The notes, orders and cash branches each emit a constant Meta column of 0.0,
                    // so their result rows have the same shape.
                    builder.AppendLine(" 0.0 AS Meta ");
                    // With a composition formula, rows come from CTE_ValoresProdutos, aliased nt,
                    // instead of the notes table. That CTE is prepended in the second switch.
                    builder.AppendLine(string.IsNullOrWhiteSpace(indicador.ComposicaoFormula) ? " FROM [est].TAB_Notas nt " : " FROM CTE_ValoresProdutos nt ");

                    // Each join flag is set only when the indicator has the matching condition.
                    // AjustaVinculosNotas may then change the flags before the joins are
                    // generated, and the cost-centre flag is read again later to decide whether
                    // the cost-centre CTE is needed.
                    vincularNotas = new MV_VinculosNotas
                    {
                        VincularCentroDeCusto = VerificaSePossuiCondicao(indicador, CondicoesNotas.CentrosdeCusto),
                        VincularProdutosMarca = VerificaSePossuiCondicao(indicador, CondicoesNotas.Marca),
                        VincularGrupoSimilaridade = VerificaSePossuiCondicao(indicador, CondicoesNotas.GrupoSimilaridade),
                    };

                    AjustaVinculosNotas(ref vincularNotas);
                    builder.AppendLine(fonteDados.MontaLeftOuterJoin(agrupamentoNotas, vincularNotas, string.IsNullOrEmpty(indicador.ComposicaoFormula)));

                    // Only notes with Situacao 'N' are counted. The generic filters from
                    // RetornaFiltrosIndicadores follow for this source.
                    builder.AppendLine(" WHERE nt.Situacao = 'N' ");
                    builder.AppendLine(RetornaFiltrosIndicadores(indicador.FonteDados));

                    // With no operation-nature, purchase or service-acquisition condition, the
                    // default scope is sales, services, and origin returns with Tipo 0. Setting
                    // any one of those three conditions removes this default, so the indicator's
                    // own conditions decide the scope.
                    if (!VerificaSePossuiCondicao(indicador, CondicoesNotas.NaturezaOperacao) && !VerificaSePossuiCondicao(indicador, CondicoesNotas.CompraMercadorias) && !VerificaSePossuiCondicao(indicador, CondicoesNotas.AquisicaoServicos))
                        builder.AppendLine(" AND (nt.VendaMercadorias = 1 OR nt.PrestacaoServicos = 1 OR (nt.DevolucaoNotaOrigem = 1 AND nt.Tipo = 0)) ");

                    // The NOT IN clause is written only when the list has entries, because an
                    // empty list would produce "NOT IN ()", which is invalid SQL.
                    if (naturezaOperacaoBloqueadas.Count > 0)
                        builder.AppendLine(" AND nt.CodNaturezaOperacao NOT IN (" + string.Join(",", naturezaOperacaoBloqueadas) + ") ");

                    // The query is always restricted to the companies returned by
                    // usuario.Empresas().
                    builder.AppendLine(" AND nt.CodEmpresas in (" + string.Join(",", usuario.Empresas()) + ") ");

                    // Visibility rules: all employees adds no clause. Enabled employees with a
                    // non-empty list keeps only those sellers, and blocked employees with a
                    // non-empty list excludes them. Any other case, such as an enabled mode with
                    // an empty list, appends "1 = 0", so the query returns no rows.
                    if (permissaoFuncionarios.PermiteVisualizarRegistros != PermiteVisualizarRegistrosFuncionarios.DeTodosFuncionarios)
                    {
                        if (permissaoFuncionarios.PermiteVisualizarRegistros == PermiteVisualizarRegistrosFuncionarios.DeFuncionariosHabilitados && permissaoFuncionarios.CodFuncionarios.Count > 0)
                        {
                            builder.AppendLine(" AND nt.CodVendedor IN (" + string.Join(",", permissaoFuncionarios.CodFuncionarios) + ") ");
                        }
                        else if (permissaoFuncionarios.PermiteVisualizarRegistros == PermiteVisualizarRegistrosFuncionarios.BloquearFuncionarios && permissaoFuncionarios.CodFuncionarios.Count > 0)
                        {
                            builder.AppendLine(" AND nt.CodVendedor NOT IN (" + string.Join(",", permissaoFuncionarios.CodFuncionarios) + ") ");
                        }
                        else
                            builder.AppendLine(" AND 1 = 0 ");
                    }

                    break;
                case FonteDados.NotasQuantidade:

                    agrupamentoNotas = (AgrupamentoIndicadorNotas)indicador.Agrupamento.RetornaEnum<AgrupamentoIndicadorNotas>();
                    campoData = "nt.DataEmissao";
                    var complementoSoma = String.Empty;

                    builder.AppendLine(" SELECT ");
                    // Net quantity is the sum of quantities on qualifying outgoing notes minus
                    // those on qualifying returns. For example, a sale note with 10 units and a
                    // return note with 3 units give 10 - 3 = 7. The optional OR lines widen the
                    // positive side according to the indicator's conditions.
                    builder.AppendLine(" SUM(CASE WHEN nt.VendaMercadorias = 1 OR nt.PrestacaoServicos = 1 ");

                    // With an operation-nature condition, future-delivery sales also count as
                    // positive. The matching return flag is then carried into the negative CASE
                    // through complementoSoma.
                    if (VerificaSePossuiCondicao(indicador, CondicoesNotas.NaturezaOperacao))
                    {
                        builder.AppendLine("             OR nt.VendaEntregaFutura = 1 ");
                        complementoSoma = "OR nt.DevolucaoCompraVendaEntregaFutura = 1";
                    }

                    if (VerificaSePossuiCondicao(indicador, CondicoesNotas.CompraMercadorias))
                        builder.AppendLine("             OR nt.CompraMercadorias = 1 ");

                    if (VerificaSePossuiCondicao(indicador, CondicoesNotas.AquisicaoServicos))
                        builder.AppendLine("             OR nt.AquisicaoServicos = 1 ");

                    builder.AppendLine("          THEN nt.QuantidadeLiquida");
                    builder.AppendLine("          ELSE 0 END - ");
                    builder.AppendLine("     CASE WHEN  ");

                    // Return notes with Tipo 1 are subtracted when the indicator has a purchase
                    // condition, and those with Tipo 0 otherwise. This pairs each return with the
                    // direction of the movements being counted.
                    if (VerificaSePossuiCondicao(indicador, CondicoesNotas.CompraMercadorias))
                        builder.AppendLine("     nt.DevolucaoNotaOrigem = 1 " + complementoSoma + " AND nt.Tipo = 1 ");
                    else
                        builder.AppendLine("     nt.DevolucaoNotaOrigem = 1 " + complementoSoma + " AND nt.Tipo = 0 ");

                    builder.AppendLine(" \t\t    THEN nt.QuantidadeLiquida ");
                    builder.AppendLine("          ELSE 0 END) AS Valor, ");

                    // Unlike the value branch, quantity never uses the cost-centre row form. The
                    // grouping columns follow the summed Valor directly.
                    builder.AppendLine(fonteDados.MontaAgrupamento(agrupamentoNotas));
                    builder.AppendLine(" 0.0 AS Meta ");
                    builder.AppendLine(string.IsNullOrEmpty(indicador.ComposicaoFormula) ? " FROM [est].TAB_Notas nt " : " FROM CTE_ValoresProdutos nt ");

                    vincularNotas = new MV_VinculosNotas
                    {
                        VincularCentroDeCusto = VerificaSePossuiCondicao(indicador, CondicoesNotas.CentrosdeCusto),
                        VincularProdutosMarca = VerificaSePossuiCondicao(indicador, CondicoesNotas.Marca),
                        VincularGrupoSimilaridade = VerificaSePossuiCondicao(indicador, CondicoesNotas.GrupoSimilaridade),
                    };

                    AjustaVinculosNotas(ref vincularNotas);
                    builder.AppendLine(fonteDados.MontaLeftOuterJoin(agrupamentoNotas, vincularNotas, string.IsNullOrEmpty(indicador.ComposicaoFormula)));

                    builder.AppendLine(" WHERE nt.Situacao = 'N' ");

                    builder.AppendLine(RetornaFiltrosIndicadores(indicador.FonteDados));

                    // This is the same default nature scope, company restriction and
                    // seller-visibility logic as the value branch, applied to the quantity sum.
                    if (!VerificaSePossuiCondicao(indicador, CondicoesNotas.NaturezaOperacao) && !VerificaSePossuiCondicao(indicador, CondicoesNotas.CompraMercadorias) && !VerificaSePossuiCondicao(indicador, CondicoesNotas.AquisicaoServicos))
                        builder.AppendLine(" AND (nt.VendaMercadorias = 1 OR nt.PrestacaoServicos = 1 OR (nt.DevolucaoNotaOrigem = 1 AND nt.Tipo = 0)) ");

                    if (naturezaOperacaoBloqueadas.Count > 0)
                        builder.AppendLine(" AND nt.CodNaturezaOperacao NOT IN (" + string.Join(",", naturezaOperacaoBloqueadas) + ") ");

                    builder.AppendLine(" AND nt.CodEmpresas IN (" + string.Join(",", usuario.Empresas()) + ") ");

                    if (permissaoFuncionarios.PermiteVisualizarRegistros != PermiteVisualizarRegistrosFuncionarios.DeTodosFuncionarios)
                    {
                        if (permissaoFuncionarios.PermiteVisualizarRegistros == PermiteVisualizarRegistrosFuncionarios.DeFuncionariosHabilitados && permissaoFuncionarios.CodFuncionarios.Count > 0)
                        {
                            builder.AppendLine(" AND nt.CodVendedor IN (" + string.Join(",", permissaoFuncionarios.CodFuncionarios) + ") ");
                        }
                        else if (permissaoFuncionarios.PermiteVisualizarRegistros == PermiteVisualizarRegistrosFuncionarios.BloquearFuncionarios && permissaoFuncionarios.CodFuncionarios.Count > 0)
                        {
                            builder.AppendLine(" AND nt.CodVendedor NOT IN (" + string.Join(",", permissaoFuncionarios.CodFuncionarios) + ") ");
                        }
                        else
                            builder.AppendLine(" AND 1 = 0 ");
                    }

                    break;
                case FonteDados.FinanceiroMovimentacaoRegimeCaixa:

                    agrupamentoFinanceiro = (AgrupamentoIndicadorFinanceiro)indicador.Agrupamento.RetornaEnum<AgrupamentoIndicadorFinanceiro>();
                    // The date filter added later compares against the movement date inside the
                    // CTE, which exposes it as bc.Data.
                    campoData = "bc.Data";

                    // The cash CTE turns each bank or cash movement into one row per cost-centre
                    // split, with a signed amount in one of several category columns chosen by the
                    // account's TipoDespesa. The outer SELECT then sums those columns into Valor.
                    builder.AppendLine(" WITH CTE_BancosCaixa AS ( ");
                    builder.AppendLine("      Select bc.Data, ");
                    // A movement with no cost-centre split gets code 0 instead of NULL, so it can
                    // still be grouped or filtered as a centre.
                    builder.AppendLine("      ISNULL(fcc.CodCentrosCusto, 0) AS CodCentrosCusto, ");
                    builder.AppendLine("      pc.TipoDespesa, ");
                    builder.AppendLine("      pc.AgrupamentoFinanceiro, ");
                    builder.AppendLine("      bc.CodEmpresas, ");
                    builder.AppendLine("      bc.CodPlanoContas, ");

                    // The centre description columns are needed for grouping by cost centre or for
                    // filtering on it. The description defaults to 'Nenhum' when no centre is
                    // joined.
                    if (agrupamentoFinanceiro == AgrupamentoIndicadorFinanceiro.CentrosDeCusto || VerificaSePossuiCondicao(indicador, CondicoesFinanceiro.CentrosdeCusto))
                    {
                        builder.AppendLine("      ISNULL(cc.Descricao, 'Nenhum') AS CentrosCusto, ");
                        builder.AppendLine("      subCC.Descricao AS SubDescricao, ");
                    }

                    if (agrupamentoFinanceiro == AgrupamentoIndicadorFinanceiro.Empresa)
                    {
                        builder.AppendLine("      emp.Descricao AS Empresas, ");
                    }

                    // Each category amount uses the split value when a cost-centre row exists and
                    // the full movement value otherwise, so a 100 movement split 60/40 yields rows
                    // of 60 and 40. For cost-type accounts, Tipo 1 adds and Tipo 0 subtracts.
                    builder.AppendLine("      (CASE WHEN bc.tipo = 1 AND pc.TipoDespesa = 0 THEN ISNULL(fcc.Valor, bc.Valor) else 0 end)  - ");
                    builder.AppendLine("      (CASE WHEN bc.tipo = 0 AND pc.TipoDespesa = 0 THEN ISNULL(fcc.Valor, bc.Valor) else 0 end) ");
                    builder.AppendLine("      as CustosVariaveis, ");

                    builder.AppendLine("      (CASE WHEN bc.tipo = 1 AND pc.TipoDespesa = 1 THEN ISNULL(fcc.Valor, bc.Valor) else 0 end) ");
                    builder.AppendLine("      - (CASE WHEN bc.tipo = 0 AND pc.TipoDespesa = 1 THEN ISNULL(fcc.Valor, bc.Valor) else 0 end) ");
                    builder.AppendLine("      as CustosFixos, ");

                    // Revenue categories 3 and 4 use the opposite sign, Tipo 0 minus Tipo 1. For
                    // example, a Tipo 0 movement of 100 on a type 3 account gives Receitas 100.
                    builder.AppendLine("      (CASE WHEN bc.tipo = 0 AND pc.TipoDespesa = 3 THEN ISNULL(fcc.Valor, bc.Valor) else 0 end) ");
                    builder.AppendLine("      - (CASE WHEN bc.tipo = 1 AND pc.TipoDespesa = 3 THEN ISNULL(fcc.Valor, bc.Valor) else 0 end) ");
                    builder.AppendLine("      as Receitas, ");

                    builder.AppendLine("      (CASE WHEN bc.tipo = 0 AND pc.TipoDespesa = 4 THEN ISNULL(fcc.Valor, bc.Valor) else 0 end) ");
                    builder.AppendLine("      - (CASE WHEN bc.tipo = 1 AND pc.TipoDespesa = 4 THEN ISNULL(fcc.Valor, bc.Valor) else 0 end) ");
                    builder.AppendLine("      as OutrasReceitas, ");

                    // Categories 5 to 9 use the same Tipo 1 minus Tipo 0 sign as the costs.
                    builder.AppendLine("      (CASE WHEN bc.tipo = 1 AND pc.TipoDespesa = 5 THEN ISNULL(fcc.Valor, bc.Valor) else 0 end) ");
                    builder.AppendLine("      - (CASE WHEN bc.tipo = 0 AND pc.TipoDespesa = 5 THEN ISNULL(fcc.Valor, bc.Valor) else 0 end) ");
                    builder.AppendLine("      as CustosFinanceiros, ");

                    builder.AppendLine("      (CASE WHEN bc.tipo = 1 AND pc.TipoDespesa = 6 THEN ISNULL(fcc.Valor, bc.Valor) else 0 end) ");
                    builder.AppendLine("      - (CASE WHEN bc.tipo = 0 AND pc.TipoDespesa = 6 THEN ISNULL(fcc.Valor, bc.Valor) else 0 end) ");
                    builder.AppendLine("      as Despesas, ");

                    builder.AppendLine("      (CASE WHEN bc.tipo = 1 AND pc.TipoDespesa = 7 THEN ISNULL(fcc.Valor, bc.Valor) else 0 end) ");
                    builder.AppendLine("      - (CASE WHEN bc.tipo = 0 AND pc.TipoDespesa = 7 THEN ISNULL(fcc.Valor, bc.Valor) else 0 end) ");
                    builder.AppendLine("      as Investimentos, ");

                    builder.AppendLine("      (CASE WHEN bc.tipo = 1 AND pc.TipoDespesa = 8 THEN ISNULL(fcc.Valor, bc.Valor) else 0 end) ");
                    builder.AppendLine("      - (CASE WHEN bc.tipo = 0 AND pc.TipoDespesa = 8 THEN ISNULL(fcc.Valor, bc.Valor) else 0 end) ");
                    builder.AppendLine("      as ReceitaFinanceira, ");

                    builder.AppendLine("      (CASE WHEN bc.tipo = 1 AND pc.TipoDespesa = 9 THEN ISNULL(fcc.Valor, bc.Valor) else 0 end) ");
                    builder.AppendLine("      - (CASE WHEN bc.tipo = 0 AND pc.TipoDespesa = 9 THEN ISNULL(fcc.Valor, bc.Valor) else 0 end) ");
                    builder.AppendLine("      as ReceitaInvestimentos ");

                    builder.AppendLine("      FROM TAB_FinanceiroBancosCaixa bc ");
                    builder.AppendLine("      INNER JOIN TAB_Empresas emp on bc.CodEmpresas = emp.cod ");
                    builder.AppendLine("      INNER JOIN TAB_ContabilidadePlanoContas pc ON bc.codPlanoContas = pc.cod ");
                    // A left join keeps movements that have no cost-centre rows, and ISNULL then
                    // falls back to the movement's own value.
                    builder.AppendLine("      LEFT OUTER JOIN TAB_FinanceiroBancosCaixaCentrosCusto fcc ON fcc.CodFinanceiroBancosCaixa = bc.cod ");

                    vincularFinanceiroMovimentacaoRegimeCaixa = new MV_VinculosFinanceiroMovimentacaoRegimeCaixa
                    {
                        VincularCentroDeCusto = VerificaSePossuiCondicao(indicador, CondicoesFinanceiro.CentrosdeCusto)
                    };

                    AjustaVinculosFinanceiroMovimentacaoRegimeCaixa(ref vincularFinanceiroMovimentacaoRegimeCaixa);
                    builder.AppendLine(fonteDados.MontaLeftOuterJoin(agrupamentoFinanceiro, vincularFinanceiroMovimentacaoRegimeCaixa));
                    // The CTE is limited to the user's companies, excludes accounts with
                    // TipoDespesa 2, and keeps only the banks that the permission filter returns
                    // for the session user.
                    builder.AppendLine("      WHERE bc.codEmpresas IN (" + string.Join(",", usuario.Empresas()) + ") ");
                    builder.AppendLine("      AND pc.TipoDespesa <> 2 ");
                    builder.AppendLine("      AND bc.codBancos IN ( " + new Permissao(this._db).BancosMovimentacaoFiltro(this._db.SessionUser.Cod) + " ) ");
                    // The CTE is closed here. The outer SELECT reads from it under the same alias
                    // bc, so later filters written for bc apply to the CTE's columns.
                    builder.AppendLine(" )");
                    builder.AppendLine("  SELECT ");

                    builder.AppendLine(fonteDados.MontaAgrupamento(agrupamentoFinanceiro));

                    if (string.IsNullOrEmpty(indicador.ComposicaoFormula))
                    {
                        // Without a composition, Valor is the summed revenue categories minus the
                        // sum of the other seven category columns. ReceitaFinanceira and
                        // ReceitaInvestimentos are in the subtracted group.
                        builder.AppendLine(" (SUM(bc.Receitas) + SUM(bc.OutrasReceitas)) - (SUM(bc.CustosFixos) + SUM(bc.CustosVariaveis) + SUM(bc.CustosFinanceiros) + SUM(bc.Despesas) + SUM(bc.Investimentos) + SUM(bc.ReceitaFinanceira) + SUM(ReceitaInvestimentos)) as Valor, ");
                    }
                    else
                    {
                        // The formula parts are separated by '#' and turned into a SUM-style
                        // expression over the CTE alias bc, using the financial composition type.
                        // That expression replaces the default Valor.
                        arraySelecoes = indicador.ComposicaoFormula.Split('#');
                        whereSelecoesComposicao = MontaSelecaoComposicao(arraySelecoes, "bc", typeof(ComposicaoFinanceiro));
                        builder.AppendLine(whereSelecoesComposicao + " AS Valor,");
                    }

                    builder.AppendLine(" 0.0 AS Meta ");
                    builder.AppendLine(" FROM CTE_BancosCaixa bc ");
                    // Type 2 accounts are already excluded inside the CTE. The generic filters for
                    // this source follow this line.
                    builder.AppendLine(" WHERE bc.TipoDespesa <> 2 ");
                    builder.AppendLine(RetornaFiltrosIndicadores(indicador.FonteDados));

                    break;
                case FonteDados.PedidosQuantidade:

                    agrupamentoPedidos = (AgrupamentoIndicadorPedidos)(indicador.Agrupamento.RetornaEnum<AgrupamentoIndicadorPedidos>());
                    campoData = "ped.Data";

                    // In both order branches the grouping columns come before Valor, whereas the
                    // notes branches put them after it.
                    builder.AppendLine("  SELECT ");

                    builder.AppendLine(fonteDados.MontaAgrupamento(agrupamentoPedidos));

                    builder.AppendLine(" SUM(ped.Quantidade) AS Valor, ");
                    builder.AppendLine(" 0.0 AS Meta ");
                    // CTE_Pedidos is defined by MontaCTEPedidos in the second switch and prepended
                    // to this text.
                    builder.AppendLine(" FROM CTE_Pedidos ped ");

                    // The nature-type join is needed whenever there is either a sale or a purchase
                    // condition. The other flags each follow a single condition before
                    // AjustaVinculosPedidos adjusts them.
                    vincularPedidos = new MV_VinculosPedidos
                    {
                        VincularTipoNatureza = VerificaSePossuiCondicao(indicador, CondicoesPedidos.VendaMercadorias) || VerificaSePossuiCondicao(indicador, CondicoesPedidos.CompraMercadorias),
                        VincularEstado = VerificaSePossuiCondicao(indicador, CondicoesPedidos.Estado),
                        VincularProdutosGrupo = VerificaSePossuiCondicao(indicador, CondicoesPedidos.Grupo),
                        VincularProdutosCategoria = VerificaSePossuiCondicao(indicador, CondicoesPedidos.Categoria),
                        VincularProdutosMarca = VerificaSePossuiCondicao(indicador, CondicoesPedidos.Marca),
                        VincularGrupoSimilaridade = VerificaSePossuiCondicao(indicador, CondicoesPedidos.GrupoSimilaridade),
                    };

                    AjustaVinculosPedidos(ref vincularPedidos);
                    builder.AppendLine(fonteDados.MontaLeftOuterJoin(agrupamentoPedidos, vincularPedidos));

                    // Orders use the same Situacao 'N' rule as notes, followed by the generic
                    // filters, the blocked natures and the company restriction.
                    builder.AppendLine(" Where ped.Situacao = 'N' ");
                    builder.AppendLine(RetornaFiltrosIndicadores(indicador.FonteDados));

                    if (naturezaOperacaoBloqueadas.Count > 0)
                        builder.AppendLine(" AND ped.CodNaturezaOperacao not in (" + string.Join(",", naturezaOperacaoBloqueadas) + ") ");

                    builder.AppendLine(" AND ped.CodEmpresas in (" + string.Join(",", usuario.Empresas()) + ") ");

                    // For orders, visibility checks both the main seller and the auxiliary seller.
                    // Enabled employees keeps an order when either one is in the list, and blocked
                    // employees keeps it only when neither is. An empty list in either mode yields
                    // "1 = 0".
                    if (permissaoFuncionarios.PermiteVisualizarRegistros != PermiteVisualizarRegistrosFuncionarios.DeTodosFuncionarios)
                    {
                        if (permissaoFuncionarios.PermiteVisualizarRegistros == PermiteVisualizarRegistrosFuncionarios.DeFuncionariosHabilitados && permissaoFuncionarios.CodFuncionarios.Count > 0)
                        {
                            builder.AppendLine(" AND ((ped.CodVendedores in (" + string.Join(",", permissaoFuncionarios.CodFuncionarios) + ")) or (ped.CodVendedoresAuxiliar in (" + string.Join(",", permissaoFuncionarios.CodFuncionarios) + ")) )");
                        }
                        else if (permissaoFuncionarios.PermiteVisualizarRegistros == PermiteVisualizarRegistrosFuncionarios.BloquearFuncionarios && permissaoFuncionarios.CodFuncionarios.Count > 0)
                        {
                            builder.AppendLine(" AND ((ped.CodVendedores not in (" + string.Join(",", permissaoFuncionarios.CodFuncionarios) + ")) and (ped.CodVendedoresAuxiliar not in (" + string.Join(",", permissaoFuncionarios.CodFuncionarios) + ")) )");
                        }
                        else
                            builder.AppendLine(" AND 1 = 0 ");
                    }

                    break;
                case FonteDados.PedidosValor:

                    agrupamentoPedidos = (AgrupamentoIndicadorPedidos)(indicador.Agrupamento.RetornaEnum<AgrupamentoIndicadorPedidos>());
                    campoData = "ped.Data";

                    builder.AppendLine("  Select ");

                    builder.AppendLine(fonteDados.MontaAgrupamento(agrupamentoPedidos));

                    if (string.IsNullOrEmpty(indicador.ComposicaoFormula))
                    {
                        // The default order value adds product value, ICMS ST, ICMS FCP ST and
                        // IPI, then subtracts the discount. For example, 100 + 5 + 1 + 10 - 6 =
                        // 110.
                        builder.AppendLine(" (Sum(ped.ValorProduto) + Sum(ped.ValorICMSST) + Sum(ped.ValorICMSFCPST) + Sum(ped.ValorIPI) - Sum(ped.ValorDesconto)) as Valor, ");
                    }
                    else
                    {
                        // With a composition formula, the expression is built over the alias ped
                        // using the orders composition type and replaces the default value.
                        arraySelecoes = indicador.ComposicaoFormula.Split('#');

                        whereSelecoesComposicao = MontaSelecaoComposicao(arraySelecoes, "ped", typeof(ComposicaoPedidos));

                        builder.AppendLine(whereSelecoesComposicao + " as Valor,");
                    }

                    builder.AppendLine(" 0.0 as Meta ");
                    builder.AppendLine(" From CTE_Pedidos ped ");

                    vincularPedidos = new MV_VinculosPedidos
                    {
                        VincularTipoNatureza = VerificaSePossuiCondicao(indicador, CondicoesPedidos.VendaMercadorias) || VerificaSePossuiCondicao(indicador, CondicoesPedidos.CompraMercadorias),
                        VincularEstado = VerificaSePossuiCondicao(indicador, CondicoesPedidos.Estado),
                        VincularProdutosGrupo = VerificaSePossuiCondicao(indicador, CondicoesPedidos.Grupo),
                        VincularProdutosCategoria = VerificaSePossuiCondicao(indicador, CondicoesPedidos.Categoria),
                        VincularProdutosMarca = VerificaSePossuiCondicao(indicador, CondicoesPedidos.Marca),
                        VincularGrupoSimilaridade = VerificaSePossuiCondicao(indicador, CondicoesPedidos.GrupoSimilaridade),
                    };

                    AjustaVinculosPedidos(ref vincularPedidos);
                    builder.AppendLine(fonteDados.MontaLeftOuterJoin(agrupamentoPedidos, vincularPedidos));

                    builder.AppendLine(" Where ped.Situacao = 'N' ");
                    builder.AppendLine(RetornaFiltrosIndicadores(indicador.FonteDados));

                    if (naturezaOperacaoBloqueadas.Count > 0)
                        builder.AppendLine(" AND ped.CodNaturezaOperacao not in (" + string.Join(",", naturezaOperacaoBloqueadas) + ") ");

                    builder.AppendLine(" AND ped.CodEmpresas in (" + string.Join(",", usuario.Empresas()) + ") ");

                    if (permissaoFuncionarios.PermiteVisualizarRegistros != PermiteVisualizarRegistrosFuncionarios.DeTodosFuncionarios)
                    {
                        if (permissaoFuncionarios.PermiteVisualizarRegistros == PermiteVisualizarRegistrosFuncionarios.DeFuncionariosHabilitados && permissaoFuncionarios.CodFuncionarios.Count > 0)
                        {
                            builder.AppendLine(" AND ((ped.CodVendedores in (" + string.Join(",", permissaoFuncionarios.CodFuncionarios) + ")) or (ped.CodVendedoresAuxiliar in (" + string.Join(",", permissaoFuncionarios.CodFuncionarios) + ")) )");
                        }
                        else if (permissaoFuncionarios.PermiteVisualizarRegistros == PermiteVisualizarRegistrosFuncionarios.BloquearFuncionarios && permissaoFuncionarios.CodFuncionarios.Count > 0)
                        {
                            builder.AppendLine(" AND ((ped.CodVendedores not in (" + string.Join(",", permissaoFuncionarios.CodFuncionarios) + ")) and (ped.CodVendedoresAuxiliar not in (" + string.Join(",", permissaoFuncionarios.CodFuncionarios) + ")) )");
                        }
                        else
                            builder.AppendLine(" AND 1 = 0 ");
                    }

                    break;
            }

            string dataInicial = string.Empty;
            string dataFinal = string.Empty;
            DateTime dataInicialPeriodo, dataFinalPeriodo;

            // A date range is computed only when the indicator has a period type. Otherwise no
            // date clause is written, and the composition sources receive empty strings.
            if (indicador.PeriodoTipo > PeriodoTipo.Nenhum)
            {
                // When the chart parameters defer to the indicator, a fixed period uses the stored
                // dates formatted as dd/MM/yyyy. Here PeriodoDataInicial and PeriodoDataFinal must
                // have values, since .Value throws InvalidOperationException on null. Other period
                // types derive both dates from the interval and range.
                if (this._parametros.PeriodoAtualizacaoGrafico == PeriodoAtualizacaoGrafico.FiltroDoIndicador)
                {
                    if (indicador.PeriodoTipo == PeriodoTipo.Fixo)
                    {
                        dataInicial = indicador.PeriodoDataInicial.Value.ToString("dd/MM/yyyy");
                        dataFinal = indicador.PeriodoDataFinal.Value.ToString("dd/MM/yyyy");
                    }
                    else
                    {
                        dataInicial = string.Empty;
                        dataFinal = string.Empty;
                        MontaPeriodoIntervaloTempo(ref dataInicial, ref dataFinal, periodoIntervalo, range);
                    }
                }
                else
                {
                    // When neither date was supplied in the parameters, both dates come from the
                    // chart's update period, the period type, the interval and the range.
                    if (this._parametros.DataInicial == null && this._parametros.DataFinal == null)
                    {
                        dataInicial = string.Empty;
                        dataFinal = string.Empty;
                        AjustaDataPorPeriodoDeAtualizacao(ref dataInicial, ref dataFinal, this._parametros.PeriodoAtualizacaoGrafico, indicador.PeriodoTipo, periodoIntervalo, range);
                    }
                    else
                    {
                        // Explicit parameter dates are used as given. A retroactive period first
                        // shifts them by the interval and range before they are formatted.
                        dataInicialPeriodo = ConversorHelper.Date(this._parametros.DataInicial);
                        dataFinalPeriodo = ConversorHelper.Date(this._parametros.DataFinal);

                        if (indicador.PeriodoTipo == PeriodoTipo.Retroativo)
                            AjustarPeriodoRetroativo(ref dataInicialPeriodo, ref dataFinalPeriodo, periodoIntervalo, range);

                        dataInicial = FormatHelper.Data(dataInicialPeriodo);
                        dataFinal = FormatHelper.Data(dataFinalPeriodo);
                    }
                }

                // The two composition sources receive the dates as arguments in the second switch
                // instead of an inline clause. Every other source gets the clause appended to its
                // WHERE. Style 103 makes SQL Server read the strings as dd/mm/yyyy.
                if ((FonteDados)indicador.FonteDados != FonteDados.FinanceiroDRE && (FonteDados)indicador.FonteDados != FonteDados.OperacoesEntreIndicadores)
                {
                    builder.AppendLine(" AND  convert(date, " + campoData + ", 103) >= convert(date, '" + dataInicial + "', 103) ");
                    builder.AppendLine(" AND  convert(date, " + campoData + ", 103) <= convert(date, '" + dataFinal + "', 103) ");
                }
            }

            // A null level counts as 0, and 0 disables the regrouping by product-group level
            // below.
            var posicaoNivelProdutosGrupos = indicador.NivelPosicaoProdutosGrupos.GetValueOrDefault();
            var isPosicaoNivel = false;

            switch (indicador.FonteDados)
            {
                case FonteDados.NotasValor:
                case FonteDados.NotasQuantidade:
                    var cteCentroCusto = string.Empty;
                    var cteValoresProdutos = string.Empty;
                    // The grouping is read again here because this switch runs on its own and uses
                    // the enum for wrapping decisions.
                    agrupamentoNotas = (AgrupamentoIndicadorNotas)(indicador.Agrupamento.RetornaEnum<AgrupamentoIndicadorNotas>());

                    // Indicator conditions and GROUP BY are appended after the date clause. The
                    // combined text is the body that any wrapping below encloses.
                    builder.AppendLine(fonteDados.MontaCondicao(indicador));
                    builder.AppendLine(fonteDados.MontaGroupBy(agrupamentoNotas));

                    // The cost-centre form produced individual rows. This wraps the whole query as
                    // a subquery and sums Valor per CodAgrupamento, Agrupamento and Meta, so the
                    // inner grouping must expose columns with those names.
                    if (agrupamentoNotas == AgrupamentoIndicadorNotas.CentrosDeCusto)
                    {
                        StringBuilder builderCentroCusto = new StringBuilder(500);

                        builderCentroCusto.AppendLine(" Select Sum(Valor) as Valor, ");
                        builderCentroCusto.AppendLine(" ConsultaCentrosCusto.CodAgrupamento, ");
                        builderCentroCusto.AppendLine(" ConsultaCentrosCusto.Agrupamento, ");
                        builderCentroCusto.AppendLine(" ConsultaCentrosCusto.Meta ");
                        builderCentroCusto.AppendLine(" From ( ");
                        builderCentroCusto.AppendLine(builder.ToString());
                        builderCentroCusto.AppendLine(" ) as ConsultaCentrosCusto ");
                        builderCentroCusto.AppendLine(" Group By ConsultaCentrosCusto.CodAgrupamento, ConsultaCentrosCusto.Agrupamento, ConsultaCentrosCusto.Meta ");

                        // The builder is cleared and refilled with the wrapped query, so the later
                        // steps work on the wrapped form.
                        builder.Clear();
                        builder.AppendLine(builderCentroCusto.ToString());
                    }

                    // A composition on notes by value builds CTE_ValoresProdutos from the formula
                    // over the item alias it. It also passes a flag that is true when the
                    // indicator has none of the three nature conditions, which is the same rule
                    // used for the default scope in the first switch.
                    if (!(string.IsNullOrEmpty(indicador.ComposicaoFormula)) && (FonteDados)(indicador.FonteDados) == FonteDados.NotasValor)
                    {
                        arraySelecoes = indicador.ComposicaoFormula.Split('#');
                        whereSelecoesComposicao = MontaSelecaoComposicao(arraySelecoes, "it", typeof(ComposicaoNotas));
                        bool naturezaOperacao = !VerificaSePossuiCondicao(indicador, CondicoesNotas.NaturezaOperacao) && !VerificaSePossuiCondicao(indicador, CondicoesNotas.CompraMercadorias) && !VerificaSePossuiCondicao(indicador, CondicoesNotas.AquisicaoServicos);
                        cteValoresProdutos = fonteDados.MontaCTEValoresProdutos(whereSelecoesComposicao, naturezaOperacao);
                    }

                    // The cost-centre CTE is needed for a centre condition, for centre grouping,
                    // or when the join flag is on after adjustment. It is told whether the values
                    // CTE precedes it.
                    if (VerificaSePossuiCondicao(indicador, CondicoesNotas.CentrosdeCusto) || agrupamentoNotas == AgrupamentoIndicadorNotas.CentrosDeCusto || vincularNotas.VincularCentroDeCusto)
                        cteCentroCusto = fonteDados.MontaCTECentroCusto(!String.IsNullOrEmpty(cteValoresProdutos));

                    // Grouping by product group at a set level wraps the finished query in a
                    // level-based regrouping. The helper is told whether another CTE already
                    // precedes it.
                    if (agrupamentoNotas == AgrupamentoIndicadorNotas.GrupoProduto && posicaoNivelProdutosGrupos > 0)
                    {
                        isPosicaoNivel = true;
                        var cteGruposProdutos = !string.IsNullOrEmpty(cteValoresProdutos) || !string.IsNullOrEmpty(cteCentroCusto);
                        sqlPrincipal = builder.ToString();
                        builder.Clear();

                        builder.AppendLine(fonteDados.AgrupaQueryPorNivelPosicaoProdutosGrupos(sqlPrincipal, posicaoNivelProdutosGrupos, cteGruposProdutos));
                    }

                    sqlPrincipal = builder.ToString();

                    builder.Clear();

                    // A single WITH keyword is emitted when there is any CTE or a level
                    // regrouping. The values CTE is placed first, then the cost-centre CTE, then
                    // the main query, and the whole batch is prefixed by the session-language
                    // statement.
                    builder.AppendLine(" Set Language 'Brazilian'; " +
                        ((!String.IsNullOrEmpty(cteCentroCusto) || !String.IsNullOrEmpty(cteValoresProdutos) || isPosicaoNivel == true) ? " With " : String.Empty) +
                        (!String.IsNullOrEmpty(cteValoresProdutos) ? cteValoresProdutos : String.Empty) +
                        (!String.IsNullOrEmpty(cteCentroCusto) ? cteCentroCusto : String.Empty) +
                        sqlPrincipal);

                    break;
                case FonteDados.FinanceiroMovimentacaoRegimeCaixa:

                    agrupamentoFinanceiro = (AgrupamentoIndicadorFinanceiro)(indicador.Agrupamento.RetornaEnum<AgrupamentoIndicadorFinanceiro>());

                    // The cash query already carries its own CTE, so it only needs the language
                    // prefix. Conditions and GROUP BY are added after it, following the date
                    // clause.
                    sqlPrincipal = builder.ToString();
                    builder.Clear();
                    builder.AppendLine(" Set Language 'Brazilian'; ");
                    builder.AppendLine(sqlPrincipal);

                    builder.AppendLine(fonteDados.MontaCondicao(indicador));
                    builder.AppendLine(fonteDados.MontaGroupBy(agrupamentoFinanceiro));
                    break;
                case FonteDados.PedidosValor:
                case FonteDados.PedidosQuantidade:
                    // The orders CTE is always requested, with the indicator's order-value option.
                    // Unlike the notes branch, this branch adds no " With " of its own before
                    // prepending it.
                    var cteCentroCustos = fonteDados.MontaCTEPedidos(indicador.ConsiderarValoresPedido);
                    agrupamentoPedidos = (AgrupamentoIndicadorPedidos)(indicador.Agrupamento.RetornaEnum<AgrupamentoIndicadorPedidos>());

                    builder.AppendLine(fonteDados.MontaCondicao(indicador));
                    builder.AppendLine(fonteDados.MontaGroupBy(agrupamentoPedidos));

                    // Level regrouping for orders mirrors the notes branch and is told whether the
                    // orders CTE precedes it.
                    if (agrupamentoPedidos == AgrupamentoIndicadorPedidos.GrupoProduto && posicaoNivelProdutosGrupos > 0)
                    {
                        sqlPrincipal = builder.ToString();
                        builder.Clear();
                        builder.AppendLine(
                            fonteDados.AgrupaQueryPorNivelPosicaoProdutosGrupos(sqlPrincipal, posicaoNivelProdutosGrupos,
                                !String.IsNullOrEmpty(cteCentroCustos)));
                    }

                    sqlPrincipal = builder.ToString();

                    builder.Clear();

                    builder.AppendLine(" Set Language 'Brazilian'; " +
                        (!String.IsNullOrEmpty(cteCentroCustos) ? cteCentroCustos : String.Empty) + sqlPrincipal);

                    break;
                case FonteDados.SQLConsulta:

                    // For a free SQL query, whatever the first pass and the date step wrote is
                    // cleared. The result is only the language prefix and the query returned by
                    // AjustaFiltrosSQLConsulta.
                    sqlPrincipal = builder.ToString();
                    builder.Clear();

                    builder.AppendLine(" Set Language 'Brazilian'; ");
                    var sqlConsulta = AjustaFiltrosSQLConsulta(indicador);
                    builder.AppendLine(sqlConsulta);

                    // If the helper reports that the query contains a data- or schema-changing
                    // statement, a business-rule exception is thrown and no SQL is returned.
                    if (ValidacoesHelper.ValidaOperacoesSQL(sqlConsulta, true))
                        throw new RegraDeNegocioException("Não é permitido utilizar as palavras Alter, Delete, Drop, Insert, Update e Truncate na consulta SQL!");

                    break;
                case FonteDados.OperacoesEntreIndicadores:
                case FonteDados.FinanceiroDRE:
                    // Composition sources delegate the whole SQL to RetornaSqlSelecaoComposicao,
                    // passing the computed dates, which may be empty when no period type is set.
                    builder.AppendLine(RetornaSqlSelecaoComposicao(indicador, dataInicial, dataFinal));
                    break;
            }

            // The result is the text left in the builder by whichever branch ran last. A source
            // not handled by the second switch returns only what the first pass and the date step
            // wrote.
            return builder.ToString();
        }
    }
}
