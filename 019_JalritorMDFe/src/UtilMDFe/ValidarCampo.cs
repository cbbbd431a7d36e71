using System;
using System.Globalization;

namespace Jalritor.MDF_e.UtilMDFe
{
    /// <summary>
    /// Formats the values written into the layout tags.
    /// </summary>
    public static class ValidarCampo
    {
        /// <summary>
        /// Writes a value with exactly <paramref name="casasDecimais"/> decimal places (rounded half away
        /// from zero), no thousands separator and <paramref name="separadorDecimal"/> between the parts.
        /// </summary>
        public static string ValidarCampoDecimal(decimal valor, int casasDecimais, char separadorDecimal = '.')
        {
            var texto = Math.Round(valor, casasDecimais, MidpointRounding.AwayFromZero)
                .ToString("F" + casasDecimais, CultureInfo.InvariantCulture);

            return separadorDecimal == '.' ? texto : texto.Replace('.', separadorDecimal);
        }
    }
}
