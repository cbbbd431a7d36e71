/*
 * Turns a chart's period settings into dd/MM/yyyy date strings and replaces $Name(...) markers
 * inside an indicator's stored SQL with SQL conditions. AjustaFiltrosSQLConsulta drives the work.
 * For each marker it first fixes the period, either from the chart's relative update period
 * through AjustaDataPorPeriodoDeAtualizacao or from the explicit dates in _parametros, shifting it
 * with AjustarPeriodoRetroativo when the indicator is retroactive. It then puts in the marker's
 * place a reserved-keyword condition from RetornaFiltroPorPalavraReservada, a custom filter from
 * FiltrosParametrosPersonalizados, or the always-true 1 = 1. MontaPeriodoIntervaloTempo builds
 * calendar-aligned ranges counted from today, and the VerificaSePossuiCondicao overloads test an
 * indicator's stored conditions.
 */
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.ERP.Dominio.RegrasDeNegocio.FiltrosParametros;
using Jalritor.ERP.Dominio.RegrasDeNegocio.FiltrosParametros.Entidades;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Indicadores.Entidades;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Usuario;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Usuario.Entidades;
using System;
using System.Linq;
using Evvavex.Util;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Indicadores
{
    public partial class Indicadores
    {
        /// <summary>
        /// Maps a relative chart period onto start and end dates taken from the current clock,
        /// optionally shifts them, and writes both as dd/MM/yyyy strings. The values passed in
        /// through the ref parameters are never read, only overwritten. The time of day carried by
        /// DateTime.Now is dropped only by the final formatting, so every range is expressed in
        /// whole days.
        /// </summary>
        public void AjustaDataPorPeriodoDeAtualizacao(
            ref string periodoInicial,
            ref string periodoFinal,
            PeriodoAtualizacaoGrafico periodoAtualizacaoGrafico,
            PeriodoTipo periodoTipo = PeriodoTipo.Fixo,
            PeriodoIntervalo periodoIntervalo = PeriodoIntervalo.Dia,
            int periodoIntervaloTempo = 0)
        {
            // The clock is read three times. dataInicial and dataFinal keep these values only for
            // IntervaloDatas, where both strings end up as today unless the retroactive shift
            // moves them.
            DateTime dataAtual = DateTime.Now;
            DateTime dataInicial = DateTime.Now;
            DateTime dataFinal = DateTime.Now;

            switch (periodoAtualizacaoGrafico)
            {
                // The Ultimos cases count back from now and end today. For Ultimos7Dias the start
                // is the same weekday one week earlier, so with the inclusive comparisons used
                // later eight calendar days are covered.
                case PeriodoAtualizacaoGrafico.Ultimos2Dias:
                    dataInicial = dataAtual.AddDays(-2);
                    dataFinal = dataAtual;
                    break;
                case PeriodoAtualizacaoGrafico.Ultimos7Dias:
                    dataInicial = dataAtual.AddDays(-7);
                    dataFinal = dataAtual;
                    break;
                case PeriodoAtualizacaoGrafico.Ultimos30Dias:
                    dataInicial = dataAtual.AddDays(-30);
                    dataFinal = dataAtual;
                    break;
                case PeriodoAtualizacaoGrafico.Ultimos90Dias:
                    dataInicial = dataAtual.AddDays(-90);
                    dataFinal = dataAtual;
                    break;
                // AddMonths and AddYears clamp to the last valid day. Six months before a day 31
                // therefore lands on day 30 when the target month has only 30 days.
                case PeriodoAtualizacaoGrafico.Ultimos6Meses:
                    dataInicial = dataAtual.AddMonths(-6);
                    dataFinal = dataAtual;
                    break;
                case PeriodoAtualizacaoGrafico.UltimoAno:
                    dataInicial = dataAtual.AddYears(-1);
                    dataFinal = dataAtual;
                    break;
                case PeriodoAtualizacaoGrafico.Ultimos2Anos:
                    dataInicial = dataAtual.AddYears(-2);
                    dataFinal = dataAtual;
                    break;
                case PeriodoAtualizacaoGrafico.Ultimos5Anos:
                    dataInicial = dataAtual.AddYears(-5);
                    dataFinal = dataAtual;
                    break;

                // Single-day periods set both ends to the same day.
                case PeriodoAtualizacaoGrafico.Ontem:
                    dataInicial = dataAtual.AddDays(-1);
                    dataFinal = dataInicial;
                    break;
                case PeriodoAtualizacaoGrafico.AnteOntem:
                    dataInicial = dataAtual.AddDays(-2);
                    dataFinal = dataInicial;
                    break;
                case PeriodoAtualizacaoGrafico.EsteDiaSemanaPassada:
                    dataInicial = dataAtual.AddDays(-7);
                    dataFinal = dataInicial;
                    break;
                case PeriodoAtualizacaoGrafico.SemanaPassada:

                    // Steps back one day at a time until Sunday, taking zero steps when today is
                    // Sunday, then goes one more week back to reach last week's Sunday. The end is
                    // seven days later, the Sunday of the current week.
                    while (dataAtual.DayOfWeek != DayOfWeek.Sunday)
                        dataAtual = dataAtual.AddDays(-1);

                    dataAtual = dataAtual.AddDays(-7);

                    dataInicial = dataAtual;
                    dataFinal = dataAtual.AddDays(7);
                    break;
                case PeriodoAtualizacaoGrafico.MesPassado:
                    // Both ends come from the same moment one month earlier, which DateHelper
                    // turns into the first and last day of that month.
                    dataInicial = DateHelper.PrimeiroDiaMes(dataAtual.AddMonths(-1));
                    dataFinal = DateHelper.UltimoDiaMes(dataAtual.AddMonths(-1));
                    break;
                case PeriodoAtualizacaoGrafico.AnoPassado:
                    // Built from the year number only, so the range is the whole previous calendar
                    // year whatever today's month and day are.
                    dataInicial = new DateTime(dataAtual.AddYears(-1).Year, 1, 1);
                    dataFinal = new DateTime(dataAtual.AddYears(-1).Year, 12, 31);
                    break;
                case PeriodoAtualizacaoGrafico.Hoje:
                    dataInicial = dataAtual;
                    dataFinal = dataAtual;
                    break;
                case PeriodoAtualizacaoGrafico.EssaSemana:

                    // Same Sunday walk as SemanaPassada without the extra week back: the range
                    // runs from this week's Sunday to the following Sunday.
                    while (dataAtual.DayOfWeek != DayOfWeek.Sunday)
                        dataAtual = dataAtual.AddDays(-1);

                    dataInicial = dataAtual;
                    dataFinal = dataAtual.AddDays(7);

                    break;
                case PeriodoAtualizacaoGrafico.EsseMes:
                    dataInicial = DateHelper.PrimeiroDiaMes(dataAtual);
                    dataFinal = DateHelper.UltimoDiaMes(dataAtual);

                    break;
                case PeriodoAtualizacaoGrafico.EsseAno:
                    dataInicial = new DateTime(dataAtual.Year, 1, 1);
                    dataFinal = new DateTime(dataAtual.Year, 12, 31);

                    break;
                // No explicit dates are applied here. Both ends stay at today unless the
                // retroactive shift below moves them.
                case PeriodoAtualizacaoGrafico.IntervaloDatas:
                    break;
                // Any value not listed falls back to the current-week range that EssaSemana uses.
                default:
                    while (dataAtual.DayOfWeek != DayOfWeek.Sunday)
                        dataAtual = dataAtual.AddDays(-1);

                    dataInicial = dataAtual;
                    dataFinal = dataAtual.AddDays(7);
                    break;
            }

            // Only the Retroativo type moves the range. Other types keep the dates computed above.
            if (periodoTipo == PeriodoTipo.Retroativo)
                AjustarPeriodoRetroativo(ref dataInicial, ref dataFinal, periodoIntervalo, periodoIntervaloTempo);

            // In a .NET custom format string the / stands for the current culture's date
            // separator, not a literal slash.
            periodoInicial = dataInicial.ToString("dd/MM/yyyy");
            periodoFinal = dataFinal.ToString("dd/MM/yyyy");

        }

        /// <summary>
        /// Moves both ends of a range by the same signed count of days, months or years; a negative
        /// count moves it into the past. Example: with Mes and -1, a range covering this month
        /// becomes last month, and an end on day 31 is clamped by AddMonths to 30 when last month
        /// had 30 days. Any interval without a case here, such as Semana, Semestre or Trimestre,
        /// leaves both dates unchanged.
        /// </summary>
        private void AjustarPeriodoRetroativo(ref DateTime dataInicial, ref DateTime dataFinal, PeriodoIntervalo periodoIntervalo,
           int periodoIntervaloTempo)
        {

            switch (periodoIntervalo)
            {
                case PeriodoIntervalo.Dia:
                    dataInicial = dataInicial.AddDays(periodoIntervaloTempo);
                    dataFinal = dataFinal.AddDays(periodoIntervaloTempo);
                    break;
                case PeriodoIntervalo.Mes:
                    dataInicial = dataInicial.AddMonths(periodoIntervaloTempo);
                    dataFinal = dataFinal.AddMonths(periodoIntervaloTempo);

                    break;
                case PeriodoIntervalo.Ano:
                    dataInicial = dataInicial.AddYears(periodoIntervaloTempo);
                    dataFinal = dataFinal.AddYears(periodoIntervaloTempo);
                    break;
            }
        }

        /// <summary>
        /// Produces calendar-aligned ranges relative to today. A nonzero count selects a range that
        /// starts that many units back and, for every interval, ends at the close of the last
        /// complete unit before the current one. A zero count selects the unit that contains today.
        /// The count is used with its sign, and the examples below use negative values, which reach
        /// into the past.
        /// </summary>
        private void MontaPeriodoIntervaloTempo(ref string periodoDataInicial, ref string periodoDataFinal, PeriodoIntervalo periodoIntervalo,
           int periodoIntervaloTempo)
        {
            /* - Caso o tempo de intervalo SEJA diferente de 0 - */
            if (periodoIntervaloTempo != 0)
            {
                // Only the start is derived from this value shifted by the count. Each end is
                // recomputed from today.
                var dataInicial = DateTime.Now;

                switch (periodoIntervalo)
                {
                    case PeriodoIntervalo.Ano:

                        // Example with -2: the start is the first day of the year two years back,
                        // and the end is always the last day of last year, so two full years are
                        // covered.
                        dataInicial = dataInicial.AddYears(periodoIntervaloTempo);

                        periodoDataInicial = new DateTime(dataInicial.Year, 1, 1).ToString("dd/MM/yyyy");
                        periodoDataFinal = new DateTime((DateTime.Now.Year - 1), 12, 31).ToString("dd/MM/yyyy");

                        break;
                    case PeriodoIntervalo.Semestre:

                        // Turns the count into months added to an anchor. In the first half (month
                        // 6 or earlier) the anchor is July of this year shifted by (n-1)*6, so -1
                        // gives -12 and reaches last year's July. In the second half the anchor is
                        // January of this year shifted by (n+1)*6, so -1 gives 0. In both halves
                        // -1 yields exactly the previous half-year, and -2 adds the half before
                        // it.
                        periodoIntervaloTempo = dataInicial.Month <= 6 ? ((periodoIntervaloTempo - 1) * 6) : ((periodoIntervaloTempo + 1) * 6);

                        if (dataInicial.Month <= 6)
                        {
                            periodoDataInicial = new DateTime(dataInicial.Year, 7, 1).AddMonths(periodoIntervaloTempo).ToString("dd/MM/yyyy");
                            periodoDataFinal = new DateTime((dataInicial.Year - 1), 12, 31).ToString("dd/MM/yyyy");

                        }
                        else
                        {
                            periodoDataInicial = new DateTime(dataInicial.Year, 1, 1).AddMonths(periodoIntervaloTempo).ToString("dd/MM/yyyy");
                            periodoDataFinal = new DateTime(dataInicial.Year, 6, 30).ToString("dd/MM/yyyy");

                        }


                        break;
                    case PeriodoIntervalo.Trimestre:

                        // The anchor is the first month of the previous quarter, and (n+1)*3
                        // extends it backwards. -1 gives 0, which is exactly the previous quarter;
                        // -2 gives -3, which covers the two quarters before the current one. In
                        // the first quarter the previous quarter lies in last year.
                        periodoIntervaloTempo = ((periodoIntervaloTempo + 1) * 3);

                        if (dataInicial.Month <= 3)
                        {
                            periodoDataInicial = new DateTime(dataInicial.Year - 1, 10, 1).AddMonths(periodoIntervaloTempo).ToString("dd/MM/yyyy");
                            periodoDataFinal = new DateTime(dataInicial.Year - 1, 12, 31).ToString("dd/MM/yyyy");
                        }
                        else
                        {
                            if (dataInicial.Month <= 6)
                            {
                                periodoDataInicial = new DateTime(dataInicial.Year, 1, 1).AddMonths(periodoIntervaloTempo).ToString("dd/MM/yyyy");
                                periodoDataFinal = new DateTime(dataInicial.Year, 3, 31).ToString("dd/MM/yyyy");
                            }
                            else
                            {
                                if (dataInicial.Month <= 9)
                                {
                                    periodoDataInicial = new DateTime(dataInicial.Year, 4, 1).AddMonths(periodoIntervaloTempo).ToString("dd/MM/yyyy");
                                    periodoDataFinal = new DateTime(dataInicial.Year, 6, 30).ToString("dd/MM/yyyy");
                                }
                                else
                                {
                                    periodoDataInicial = new DateTime(dataInicial.Year, 7, 1).AddMonths(periodoIntervaloTempo).ToString("dd/MM/yyyy");
                                    periodoDataFinal = new DateTime(dataInicial.Year, 9, 30).ToString("dd/MM/yyyy");
                                }
                            }
                        }

                        break;
                    case PeriodoIntervalo.Mes:

                        // Example with -1: the start is day 1 of last month and the end is the
                        // last day of last month. With -3 the start moves to day 1 three months
                        // back, while the end stays at the close of last month.
                        dataInicial = dataInicial.AddMonths(periodoIntervaloTempo);

                        periodoDataInicial = new DateTime(dataInicial.Year, dataInicial.Month, 1).ToString("dd/MM/yyyy");

                        dataInicial = DateTime.Now.AddMonths(-1);

                        periodoDataFinal = new DateTime(dataInicial.Year, dataInicial.Month, DateTime.DaysInMonth(dataInicial.Year, dataInicial.Month)).ToString("dd/MM/yyyy");
                        break;
                    case PeriodoIntervalo.Semana:
                        // Example with -1 on a Wednesday: the start goes back seven days to the
                        // previous Wednesday, then back to that week's Sunday. The end starts from
                        // the same previous Wednesday and moves forward to Saturday, giving the
                        // whole previous Sunday-to-Saturday week.
                        dataInicial = dataInicial.AddDays(periodoIntervaloTempo * 7);

                        while (dataInicial.DayOfWeek != DayOfWeek.Sunday)
                            dataInicial = dataInicial.AddDays(-1);

                        periodoDataInicial = new DateTime(dataInicial.Year, dataInicial.Month, dataInicial.Day).ToString("dd/MM/yyyy");

                        dataInicial = DateTime.Now.AddDays(-7);

                        while (dataInicial.DayOfWeek != DayOfWeek.Saturday)
                            dataInicial = dataInicial.AddDays(1);

                        periodoDataFinal = new DateTime(dataInicial.Year, dataInicial.Month, dataInicial.Day).ToString("dd/MM/yyyy");
                        break;
                    default:
                        // For Dia and any other interval without a case, the start is shifted by
                        // the count and then one more day back. With -1 the range runs from two
                        // days ago to yesterday.
                        dataInicial = dataInicial.AddDays(periodoIntervaloTempo);

                        periodoDataInicial = new DateTime(dataInicial.Year, dataInicial.Month, dataInicial.Day).AddDays(-1).ToString("dd/MM/yyyy");

                        dataInicial = DateTime.Now.AddDays(-1);

                        periodoDataFinal = new DateTime(dataInicial.Year, dataInicial.Month, dataInicial.Day).ToString("dd/MM/yyyy");
                        break;
                }

                // Returning here keeps the zero-count branch below from overwriting the range just
                // built.
                return;
            }

            /* Caso o tempo de intervalo SEJA igual = 0*/
            switch (periodoIntervalo)
            {
                // With a zero count each range is the calendar unit that contains today, and both
                // ends are part of it.
                case PeriodoIntervalo.Ano:
                    periodoDataInicial = new DateTime(DateTime.Now.Year, 1, 1).ToString("dd/MM/yyyy");
                    periodoDataFinal = new DateTime(DateTime.Now.Year, 12, 31).ToString("dd/MM/yyyy");
                    break;
                case PeriodoIntervalo.Semestre:

                    // Only the date part is compared, so any time on June 30 still counts as the
                    // first half.
                    if (DateTime.Now.Date <= new DateTime(DateTime.Now.Year, 6, 30))
                    {
                        periodoDataInicial = new DateTime(DateTime.Now.Year, 1, 1).ToString("dd/MM/yyyy");
                        periodoDataFinal = new DateTime(DateTime.Now.Year, 6, 30).ToString("dd/MM/yyyy");
                    }
                    else
                    {
                        periodoDataInicial = new DateTime(DateTime.Now.Year, 7, 1).ToString("dd/MM/yyyy");
                        periodoDataFinal = new DateTime(DateTime.Now.Year, 12, 31).ToString("dd/MM/yyyy");
                    }

                    break;

                case PeriodoIntervalo.Trimestre:

                    // The quarters are tested in order, and each later test runs only after the
                    // earlier upper bounds have failed. The final else therefore covers October
                    // through December.
                    if (DateTime.Now.Date <= new DateTime(DateTime.Now.Year, 3, 31))
                    {
                        periodoDataInicial = new DateTime(DateTime.Now.Year, 1, 1).ToString("dd/MM/yyyy");
                        periodoDataFinal = new DateTime(DateTime.Now.Year, 3, 31).ToString("dd/MM/yyyy");
                    }
                    else
                    {

                        if (DateTime.Now >= new DateTime(DateTime.Now.Year, 4, 1) && DateTime.Now.Date <= new DateTime(DateTime.Now.Year, 6, 30))
                        {
                            periodoDataInicial = new DateTime(DateTime.Now.Year, 4, 1).ToString("dd/MM/yyyy");
                            periodoDataFinal = new DateTime(DateTime.Now.Year, 6, 30).ToString("dd/MM/yyyy");
                        }
                        else
                        {
                            if (DateTime.Now >= new DateTime(DateTime.Now.Year, 7, 1) && DateTime.Now.Date <= new DateTime(DateTime.Now.Year, 9, 30))
                            {
                                periodoDataInicial = new DateTime(DateTime.Now.Year, 7, 1).ToString("dd/MM/yyyy");
                                periodoDataFinal = new DateTime(DateTime.Now.Year, 9, 30).ToString("dd/MM/yyyy");
                            }
                            else
                            {
                                periodoDataInicial = new DateTime(DateTime.Now.Year, 10, 1).ToString("dd/MM/yyyy");
                                periodoDataFinal = new DateTime(DateTime.Now.Year, 12, 31).ToString("dd/MM/yyyy");
                            }
                        }
                    }


                    break;
                case PeriodoIntervalo.Mes:
                    periodoDataInicial = new DateTime(DateTime.Now.Year, DateTime.Now.Month, 1).ToString("dd/MM/yyyy");
                    periodoDataFinal = new DateTime(DateTime.Now.Year, DateTime.Now.Month, DateTime.DaysInMonth(DateTime.Now.Year, DateTime.Now.Month)).ToString("dd/MM/yyyy");
                    break;
                case PeriodoIntervalo.Semana:

                    // With n as the day's enum id plus one, the range spans offsets 1 - n to 7 - n
                    // days from today, seven days in all.
                    var intervaloSemanal = ConversorHelper.Double(EnumHelper.RetornaIdDoEnumerado(DateTime.Now.DayOfWeek) + 1);

                    periodoDataInicial = DateTime.Now.AddDays(1 - intervaloSemanal).ToString("dd/MM/yyyy");
                    periodoDataFinal = DateTime.Now.AddDays(7 - intervaloSemanal).ToString("dd/MM/yyyy");

                    break;
                default:
                    // Dia and any other interval: today is both ends.
                    periodoDataInicial = DateTime.Now.ToString("dd/MM/yyyy");
                    periodoDataFinal = DateTime.Now.ToString("dd/MM/yyyy");
                    break;
            }
        }

        /// <summary>
        /// Rewrites an indicator's stored SQL by replacing each $Name(alias) or $Name("alias")
        /// marker with a condition. The text is split on $, and the first non-empty piece is left
        /// as it is. sqlConsulta is rebuilt after every marker, so each later IndexOf searches text
        /// that already holds the earlier replacements.
        /// </summary>
        private string AjustaFiltrosSQLConsulta(TAB_IndicadoresNew tabIndicadoresNew)
        {
            string filtroParametro;
            string condicao = String.Empty;

            TAB_FiltrosParametrosPersonalizados filtroParametroPersonalizado;

            string sqlConsulta = tabIndicadoresNew.SQLConsulta;

            // The interval is stored as a number on the indicator and mapped here to the
            // PeriodoIntervalo enum.
            var periodoIntervalo = EnumHelper.RetornaEnum<PeriodoIntervalo>(ConversorHelper.Int(tabIndicadoresNew.PeriodoIntervalo));
            // The stored value is negated so that a positive setting moves periods into the past.
            // For example, PeriodoValor 1 with Mes becomes -1, one month back.
            int periodoIntervaloTempo = ConversorHelper.Int(tabIndicadoresNew.PeriodoValor) * -1;

            var listFiltrosSQLConsulta = sqlConsulta.Split(new[] { "$" }, StringSplitOptions.RemoveEmptyEntries).ToList();

            var periodoInicial = string.Empty;
            var periodoFinal = string.Empty;

            foreach (var parametro in listFiltrosSQLConsulta)
            {
                if (listFiltrosSQLConsulta.First() != parametro)
                {
                    // The period is recomputed for every marker from the same inputs, so all
                    // markers in one query get the same range. Without explicit dates, the chart's
                    // relative update period decides the range, and that call already applies the
                    // retroactive shift itself.
                    if (!_parametros.DataInicial.HasValue && !_parametros.DataFinal.HasValue)
                    {
                        periodoInicial = string.Empty;
                        periodoFinal = string.Empty;
                        AjustaDataPorPeriodoDeAtualizacao(ref periodoInicial, ref periodoFinal,
                            _parametros.PeriodoAtualizacaoGrafico, tabIndicadoresNew.PeriodoTipo, periodoIntervalo,
                            periodoIntervaloTempo);
                    }
                    else
                    {
                        // Explicit dates are shifted only for Retroativo indicators, matching what
                        // AjustaDataPorPeriodoDeAtualizacao does for relative periods.
                        var dataInicial = _parametros.DataInicial.Date();
                        var dataFinal = _parametros.DataFinal.Date();

                        if (tabIndicadoresNew.PeriodoTipo == PeriodoTipo.Retroativo)
                            AjustarPeriodoRetroativo(ref dataInicial, ref dataFinal, periodoIntervalo, periodoIntervaloTempo);

                        periodoInicial = dataInicial.Data();
                        periodoFinal = dataFinal.Data();
                    }

                    // The piece has lost its $, so index points at the marker name and index - 1
                    // at the $ itself. The Substring calls below drop that $ from the kept prefix.
                    var index = sqlConsulta.IndexOf(parametro);
                    // Keeps the name up to and including the opening parenthesis, for example
                    // FiltroPeriodo( from FiltroPeriodo(p.Data) AND ...
                    filtroParametro = parametro.Split('(')[0] + '(';

                    string variavelAntes;
                    string variavelDepois;
                    string filtroAlias;

                    // Quoted form, for example $FiltroPeriodo("p.Data"). The alias starts one
                    // character after the parenthesis, skipping the opening quote, and runs to the
                    // last quote in the piece. The suffix resumes two characters after that quote,
                    // past the quote and the closing parenthesis, and the alias is wrapped in
                    // parentheses.
                    if (parametro.Contains('"'))
                    {
                        int lastIndex = parametro.LastIndexOf('"') + index;
                        int filtroIndex = index + filtroParametro.Length + 1;
                        int fimIndex = lastIndex - index - filtroParametro.Length - 1;

                        variavelAntes = sqlConsulta.Substring(0, index - 1);
                        variavelDepois = sqlConsulta.Substring(lastIndex + 2, sqlConsulta.Length - lastIndex - 2);

                        filtroAlias = "(" + sqlConsulta.Substring(filtroIndex, fimIndex) + ")";
                    }
                    else
                    {
                        // Unquoted form, for example $FiltroEmpresa(n.Empresa). The alias is
                        // everything between the opening parenthesis and the first ) after the
                        // marker, and the suffix starts right after that ). An alias that contains
                        // its own ) therefore needs the quoted form.
                        int lastIndex = sqlConsulta.Substring(index, sqlConsulta.Length - index).IndexOf(")") + index;
                        int filtroIndex = index + filtroParametro.Length;
                        int fimIndex = lastIndex - index - filtroParametro.Length;

                        variavelAntes = sqlConsulta.Substring(0, index - 1);
                        variavelDepois = sqlConsulta.Substring(lastIndex + 1, sqlConsulta.Length - lastIndex - 1);

                        filtroAlias = sqlConsulta.Substring(filtroIndex, fimIndex);
                    }

                    // Puts the $ back so the name matches the keyword spelling, for example
                    // $FiltroEmpresa(.
                    filtroParametro = '$' + filtroParametro;


                    // Reserved keywords take priority. A custom filter is looked up only when no
                    // keyword matches.
                    var palavraReservada = _palavrasReservadas.Where(x => x.Contains(filtroParametro)).FirstOrDefault();
                    if (palavraReservada != null)
                    {
                        condicao = RetornaFiltroPorPalavraReservada(filtroAlias, filtroParametro, periodoInicial, periodoFinal);
                        sqlConsulta = variavelAntes + condicao + variavelDepois;
                    }
                    else
                    {
                        // Custom filters are matched by name containment against the list in
                        // _parametros. FiltrosParametrosPersonalizados then builds their condition
                        // from the list view and the cost-centre items, which also come from
                        // _parametros.
                        filtroParametroPersonalizado = _parametros.FiltrosParametrosPersonalizados.Where(x => x.Nome.Contains(filtroParametro)).FirstOrDefault();
                        if (filtroParametroPersonalizado != null)
                        {
                            var filtrosParametrosPersonalizados = new FiltrosParametrosPersonalizados(_db);

                            var listView = new MV_FiltrosParametrosPersonalizadosListView()
                            {
                                ListView = _parametros.LstFiltrosParametrosPersonalizados,
                                CentrosCustoGridItens = _parametros.CentrosCustoGridItens
                            };

                            condicao = filtrosParametrosPersonalizados.RetornaFiltroPersonalizado(filtroAlias, filtroParametroPersonalizado, listView, false);
                            sqlConsulta = variavelAntes + condicao + variavelDepois;
                        }
                        else
                        {
                            // An unknown marker becomes 1 = 1, a condition that is always true, so
                            // the surrounding SQL stays well formed and the marker has no
                            // filtering effect.
                            sqlConsulta = variavelAntes + "1 = 1 " + variavelDepois;
                        }
                    }
                }
            }

            return sqlConsulta;
        }

        /// <summary>
        /// Builds the SQL fragment for one keyword. Dates are inserted as dd/MM/yyyy literals and
        /// converted with SQL Server style 103 (day/month/year). ID lists come from the Permissao
        /// queries and are joined with commas into IN or NOT IN lists. A keyword with no case in
        /// the switch yields an empty string.
        /// </summary>
        private string RetornaFiltroPorPalavraReservada(string filtroAlias, string palavraReservada, string periodoInicial, string periodoFinal)
        {
            string condicaoPalavraReservada = string.Empty;

            Permissao permissao = new Permissao(_db);

            switch (palavraReservada)
            {
                case "$FiltroPeriodo(":
                    // Both comparisons include their bound and compare date parts only, so a row
                    // timestamped late on the final day still matches.
                    condicaoPalavraReservada = "Convert(date, " + filtroAlias + ", 103) >= Convert(date, '" + periodoInicial + "', 103)"
                                               + " AND Convert(date, " + filtroAlias + ", 103) <= Convert(date, '" + periodoFinal + "', 103) ";
                    break;
                case "$FiltroDataInicial(":
                    // These two keywords ignore the alias and return only a date expression, so
                    // the marker stands where the SQL expects a date value.
                    condicaoPalavraReservada = "Convert(date, '" + periodoInicial + "', 103) ";
                    break;
                case "$FiltroDataFinal(":
                    condicaoPalavraReservada = "Convert(date, '" + periodoFinal + "', 103) ";
                    break;
                case "$FiltroTabelaPreco(":
                    condicaoPalavraReservada = filtroAlias + " in (" + string.Join(",", permissao.QueryTabelaPreco(0).ToArray()) + ") ";
                    break;
                case "$FiltroNatureza(":
                    var naturezaBloqueada = permissao.QueryNaturezaOperacaoBloqueadas(false, 0).ToArray();
                    // When no operation is blocked, the filter is always true rather than a NOT IN
                    // list.
                    condicaoPalavraReservada = naturezaBloqueada.Count() > 0 ? filtroAlias + " not in (" + string.Join(",", naturezaBloqueada) + ") " : " 1 = 1 ";
                    break;
                case "$FiltroEmpresa(":
                    condicaoPalavraReservada = filtroAlias + " in (" + string.Join(",", permissao.QueryEmpresas(0).ToArray()) + ") ";
                    break;
                case "$FiltroVendedor(":
                    // The user's employee permission decides the filter: all employees gives 1 =
                    // 1, enabled employees gives an IN list, and blocked employees gives a NOT IN
                    // list. Any other setting leaves the result empty.
                    MV_PermissaoUsuarioFuncionarios permissaoFuncionario = new Permissao(_db).PermissaoFuncionarios(false);
                    if (permissaoFuncionario.PermiteVisualizarRegistros == PermiteVisualizarRegistrosFuncionarios.DeTodosFuncionarios)
                        condicaoPalavraReservada = " 1 = 1 ";
                    else if (permissaoFuncionario.PermiteVisualizarRegistros == PermiteVisualizarRegistrosFuncionarios.DeFuncionariosHabilitados)
                        condicaoPalavraReservada = filtroAlias + " in (" + String.Join(",", permissaoFuncionario.CodFuncionarios) + ") ";
                    else if (permissaoFuncionario.PermiteVisualizarRegistros == PermiteVisualizarRegistrosFuncionarios.BloquearFuncionarios)
                        condicaoPalavraReservada = filtroAlias + " not in (" + String.Join(",", permissaoFuncionario.CodFuncionarios) + ") ";
                    break;
                case "$FiltroBancos(":
                    condicaoPalavraReservada = filtroAlias + " in (" + string.Join(",", permissao.QueryBancoMovimentacao(0).ToArray()) + ") ";
                    break;
                case "$FiltroUsuarioAtivo(":
                    // Restricts the alias to the Cod of the active user read from _db.
                    condicaoPalavraReservada = filtroAlias + " = " + _db.UsuarioAtivo.Cod;
                    break;
            }

            return condicaoPalavraReservada;
        }

        /// <summary>
        /// Returns true when any of the indicator's stored conditions has a Chave equal to the
        /// enum's integer value. The three overloads run the same test for different enum types, so
        /// all their values are compared against the one Chave column.
        /// </summary>
        private Boolean VerificaSePossuiCondicao(TAB_IndicadoresNew indicador, CondicoesNotas condicao)
        {
            int filtro = ConversorHelper.Int(condicao);
            var lstCond = indicador.TAB_IndicadoresNewCondicoes.Where(cond => cond.Chave == filtro).ToList();
            if (lstCond.Count > 0)
                return true;
            return false;
        }

        /// <summary>
        /// Same test for CondicoesFinanceiro values.
        /// </summary>
        private Boolean VerificaSePossuiCondicao(TAB_IndicadoresNew indicador, CondicoesFinanceiro condicao)
        {
            int filtro = ConversorHelper.Int(condicao);
            var lstCond = indicador.TAB_IndicadoresNewCondicoes.Where(cond => cond.Chave == filtro).ToList();
            if (lstCond.Count > 0)
                return true;
            return false;
        }

        /// <summary>
        /// Same test for CondicoesPedidos values.
        /// </summary>
        private Boolean VerificaSePossuiCondicao(TAB_IndicadoresNew indicador, CondicoesPedidos condicao)
        {
            int filtro = ConversorHelper.Int(condicao);
            var lstCond = indicador.TAB_IndicadoresNewCondicoes.Where(cond => cond.Chave == filtro).ToList();
            if (lstCond.Count > 0)
                return true;
            return false;
        }
    }
}
