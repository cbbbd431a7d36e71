/*
 * Turns an amount into a zero-padded digit string after rounding it through ValorDecimal and
 * dropping the decimal separators.
 */
using Jalritor.Util;
using System;

namespace Jalritor.DIME.UtilDIME
{
    public static class FormatHelper
    {
        public static string FormataDecimal(decimal valor, int tamanho = 17)
        {
            valor = Evvavex.Util.FormatHelper.ValorDecimal(valor, 2, 2);
            // Removing both comma and period strips the separator under any culture, so 1234.50
            // becomes "00000000000123450". A minus sign stays, and longer results are not cut.
            return valor.ToString().Replace(",", "").Replace(".", "").PadLeft(tamanho, '0');
        }
    }
}
