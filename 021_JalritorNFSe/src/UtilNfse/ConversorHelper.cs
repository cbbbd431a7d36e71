/*
 * Parses a decimal string that may use either '.' or ',' as the decimal separator, and returns 0
 * when neither form parses.
 */
namespace Jalritor.NFS_e.UtilNfse
{
    public abstract class ConversorHelper
    {
        public static decimal RetornaValorDecimal(string valor)
        {
            decimal vlCalculo;
            vlCalculo = 0;
            System.Globalization.NumberFormatInfo format = new System.Globalization.NumberFormatInfo();

            format.NumberDecimalSeparator = ".";
            decimal.TryParse(valor, System.Globalization.NumberStyles.Float, format, out vlCalculo);
            // A zero result triggers the comma attempt: "12,5" fails with '.' because Float styles
            // disallow group separators, then parses as 12.5 here.
            if (vlCalculo == 0)
            {
                format.NumberDecimalSeparator = ",";
                decimal.TryParse(valor, System.Globalization.NumberStyles.Float, format, out vlCalculo);
            }
            return (vlCalculo);
        }
    }
}
