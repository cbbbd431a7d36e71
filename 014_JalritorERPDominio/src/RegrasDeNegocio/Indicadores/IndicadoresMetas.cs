using System;
using System.Collections.Generic;
using System.Linq;
using Jalritor.ERP.Dominio.RegrasDeNegocio.DTOs;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Indicadores.Entidades;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Evvavex.Util;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Indicadores
{
    public partial class Indicadores
    {
        /// <summary>
        /// The custom filters of the dashboard being drawn, in their order.
        /// </summary>
        private List<TAB_FiltrosParametrosPersonalizados> RetornaFiltrosParametros()
        {
            return _db.TAB_FiltrosParametrosPersonalizados
                .Where(x => x.CodIndicadoresNewDashboards == _parametros.CodIndicadoresNewDashboards && x.Origem == OrigemFiltrosParametros.IndicadoresDashboards)
                .OrderBy(x => x.Ordem)
                .ToList();
        }

        /// <summary>
        /// The groupings 1 to 6 of invoices, orders and cash movements are the date ones (year,
        /// half, quarter, month, week, day).
        /// </summary>
        private bool VerificaAgrupamentoDeData(FonteDados fonteDados, int agrupamento)
        {
            switch (fonteDados)
            {
                case FonteDados.NotasValor:
                case FonteDados.NotasQuantidade:
                case FonteDados.PedidosValor:
                case FonteDados.PedidosQuantidade:
                case FonteDados.FinanceiroMovimentacaoRegimeCaixa:
                    return agrupamento >= (int)TipoPeriodoData.DataAno && agrupamento <= (int)TipoPeriodoData.DataDia;
                default:
                    return false;
            }
        }

        /// <summary>
        /// The period a date grouping splits by; the date groupings share the numbers of
        /// TipoPeriodoData. Any other grouping has none (0).
        /// </summary>
        public TipoPeriodoData VerificaTipoDoAgrupamentoDeData(FonteDados fonteDados, int agrupamento)
        {
            return VerificaAgrupamentoDeData(fonteDados, agrupamento) ? (TipoPeriodoData)agrupamento : default(TipoPeriodoData);
        }

        /// <summary>
        /// The goals of the indicator's goal repository that fall inside the indicator's dates. For a
        /// date grouping each goal is labelled by the period of its start date; otherwise only the goals
        /// of the indicator's grouping count, labelled by their grouping code.
        /// </summary>
        private List<MetaValores> RetornaMetasIndicador(TAB_IndicadoresNew indicador, MV_Datas datasFiltro, TipoPeriodoData tipoPeriodo)
        {
            if (indicador.CodIndicadoresNewRepositorioMetas.GetValueOrDefault() <= 0)
                return new List<MetaValores>();

            var codRepositorio = indicador.CodIndicadoresNewRepositorioMetas.Value;
            var porData = VerificaAgrupamentoDeData(indicador.FonteDados, indicador.Agrupamento);

            var valores = from v in _db.TAB_IndicadoresNewRepositorioMetasValores
                          where v.CodIndicadoresNewRepositorioMetas == codRepositorio
                             && v.DataInicial >= datasFiltro.DataInicial && v.DataFinal <= datasFiltro.DataFinal
                          select v;

            if (!porData)
                valores = from v in valores
                          join a in _db.TAB_IndicadoresNewRepositorioMetasAgrupamentos on v.CodIndicadoresNewRepositorioMetasAgrupamentos equals a.Cod
                          where a.TipoAgrupamento == indicador.Agrupamento
                          select v;

            return valores.ToList().Select(v => new MetaValores
            {
                Agrupamento = porData ? RotuloDoPeriodo(v.DataInicial.GetValueOrDefault(), tipoPeriodo) : v.CodAgrupamento,
                Valor = v.ValorMeta.GetValueOrDefault(),
                DataInicial = v.DataInicial.GetValueOrDefault(),
                DataFinal = v.DataFinal.GetValueOrDefault()
            }).ToList();
        }

        /// <summary>
        /// The text shown for a goal that no data row names: the description the goal repository keeps
        /// for that grouping code, or the code itself (a period label for date groupings).
        /// </summary>
        private string RetornaDescricaoMeta(string codAgrupamento, int agrupamento, FonteDados fonteDados)
        {
            if (VerificaAgrupamentoDeData(fonteDados, agrupamento))
                return codAgrupamento;

            var descricao = (from v in _db.TAB_IndicadoresNewRepositorioMetasValores
                             join a in _db.TAB_IndicadoresNewRepositorioMetasAgrupamentos on v.CodIndicadoresNewRepositorioMetasAgrupamentos equals a.Cod
                             where a.TipoAgrupamento == agrupamento && v.CodAgrupamento == codAgrupamento
                             select v.DescricaoAgrupamento).FirstOrDefault();

            return string.IsNullOrWhiteSpace(descricao) ? codAgrupamento : descricao;
        }

        /// <summary>
        /// The period label of a date, in the shapes the chart orders by: "yyyy", "0N/yyyy" for half
        /// and quarter, "MM/yyyy", "WW/yyyy" and "dd/MM/yyyy"; the SQL of the sources writes the same.
        /// </summary>
        private static string RotuloDoPeriodo(DateTime data, TipoPeriodoData tipoPeriodoData)
        {
            switch (tipoPeriodoData)
            {
                case TipoPeriodoData.DataAno:
                    return data.Year.ToString();
                case TipoPeriodoData.DataSemestre:
                    return (data.Month < 7 ? "01/" : "02/") + data.Year;
                case TipoPeriodoData.DataTrimestre:
                    return "0" + (((data.Month - 1) / 3) + 1) + "/" + data.Year;
                case TipoPeriodoData.DataMes:
                    return data.Month.ToString("00") + "/" + data.Year;
                case TipoPeriodoData.DataSemana:
                    var semana = System.Globalization.CultureInfo.InvariantCulture.Calendar.GetWeekOfYear(data, System.Globalization.CalendarWeekRule.FirstDay, DayOfWeek.Sunday);
                    return semana.ToString("00") + "/" + data.Year;
                default:
                    return data.ToString("dd/MM/yyyy");
            }
        }
    }
}
