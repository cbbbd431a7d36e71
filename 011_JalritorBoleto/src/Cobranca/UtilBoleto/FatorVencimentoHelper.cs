/*
 * Counts the days from a fixed base date to the due date, folding large counts back into four
 * digits.
 */
using Evvavex.Util;
using System;

namespace Jalritor.Boleto.Cobranca.UtilBoleto
{
    public static class FatorVencimentoHelper
    {
        public static int Valor(DateTime DataVencimento)
        {
            int num = (DateHelper.DateDiff(
                       DateHelper.DateInterval.Day,
                       ConversorHelper.Date("07/10/1997"),
                       DataVencimento));
            // Counts from 10000 to 18999 drop by 9000, so 10000 becomes 1000.
            if (num > 9999)
                num -= 9000;
            return num;
        }
    }
}
