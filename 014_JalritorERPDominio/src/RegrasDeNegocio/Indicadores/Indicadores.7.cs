/*
 * Translates between the period labels and date ranges of indicator goals, and counts the
 * condition keys an indicator defines. GerarDatasMetasIndicador reads each goal's Agrupamento
 * label and fills DataInicial and DataFinal. The label is a year, or an "interval/year" pair for
 * semester, quarter, month or week, or a single day. AjustaAgrupamentoDeDatas goes the other way,
 * rewriting every Agrupamento from DataInicial through AjustaAgrupamentoPorTipoPeriodo. Both
 * change the given MetaValores items in place and return the same list.
 */
using Jalritor.ERP.Dominio.RegrasDeNegocio.Indicadores.Entidades;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Indicadores.Tipos;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using System;
using System.Collections.Generic;
using System.Linq;
using Evvavex.Util;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Indicadores
{
    public partial class Indicadores
    {
        /// <summary>
        /// Counts distinct keys, not conditions, so two CFOP conditions on an NF_Item indicator
        /// count once. A data source outside the four listed cases gets an empty key list and
        /// always yields 0.
        /// </summary>
        private int RetornaQuantidadeCondicoesEspecificasNaturezaOperacao(TAB_IndicadoresNew tabIndicadoresNew)
        {
            List<int> condicoesEspecificas;
            switch (tabIndicadoresNew.FonteDados)
            {
                case FonteDados.NF_NF:
                case FonteDados.NF_TT:
                    // The NF_NF and NF_TT sources also recognize CST, CSOSN and ReceitaImportacao,
                    // while item and invoice sources recognize only CFOP and NatOper.
                    condicoesEspecificas = new List<int> { (int)TipoCondicoes.CFOP, (int)TipoCondicoes.NatOper, (int)TipoCondicoes.CST, (int)TipoCondicoes.CSOSN, (int)TipoCondicoes.ReceitaImportacao };
                    break;
                case FonteDados.NF_Item:
                case FonteDados.NF_Fatura:
                    condicoesEspecificas = new List<int> { (int)TipoCondicoes.CFOP, (int)TipoCondicoes.NatOper };
                    break;
                default:
                    condicoesEspecificas = new List<int>();
                    break;
            }
            return tabIndicadoresNew.TAB_IndicadoresNewCondicoes.Where(cond => condicoesEspecificas.Contains(cond.Chave)).Select(cond => cond.Chave).Distinct().Count();
        }

        /// <summary>
        /// Both year bounds start at the current year. DataDia and DataSemana leave them unchanged
        /// and skip the day list, because those cases compute their dates directly.
        /// </summary>
        private List<MetaValores> GerarDatasMetasIndicador(List<MetaValores> metaValores, TipoPeriodoData tipoPeriodoData)
        {
            List<DateTime> datasIntervalo = new List<DateTime>();
            IEnumerable<DateTime> intervaloPeriodo;
            int anoBase = DateTime.Now.Year;
            int anoLimite = DateTime.Now.Year;
            string[] agrupamentoData;
            int agrupamentoIntervalo;
            int year;

            switch (tipoPeriodoData)
            {
                case TipoPeriodoData.DataAno:
                    // For DataAno the label is the year itself, such as "2023". Min and Max throw
                    // InvalidOperationException when metaValores is empty.
                    var dataInicioFim = metaValores.Select(x => x.Agrupamento.Int());
                    anoBase = dataInicioFim.Min();
                    anoLimite = dataInicioFim.Max();
                    break;
                case TipoPeriodoData.DataSemestre:
                case TipoPeriodoData.DataTrimestre:
                case TipoPeriodoData.DataMes:
                    // These labels are "interval/year", so the year is the second part: "03/2024"
                    // gives 2024. The range anoBase to anoLimite covers the year of every goal.
                    var dataInicioFimMes = metaValores.Select(x => x.Agrupamento.Split('/')[1].Int());
                    anoBase = dataInicioFimMes.Min();
                    anoLimite = dataInicioFimMes.Max();
                    break;
            }

            // Gera uma lista de datas
            if (tipoPeriodoData != TipoPeriodoData.DataDia && tipoPeriodoData != TipoPeriodoData.DataSemana)
                datasIntervalo = DateHelper.GeraIntervaloDatasLista(DateHelper.TipoDeIntervaloData.Dia, new DateTime(anoBase, 01, 01), new DateTime(anoLimite, 12, 31));

            // datas
            foreach (var metVal in metaValores)
            {
                // switch com todos os tipos
                switch (tipoPeriodoData)
                {
                    // Each period's bounds are the Min and Max of the matching entries in
                    // datasIntervalo, which spans 1 January of anoBase to 31 December of
                    // anoLimite.
                    case TipoPeriodoData.DataAno:
                        year = metVal.Agrupamento.Int();
                        intervaloPeriodo = datasIntervalo.Where(x => x.Year == year).Select(x => x);
                        metVal.DataInicial = intervaloPeriodo.Min();
                        metVal.DataFinal = intervaloPeriodo.Max();
                        break;
                    case TipoPeriodoData.DataSemestre:
                        agrupamentoData = metVal.Agrupamento.Split('/');
                        agrupamentoIntervalo = agrupamentoData[0].Int();
                        year = agrupamentoData[1].Int();
                        // Semester 1 covers months 1 to 6, and any other number is treated as
                        // semester 2. For example, "2/2024" spans July to December 2024.
                        if (agrupamentoIntervalo == 1)
                            intervaloPeriodo = datasIntervalo.Where(x => x.Year == year && x.Month < 07).Select(x => x);
                        else
                            intervaloPeriodo = datasIntervalo.Where(x => x.Year == year && x.Month > 06).Select(x => x);

                        metVal.DataInicial = intervaloPeriodo.Min();
                        metVal.DataFinal = intervaloPeriodo.Max();
                        break;
                    case TipoPeriodoData.DataTrimestre:
                        agrupamentoData = metVal.Agrupamento.Split('/');
                        agrupamentoIntervalo = agrupamentoData[0].Int();
                        year = agrupamentoData[1].Int();
                        // Quarters 1 to 3 map to months 1–3, 4–6 and 7–9, and any other value
                        // falls to months 10–12. For example, "02/2024" spans April through June.
                        if (agrupamentoIntervalo == 1)
                            intervaloPeriodo = datasIntervalo.Where(x => x.Year == year && x.Month < 04).Select(x => x);
                        else if (agrupamentoIntervalo == 2)
                            intervaloPeriodo = datasIntervalo.Where(x => x.Year == year && x.Month > 03 && x.Month < 07).Select(x => x);
                        else if (agrupamentoIntervalo == 3)
                            intervaloPeriodo = datasIntervalo.Where(x => x.Year == year && x.Month > 06 && x.Month < 10).Select(x => x);
                        else
                            intervaloPeriodo = datasIntervalo.Where(x => x.Year == year && x.Month > 09).Select(x => x);

                        metVal.DataInicial = intervaloPeriodo.Min();
                        metVal.DataFinal = intervaloPeriodo.Max();
                        break;
                    case TipoPeriodoData.DataMes:
                        agrupamentoData = metVal.Agrupamento.Split('/');
                        agrupamentoIntervalo = agrupamentoData[0].Int();
                        year = agrupamentoData[1].Int();
                        // A month number with no matching dates, such as 13, leaves
                        // intervaloPeriodo empty, and Min then throws.
                        intervaloPeriodo = datasIntervalo.Where(x => x.Year == year && x.Month == agrupamentoIntervalo).Select(x => x);
                        metVal.DataInicial = intervaloPeriodo.Min();
                        metVal.DataFinal = intervaloPeriodo.Max();
                        break;
                    case TipoPeriodoData.DataSemana:
                        // Week labels use the same "week/year" form that
                        // AjustaAgrupamentoPorTipoPeriodo writes, and DateHelper resolves them to
                        // the first and last day of that week.
                        agrupamentoData = metVal.Agrupamento.Split('/');
                        agrupamentoIntervalo = agrupamentoData[0].Int();
                        year = agrupamentoData[1].Int();
                        // dia de inicio e fim da semana
                        metVal.DataInicial = DateHelper.RetornaDataPelaSemana(year, agrupamentoIntervalo, false);
                        metVal.DataFinal = DateHelper.RetornaDataPelaSemana(year, agrupamentoIntervalo, true);
                        break;
                    case TipoPeriodoData.DataDia:
                        // A day goal is a one-day range, with the same parsed date as both start
                        // and end.
                        metVal.DataInicial = metVal.Agrupamento.Date();
                        metVal.DataFinal = metVal.Agrupamento.Date();
                        break;
                }
            }

            return metaValores;
        }

        private List<MetaValores> AjustaAgrupamentoDeDatas(List<MetaValores> metaValores, TipoPeriodoData tipoPeriodoData)
        {
            foreach (var metVal in metaValores)
            {
                // The label is built only from DataInicial, after it passes through
                // FormatHelper.Data and the Date extension. DataFinal plays no part.
                metVal.Agrupamento = AjustaAgrupamentoPorTipoPeriodo(FormatHelper.Data(metVal.DataInicial).Date(), tipoPeriodoData);
            }

            return metaValores;
        }

        /// <summary>
        /// Builds the labels that GerarDatasMetasIndicador parses back. An unlisted period type
        /// returns an empty string.
        /// </summary>
        private string AjustaAgrupamentoPorTipoPeriodo(DateTime data, TipoPeriodoData tipoPeriodoData)
        {
            string label = string.Empty;
            int semanaNoAno;

            switch (tipoPeriodoData)
            {
                case TipoPeriodoData.DataAno:
                    label = data.Year.ToString();
                    break;
                case TipoPeriodoData.DataSemestre:
                    // In a DateTime format "0" and "1" are literals, but "/" is the current
                    // culture's date separator. The label therefore matches the Split('/') parsing
                    // only where that separator is "/".
                    label = data.Month < 7 ? data.ToString("01/yyyy") : data.ToString("02/yyyy");
                    break;
                case TipoPeriodoData.DataTrimestre:
                    // The quarter is (Month - 1) / 3 + 1 with integer division. August gives (8 -
                    // 1) / 3 + 1 = 3, so the label is "03/2024".
                    label = data.ToString($"0{ConversorHelper.Int(((data.Month - 1) / 3) + 1)}/yyyy");
                    break;
                case TipoPeriodoData.DataMes:
                    label = data.ToString("MM/yyyy");
                    break;
                case TipoPeriodoData.DataSemana:
                    // valor semana do ano referente a data
                    semanaNoAno = System.Globalization.CultureInfo.CurrentCulture.Calendar.GetWeekOfYear(data, System.Globalization.CalendarWeekRule.FirstDay, System.Globalization.CultureInfo.CurrentCulture.DateTimeFormat.FirstDayOfWeek);
                    // Week numbers below 10 get a leading zero, and the digits are placed in the
                    // format as literals. Week 5 of 2024 yields "05/2024".
                    label = data.ToString(((semanaNoAno < 10) ? "0" : "") + semanaNoAno.ToString() + "/yyyy");

                    break;
                case TipoPeriodoData.DataDia:
                    // Day labels use FormatHelper.Data text, which the DataDia case of
                    // GerarDatasMetasIndicador reads back with the Date extension.
                    label = FormatHelper.Data(data);
                    break;
            }

            return label;
        }
    }
}
