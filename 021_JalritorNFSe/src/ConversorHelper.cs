using System;
using System.Globalization;

namespace Jalritor.NFS_e
{
    public abstract class ConversorHelper : Evvavex.Util.ConversorHelper
    {
        /// <summary>
        /// Converte string para decimal, caso o valor seja null ou 0 retorna 0
        /// </summary>
        /// <param name="Valor">Texto que será convertido</param>
        /// <returns>Retorna o texto convertido para decimal</returns>
        public static decimal RetornaZero(object Valor)
        {
            try
            {
                if (Valor == null) return decimal.Zero;
                // Parsing uses the current culture, so "1.5" and "1,5" may give different results
                // depending on the machine.
                if (RetornaDecimal(Valor.ToString()) == decimal.Zero || Valor.ToString().ToUpper() == "NULL") return decimal.Zero;
                return RetornaDecimal(Valor.ToString());
            }
            catch (Exception)
            {
                return decimal.Zero;
            }
        }

        /// <summary>
        /// Retorna o valor como texto, caso o valor seja null ou 0 retorna vazio;
        /// </summary>
        /// <param name="Valor">Valor que será convertido</param>
        /// <returns>Retorna o valor como texto</returns>
        public static string RetornaBranco(object Valor)
        {
            try
            {
                if (Valor == null) return "";
                // A non-zero value comes back as its original text, not reformatted, so "010"
                // stays "010".
                if (RetornaDecimal(Valor.ToString()) == decimal.Zero || Valor.ToString().ToUpper() == "NULL") return "";
                return Valor.ToString();
            }
            catch (Exception)
            {
                return "";
            }
        }

        public static bool RetornaBool(string Valor)
        {
            bool resultado = false;
            return bool.TryParse(Valor, out resultado) ? resultado : false;
        }

        public static int RetornaInt(string Valor)
        {
            int resultado = 0;
            return int.TryParse(Valor, out resultado) ? resultado : 0;
        }

        public static decimal RetornaDecimal(string Valor)
        {
            decimal resultado = 0;
            return decimal.TryParse(Valor, out resultado) ? resultado : decimal.Zero;
        }

        /// <summary>
        /// Função projetada para retornar valores decimais de neutros, ou seja será RETORNADO .(ponto) como separador de decimal forçadamente e depois da primeira falha
        /// o separador será forçadamente virgula. Se os dois retornam falhas, então irá retornar o valor neutro 0.00
        /// </summary>
        /// <param name="valor">Valor que iremos transformar em decimal independente dos separadores de decimal ser: .(ponto) ou ,(VIRGUAL)</param>
        /// <returns>Valores em decimal(significativo) forçado independente do separador de decimal estar: .(ponto) ou ,(virgula</returns>
        /// <seealso cref="NumberFormatInfo"/>
        /// <seealso cref="Decimal.TryParse(string, NumberStyles, IFormatProvider, out decimal)"/>
        public static decimal RetornaValorDecimal(string valor)
        {
            decimal resultado = 0;
            NumberFormatInfo numf = new NumberFormatInfo();
            numf.NumberDecimalSeparator = ".";
            // NumberStyles.Float allows no group separator, so "1,5" fails here and is read as 1.5
            // by the comma attempt.
            decimal.TryParse(valor, System.Globalization.NumberStyles.Float, numf, out resultado);
            // A real zero such as "0.00" also lands here and gets a second parse; the result is
            // still zero.
            if (resultado.Equals(decimal.Zero))
            {
                numf.NumberDecimalSeparator = ",";
                decimal.TryParse(valor, System.Globalization.NumberStyles.Float, numf, out resultado);
            }
            return resultado;
        }

        public static DateTime? RetornaDataHora(string Valor)
        {
            DateTime? b = null;
            DateTime _data = new DateTime();
            bool result = DateTime.TryParse(Valor, out _data);
            if (result)
                b = _data;
            return b;
        }

        public static string FormataData(string Data)
        {
            DateTime? data = RetornaDataHora(Data);
            // A date that cannot be parsed gives a null value, which formats as an empty string.
            return System.String.Format("{0:dd/MM/yyyy}", data);
        }

        public static string FormataValor(string valor, int CasasDecimais = 2)
        {
            // Convert.ToDecimal throws on null-free text that is not a number, and the output
            // includes the culture's group separators.
            return System.String.Format("{0:N" + CasasDecimais.ToString() + "}", Convert.ToDecimal(valor));
        }

        public static decimal FormataValor(decimal valor, int CasasDecimais = 2)
        {
            // Rounds by formatting and parsing back in the current culture: with two places,
            // 1234.567 becomes "1,234.57" and then 1234.57.
            return RetornaDecimal(System.String.Format("{0:N" + CasasDecimais.ToString() + "}", valor));
        }

        public static string FormataMoeda(string valor)
        {
            return System.String.Format("{0:c}", Convert.ToDecimal(valor));
        }
    }
}
