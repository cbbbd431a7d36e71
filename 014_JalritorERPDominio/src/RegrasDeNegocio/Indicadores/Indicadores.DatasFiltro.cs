/*
 * Works out date ranges for the partial Indicadores class, one range for indicator filters and a
 * set of date buckets for goal breakdowns. For an indicator, the start and end dates can come from
 * interval helpers, from the request dates in _parametros, from the indicator's stored fixed
 * period, or from the current time, in that order of precedence. For goals, a start/end range is
 * expanded into single days. Those days are then grouped into year, semester, quarter, month, week
 * or day buckets and returned as a start-to-end dictionary inside MV_Datas.
 */
using Evvavex.Util;
using Jalritor.ERP.Dominio.RegrasDeNegocio.DTOs;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Indicadores.Entidades;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using System;
using System.Collections.Generic;
using System.Data.SqlClient;
using System.Linq;
using System.Web.Configuration;
using System.Web.Script.Serialization;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Indicadores
{
    public partial class Indicadores
    {
        /// <summary>
        /// The first branch that matches decides the dates, and any date still missing afterwards
        /// falls back to the indicator's stored period.
        /// </summary>
        private MV_Datas RetornaDatasFiltroIndicador(TAB_IndicadoresNew tabIndicadoresNew)
        {
            var dataInicial = "";
            var dataFinal = "";

            DateTime? dataInicio = _parametros.DataInicial;
            DateTime? dataFim = _parametros.DataFinal;

            //Com base no tipo de intervalo de deslocamento entre o periodo, retorna o periodo
            var intervalo = Evvavex.Util.EnumHelper.RetornaEnum<PeriodoIntervalo>((Evvavex.Util.ConversorHelper.Int(tabIndicadoresNew.PeriodoIntervalo)));
            // PeriodoValor is negated, so the helpers receive a backward offset; a stored 3
            // arrives as -3.
            var valuePeriodo = (Evvavex.Util.ConversorHelper.Int(tabIndicadoresNew.PeriodoValor)) * -1;

            // Automatic refresh on a non-fixed period always rebuilds the range from the interval,
            // and any dates sent in _parametros are ignored.
            if ((_parametros.PeriodoAtualizacaoGrafico == TipoAtualizacaoPeriodoIndicador.Automatica) && tabIndicadoresNew.PeriodoTipo != PeriodoTipo.Fixo)
            {
                MontaPeriodoIntervaloTempo(ref dataInicial, ref dataFinal, intervalo, valuePeriodo);
                dataInicio = Evvavex.Util.ConversorHelper.Date(dataInicial);
                dataFim = Evvavex.Util.ConversorHelper.Date(dataFinal);
            }
            else if ((_parametros.DataInicial == null && _parametros.DataFinal == null) && !(tabIndicadoresNew.PeriodoTipo == PeriodoTipo.Fixo && _parametros.PeriodoAtualizacaoGrafico == TipoAtualizacaoPeriodoIndicador.Automatica))
            {
                // This runs only when neither request date was sent. A fixed period under
                // automatic refresh is excluded, so it drops through to the stored
                // PeriodoDataInicial and PeriodoDataFinal below.
                AjustaDataPorPeriodoDeAtualizacao(ref dataInicial, ref dataFinal, _parametros.PeriodoAtualizacaoGrafico, tabIndicadoresNew.PeriodoTipo, intervalo, valuePeriodo);

                dataInicio = Evvavex.Util.ConversorHelper.Date(dataInicial);
                dataFim = Evvavex.Util.ConversorHelper.Date(dataFinal);
            }
            // Caso for do tipo Retroativo, já vem as datas corretas
            //Pois os control de DataInicial e DataFinal são calculadas automaticamente por ele mesmo
            //Caso de Meses/Trimestre/Semestre e Ano
            else if (tabIndicadoresNew.PeriodoTipo == PeriodoTipo.Retroativo && dataInicio.HasValue && dataFim.HasValue)
            {
                // A retroactive period with both request dates present is converted to
                // non-nullable values so they can be passed by ref to the adjusting helper.
                DateTime dataInicioRetroativo = Evvavex.Util.ConversorHelper.Date(dataInicio);
                DateTime dataFimRetroativo = Evvavex.Util.ConversorHelper.Date(dataFim);

                AjustarPeriodoRetroativo(ref dataInicioRetroativo, ref dataFimRetroativo, intervalo, valuePeriodo);

                dataInicio = dataInicioRetroativo;
                dataFim = dataFimRetroativo;
            }

            // A date still null here is taken from the indicator's configured fixed period.
            if (!dataInicio.HasValue)
                dataInicio = tabIndicadoresNew.PeriodoDataInicial;

            if (!dataFim.HasValue)
                dataFim = tabIndicadoresNew.PeriodoDataFinal;

            // If a date is still null, the current time is used, so the result never holds a null
            // date.
            MV_Datas datas = new MV_Datas()
            {
                DataInicial = dataInicio ?? DateTime.Now,
                DataFinal = dataFim ?? DateTime.Now,
            };

            return datas;
        }

        /// <summary>
        /// Each bucket is keyed by its start date, and its end date is the value. Only Periodos is
        /// filled in, and a type not handled by the switch leaves the dictionary empty.
        /// </summary>
        private MV_Datas RetornaDatasFiltroMetas(TipoPeriodoData tipoPeriodoData, DateTime dataInicial, DateTime dataFinal)
        {
            MV_Datas datas = new MV_Datas();

            Dictionary<DateTime, DateTime> periodos = new Dictionary<DateTime, DateTime>();

            List<int> ano = new List<int>();

            // Buckets are built from these single days, so year, semester and quarter buckets are
            // clipped to the range. For example, a range from month 2 to month 8 yields a
            // first-semester bucket from the range's first day to its last day in month 6, and a
            // second bucket from the first day of month 7 to the range's end.
            var periodosDatasAtuais = DateHelper.GeraIntervaloDatasLista(Evvavex.Util.DateHelper.TipoDeIntervaloData.Dia, dataInicial, dataFinal);

            switch (tipoPeriodoData)
            {
                case TipoPeriodoData.DataAno:
                    // There is one bucket per distinct year, so keys cannot repeat and no
                    // ContainsKey check is needed.
                    ano.AddRange(periodosDatasAtuais.Select(x => x.Year).Distinct().ToList());
                    foreach (var item in ano)
                    {
                        var anos = periodosDatasAtuais.Where(x => x.Year == item);
                        periodos.Add(anos.Min(), anos.Max());
                    }
                    break;

                case TipoPeriodoData.DataSemestre:
                    // One representative day is taken per year-month, and each is mapped to its
                    // half-year. ContainsKey skips a half that an earlier month of the same half
                    // already added.
                    var semestrePeriodos = periodosDatasAtuais.GroupBy(g => new { g.Year, g.Month }).Select(x => x.FirstOrDefault()).ToList();
                    foreach (var item in semestrePeriodos)
                    {
                        if (item.Month < 7)
                        {
                            var mes = periodosDatasAtuais.Where(x => x.Year == item.Year && x.Month < 7);

                            var dataMin = mes.Min();
                            if (!periodos.ContainsKey(dataMin))
                                periodos.Add(dataMin, mes.Max());
                        }
                        else
                        {
                            var mes = periodosDatasAtuais.Where(x => x.Year == item.Year && x.Month > 6);
                            var dataMin = mes.Min();
                            if (!periodos.ContainsKey(dataMin))
                                periodos.Add(dataMin, mes.Max());
                        }
                    }
                    break;

                case TipoPeriodoData.DataTrimestre:
                    // This works the same way as the semester case, with quarters of months 1–3,
                    // 4–6, 7–9 and 10–12.
                    var quarterPeriodos = periodosDatasAtuais.GroupBy(g => new { g.Year, g.Month }).Select(x => x.FirstOrDefault()).ToList();
                    foreach (var item in quarterPeriodos)
                    {
                        if (item.Month < 4)
                        {
                            var mes = periodosDatasAtuais.Where(x => x.Year == item.Year && x.Month < 4);
                            var dataMin = mes.Min();
                            if (!periodos.ContainsKey(dataMin))
                                periodos.Add(dataMin, mes.Max());
                        }
                        else if (item.Month > 3 && item.Month < 7)
                        {
                            var mes = periodosDatasAtuais.Where(x => x.Year == item.Year && x.Month > 3 && x.Month < 7);
                            var dataMin = mes.Min();
                            if (!periodos.ContainsKey(dataMin))
                                periodos.Add(dataMin, mes.Max());
                        }
                        else if (item.Month > 6 && item.Month < 10)
                        {
                            var mes = periodosDatasAtuais.Where(x => x.Year == item.Year && x.Month > 6 && x.Month < 10);
                            var dataMin = mes.Min();
                            if (!periodos.ContainsKey(dataMin))
                                periodos.Add(dataMin, mes.Max());
                        }
                        else
                        {
                            var mes = periodosDatasAtuais.Where(x => x.Year == item.Year && x.Month > 9);
                            var dataMin = mes.Min();
                            if (!periodos.ContainsKey(dataMin))
                                periodos.Add(dataMin, mes.Max());
                        }
                    }
                    break;

                case TipoPeriodoData.DataMes:
                    var monthPeriodos = periodosDatasAtuais.GroupBy(g => new { g.Year, g.Month }).Select(x => x.FirstOrDefault()).ToList();
                    foreach (var item in monthPeriodos)
                    {
                        // Here the bounds come from DateHelper applied to the representative day
                        // instead of from the range days, unlike the quarter and semester cases.
                        var dataMin = DateHelper.PrimeiroDiaMes(item);
                        if (!periodos.ContainsKey(dataMin))
                            periodos.Add(dataMin, DateHelper.UltimoDiaMes(item));
                    }
                    break;

                case TipoPeriodoData.DataSemana:
                    foreach (var item in periodosDatasAtuais)
                    {
                        var day = item.DayOfWeek;
                        // Subtracting the DayOfWeek values gives 0 for Sunday up to 6 for
                        // Saturday. For a Wednesday this is 3, so the bucket starts three days
                        // earlier on Sunday and ends six days later on Saturday. A week may
                        // therefore reach outside the range.
                        int days = day - DayOfWeek.Sunday;
                        var sunday = item.AddDays(-days);
                        if (!periodos.ContainsKey(sunday.Date))
                            periodos.Add(sunday, sunday.AddDays(6));
                    }
                    break;

                case TipoPeriodoData.DataDia:
                    foreach (var item in periodosDatasAtuais)
                    {
                        // Each day is its own bucket, with equal start and end.
                        periodos.Add(item, item);
                    }
                    break;

                default:
                    break;
            }

            datas.Periodos = periodos;
            return datas;
        }
    }
}
