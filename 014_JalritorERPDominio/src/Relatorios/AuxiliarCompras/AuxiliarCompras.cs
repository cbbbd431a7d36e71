/*
 * Builds pieces of a purchasing report: it expands filter periods into a list of months, renders
 * quantity groupings as small HTML tables, and reads day/month text as dates in the current year.
 * The constructor supplies the database context whose ConfGeral flags steer the rendering.
 * MontaPeriodos fills the shared _periodos list, while MontaPeriodosValores and ValidaDiaMes work
 * only on their arguments and configuration.
 */
using Jalritor.ERP.Dominio.Relatorios.AuxiliarCompras.Entidades;
using Jalritor.ERP.Dominio.Repositorio;
using System;
using System.Collections.Generic;
using System.Data.Entity;
using System.Linq;
using Jalritor.ERP.Dominio;
using Evvavex.Util;

namespace Jalritor.ERP.Dominio.Relatorios.AuxiliarCompras
{
    public partial class AuxiliarCompras
    {
        private DataBaseEntities _db;
        /// <summary>
        /// One entry per calendar month covered by the filter periods, tagged with its period's
        /// SequencialPeriodo; rebuilt from scratch by each MontaPeriodos call.
        /// </summary>
        private List<MV_PeriodosAuxiliarCompras> _periodos;
        /// <summary>
        /// Month labels that mark the average and total entries inside a grouping, matched against
        /// MV_AgrupamentoMeses.Mes.
        /// </summary>
        private const string _MediaMensalNome = "Média";
        private const string _TotalMensalNome = "Total";
        private bool _analizarPorEmpresa;

        public AuxiliarCompras(DataBaseEntities db = null)
        {
            // A supplied context is reused; otherwise a new one is created here.
            if (db != null) _db = db;
            else _db = new DataBaseEntities();
            _analizarPorEmpresa = Evvavex.Util.ConversorHelper.Bool(_db.ConfGeral.AnalizarPorEmpresaAuxiliarCompras);
        }

        private void MontaPeriodos(List<Periodo> filtroPeriodos)
        {
            _periodos = new List<MV_PeriodosAuxiliarCompras>();

            // Ordering by sequence and then start date keeps the generated months grouped by
            // period; overlapping periods each add their own copies of shared months.
            foreach (var per in filtroPeriodos.OrderBy(x => x.SequencialPeriodo).ThenBy(x => x.DataInicial).ToList())
            {
                var data = per.DataInicial;
                // Months are compared as yyyyMM integers, so 15/11/2023 becomes 202311 and the day
                // is ignored.
                var dataEPeriodo = Evvavex.Util.ConversorHelper.Int(data.Year.ToString() + data.Month.ToString("00"));
                var dataEPeriodoFinal = Evvavex.Util.ConversorHelper.Int(per.DataFinal.Year.ToString() + per.DataFinal.Month.ToString("00"));

                // Inclusive month walk: 15/11/2023 to 03/02/2024 yields 2023-11, 2023-12, 2024-01
                // and 2024-02. An end month before the start month adds nothing.
                while (dataEPeriodo <= dataEPeriodoFinal)
                {
                    _periodos.Add(new MV_PeriodosAuxiliarCompras() { Ano = data.Year, Mes = data.Month, Periodo = per.SequencialPeriodo });
                    data = data.AddMonths(1);
                    dataEPeriodo = Evvavex.Util.ConversorHelper.Int(data.Year.ToString() + data.Month.ToString("00"));
                }
            }
        }

        private string MontaPeriodosValores(List<MV_AgrupamentoMeses> agrupamentoPeriodo, bool cabecalho = false)
        {
            var Valor = string.Empty;
            // An empty grouping returns an empty string.
            if (agrupamentoPeriodo.Count > 0)
            {
                // With exactly three entries, any average and total entries are removed from the
                // caller's list itself, so the caller sees the change.
                if (agrupamentoPeriodo.Count() == 3)
                {
                    agrupamentoPeriodo.RemoveAll(x => x.Mes.Equals(_MediaMensalNome));
                    agrupamentoPeriodo.RemoveAll(x => x.Mes.Equals(_TotalMensalNome));
                }

                if (cabecalho)
                {
                    Valor += "<table class=\"Display w-100\">";
                    Valor += "    <tr class=\"text-center\">";
                    // Each month column gets 85px, so the header spans 85 times the entry count,
                    // for example 255px for three months.
                    Valor += "        <td style=\"width:" + (85 * agrupamentoPeriodo.Count).ToString() + "px !important; padding-top: 0px; padding-bottom: 2px;";
                    Valor += "            \" colspan=\"" + agrupamentoPeriodo.Count.ToString() + "\">";
                    Valor += "            <b>" + agrupamentoPeriodo.First().DescricaoPeriodo.ToString() + "</b>";
                    Valor += "        </td>";
                    Valor += "    </tr>";

                    //Período
                    var anoFormatado = string.Join("/", agrupamentoPeriodo.Where(x => x.Ano > 0).Select(x => x.Ano).Distinct().ToList());
                    Valor += "    <tr class=\"text-center\">";
                    Valor += "        <td style=\"width:" + (85 * agrupamentoPeriodo.Count).ToString() + "px !important; padding-top: 4px; padding-bottom: 2px;";
                    Valor += "            \" colspan=\"" + agrupamentoPeriodo.Count.ToString() + "\">";
                    Valor += "            <b>" + anoFormatado + "</b>";
                    Valor += "        </td>";
                    Valor += "    </tr>";

                    // A single column is centred, and several columns are right-aligned to line up
                    // with the value rows.
                    if (agrupamentoPeriodo.Count == 1)
                        Valor += "    <tr class=\"text-center b-0\">";
                    else
                        Valor += "    <tr class=\"text-right b-0\">";

                    for (int dtindex = 0; dtindex < agrupamentoPeriodo.Count; dtindex++)
                    {
                        Valor += "        <td class=\"pb-0\" style=\"padding: 2px; padding-bottom:0px; width: 85px; !important\">";
                        Valor += "            <b>" + agrupamentoPeriodo[dtindex].Mes + "</b>";
                        Valor += "        </td>";
                    }
                    Valor += "    </tr>";

                    Valor += "</table>";
                }
                else
                {
                    Valor += "<table class=\"Display w-100\">";
                    Valor += "  <tr class=\"text-right\">";
                    foreach (var val in agrupamentoPeriodo)
                    {
                        // One cell per entry, in list order, with the total entry in bold.
                        Valor += "       <td class=\"align-middle\" align=\"right\" style=\"border-bottom:0px !important; width: 85px !important; white-space: nowrap; padding-top: 0px; padding-bottom: 4px; " + (val.Mes.Equals(_TotalMensalNome) ? "font-weight: bold;" : "") + "\">";
                        Valor += FormatHelper.Valor(val.Quantidade, 0, 2);
                        Valor += "       </td>";
                    }
                    Valor += "  </tr>";

                    // The packaging row appears only when the configuration flag is set and at
                    // least one entry has a packaging quantity above zero.
                    if (Evvavex.Util.ConversorHelper.Bool(_db.ConfGeral.MostrarQuantidadeEmbalagemAuxiliarCompras) && agrupamentoPeriodo.Sum(x => x.QuantidadeEmbalagem) > 0)
                    {
                        Valor += "  <tr class=\"text-right\">";
                        foreach (var val in agrupamentoPeriodo)
                        {
                            Valor += "       <td class=\"align-middle\" align=\"right\" style=\"border-bottom:0px !important; width: 85px !important; white-space: nowrap; padding-top: 12px; padding-bottom: 0px; " + (val.Mes.Equals(_TotalMensalNome) ? "font-weight: bold;" : "") + "\">";
                            // Cells where the quantity or packaging size is not above zero stay
                            // empty, which also keeps the division from using a zero divisor.
                            if (val.Quantidade > 0 && val.QuantidadeEmbalagem > 0)
                                Valor += FormatHelper.Valor(val.Quantidade / val.QuantidadeEmbalagem, 0, 0) + " <label class='font-11'>" + val.UnidadeEmbalagem + "</label>";

                            Valor += "       </td>";
                        }
                        Valor += "  </tr>";
                    }

                    Valor += "</table>";
                }
            }

            return Valor;
        }

        private bool ValidaDiaMes(string diaMes, ref DateTime data)
        {
            string dia, mes;
            // Four characters are read as ddMM, so 0503 becomes day 05 and month 03.
            if (diaMes.Length == 4)
            {
                dia = diaMes.Substring(0, 2);
                mes = diaMes.Substring(2, 2);
            }
            else if (diaMes.Length >= 4 && diaMes.Length <= 5)
            {
                // A five-character value skips its third character as a separator, so 25/12 gives
                // day 25 and month 12.
                dia = diaMes.Substring(0, 2);
                mes = diaMes.Substring(3, 2);
            }
            else
                return false;

            // The current year is added, and TryParse reads the text with the current culture's
            // date order.
            var dataText = dia + "/" + mes + "/" + DateTime.Today.Year.ToString();
            // On failure TryParse resets data to DateTime.MinValue, but on a length mismatch data
            // keeps its incoming value.
            if (DateTime.TryParse(dataText, out data))
                return true;
            else
                return false;
        }
    }
}
