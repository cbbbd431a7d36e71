using System;
using System.Collections;
using System.Collections.Generic;
using System.Globalization;
using System.Linq;

namespace Evvavex.Util
{
    public static class DateHelper
    {
        public enum DateInterval
        {
            Second,
            Minute,
            Hour,
            Day,
            DIAS = Day,
            Week,
            Month,
            Quarter,
            Year
        }

        /// <summary>
        /// Steps between the dates of GeraIntervaloDatasLista: a day (Dia, Dias, Diario) or a
        /// month (Mensal).
        /// </summary>
        public enum TipoDeIntervaloData
        {
            Dia,
            Dias = Dia,
            Diario = Dia,
            Mensal
        }

        private static readonly string[] NomesMeses = { "Janeiro", "Fevereiro", "Março", "Abril", "Maio", "Junho", "Julho", "Agosto", "Setembro", "Outubro", "Novembro", "Dezembro" };

        public static DateTime PrimeiroDiaMes(DateTime data)
        {
            return new DateTime(data.Year, data.Month, 1);
        }

        public static DateTime UltimoDiaMes(DateTime data)
        {
            return new DateTime(data.Year, data.Month, DateTime.DaysInMonth(data.Year, data.Month));
        }

        /// <summary>
        /// The month's name in Portuguese, or its first three letters when abreviado: (3, true)
        /// gives "Mar". A number outside 1 to 12 gives "".
        /// </summary>
        public static string ObterNomeMes(int mes, bool abreviado = false)
        {
            if (mes < 1 || mes > 12)
                return string.Empty;
            return abreviado ? NomesMeses[mes - 1].Substring(0, 3) : NomesMeses[mes - 1];
        }

        /// <summary>
        /// "5 de março de 2024".
        /// </summary>
        public static string ObterDataPorExtenso(DateTime data)
        {
            return string.Format("{0} de {1} de {2}", data.Day, ObterNomeMes(data.Month).ToLower(ConversorHelper.CulturaBrasil), data.Year);
        }

        /// <summary>
        /// Whole intervals from dataInicial to dataFinal, as ConversorHelper.DateDiff counts them.
        /// </summary>
        public static int DateDiff(DateInterval intervalo, DateTime dataInicial, DateTime dataFinal)
        {
            return ConversorHelper.DateDiff(intervalo, dataInicial, dataFinal);
        }

        private static bool DiaUtil(DateTime data, bool sabadoNaoUtil)
        {
            return data.DayOfWeek != DayOfWeek.Sunday && !(sabadoNaoUtil && data.DayOfWeek == DayOfWeek.Saturday);
        }

        /// <summary>
        /// Turns business days into calendar days: the calendar days from data until diasUteis
        /// business days have passed, going back in time when retroativo. With 0 business days it
        /// gives the days to the next business day (0 when data is one), which is how a due date on
        /// a weekend is moved. Sunday is never a business day; Saturday is not when sabadoNaoUtil.
        /// For example from Friday, 1 business day is 3 calendar days, and Saturday with 0 gives 2.
        /// </summary>
        public static int DiasCorridos(DateTime data, int diasUteis = 0, bool sabadoNaoUtil = true, bool retroativo = false)
        {
            int passo = retroativo ? -1 : 1;
            DateTime dia = data.Date;
            int corridos = 0;

            for (int uteis = 0; uteis < diasUteis;)
            {
                dia = dia.AddDays(passo);
                corridos++;
                if (DiaUtil(dia, sabadoNaoUtil))
                    uteis++;
            }

            while (!DiaUtil(dia, sabadoNaoUtil))
            {
                dia = dia.AddDays(passo);
                corridos++;
            }

            return corridos;
        }

        /// <summary>
        /// Every date from dataInicial to dataFinal, both included: each day, or for Mensal the
        /// first day of each month.
        /// </summary>
        public static List<DateTime> GeraIntervaloDatasLista(TipoDeIntervaloData tipo, DateTime dataInicial, DateTime dataFinal)
        {
            var datas = new List<DateTime>();
            if (tipo == TipoDeIntervaloData.Mensal)
            {
                for (DateTime mes = PrimeiroDiaMes(dataInicial); mes <= dataFinal.Date; mes = mes.AddMonths(1))
                    datas.Add(mes);
            }
            else
            {
                for (DateTime dia = dataInicial.Date; dia <= dataFinal.Date; dia = dia.AddDays(1))
                    datas.Add(dia);
            }
            return datas;
        }

        public static ArrayList GeraIntervaloDatasArray(TipoDeIntervaloData tipo, DateTime dataInicial, DateTime dataFinal)
        {
            return new ArrayList(GeraIntervaloDatasLista(tipo, dataInicial, dataFinal));
        }

        /// <summary>
        /// The Monday (or, with fimDaSemana, the Sunday) of ISO week semana of the year.
        /// </summary>
        public static DateTime RetornaDataPelaSemana(int ano, int semana, bool fimDaSemana)
        {
            // 4 January is always in ISO week 1.
            DateTime quatroJaneiro = new DateTime(ano, 1, 4);
            int diaSemana = ((int)quatroJaneiro.DayOfWeek + 6) % 7;
            DateTime segunda = quatroJaneiro.AddDays(-diaSemana).AddDays((semana - 1) * 7);
            return fimDaSemana ? segunda.AddDays(6) : segunda;
        }
    }
}
