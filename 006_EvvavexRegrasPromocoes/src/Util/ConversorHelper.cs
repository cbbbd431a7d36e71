/*
 * Counts how many whole units of a chosen interval lie between two dates, taking dateTwo minus
 * dateOne, so a dateTwo earlier than dateOne gives a negative or zero result.
 */
using System;
using System.Globalization;

namespace Evvavex.RegrasPromocoes.Util
{
    public class ConversorHelper
    {
        //Calcula a diferença entre duas datas no intervalo informado
        //Exemplo de Conversor: ConversorHelper.DateDiff(Enumerados.DateInterval.Hour, DateTime.Now.Date, DateTime.Now.Date.AddDays(1)).ToString();
        public static int DateDiff(Enumerados.DateInterval intervalType, DateTime dateOne, DateTime dateTwo)
        {
            // Time-based units cast the fractional total to int, which drops the fraction toward
            // zero, while Month, Quarter and Year compare only calendar fields and ignore days.
            switch (intervalType)
            {
                case Enumerados.DateInterval.WeekOfYear:
                    // Both dates are first moved back to the current culture's first day of the
                    // week, so this counts week starts crossed: with Sunday first, a Saturday to
                    // the next Sunday gives 1.
                    while (dateTwo.DayOfWeek != DateTimeFormatInfo.CurrentInfo.FirstDayOfWeek)
                        dateTwo = dateTwo.AddDays(-1);
                    while (dateOne.DayOfWeek != DateTimeFormatInfo.CurrentInfo.FirstDayOfWeek)
                        dateOne = dateOne.AddDays(-1);
                    TimeSpan tS = dateTwo - dateOne;
                    return (int)(tS.TotalDays / 7);
                case Enumerados.DateInterval.Day:
                case Enumerados.DateInterval.DayOfYear:
                    TimeSpan tsDay = dateTwo - dateOne;
                    return (int)tsDay.TotalDays;
                case Enumerados.DateInterval.Hour:
                    TimeSpan tsHour = dateTwo - dateOne;
                    return (int)tsHour.TotalHours;
                case Enumerados.DateInterval.Minute:
                    TimeSpan tsMinute = dateTwo - dateOne;
                    return (int)tsMinute.TotalMinutes;
                case Enumerados.DateInterval.Month:
                    // Example: 31 January to 1 February of the same year gives 1, though the dates
                    // are only one day apart.
                    return ((dateTwo.Year - dateOne.Year) * 12) + (dateTwo.Month - dateOne.Month);
                case Enumerados.DateInterval.Quarter:
                    // Months 1 to 3 map to quarter 1, 4 to 6 to quarter 2, and so on: month 5
                    // gives ceiling(5/3.0) = 2.
                    int dateOneQuarter = (int)Math.Ceiling(dateOne.Month / 3.0);
                    int dateTwoQuarter = (int)Math.Ceiling(dateTwo.Month / 3.0);
                    return (4 * (dateTwo.Year - dateOne.Year)) + dateTwoQuarter - dateOneQuarter;
                case Enumerados.DateInterval.Second:
                    TimeSpan tsSecond = dateTwo - dateOne;
                    return (int)tsSecond.TotalSeconds;
                // Counts whole seven-day spans without aligning to a week start, so 13 days gives
                // 1.
                case Enumerados.DateInterval.Weekday:
                    TimeSpan tsWeek = dateTwo - dateOne;
                    return (int)(tsWeek.TotalDays / 7);
                // Only the years are compared, so 31 December to 1 January gives 1.
                case Enumerados.DateInterval.Year:
                    return dateTwo.Year - dateOne.Year;
                // Any other enum value returns 0.
                default:
                    return 0;
            }
        }
    }
}
