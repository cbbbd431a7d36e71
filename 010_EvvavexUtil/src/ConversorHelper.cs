using System;
using System.Collections.Generic;
using System.Data;
using System.Globalization;
using System.Linq;
using System.Reflection;
using System.Text;

namespace Evvavex.Util
{
    /// <summary>
    /// Converts loosely typed values (text from screens, files, DataRows, APIs) into the types the
    /// program works with. A value that is null, DBNull, empty or unreadable gives the type's
    /// neutral value (0, false, "", DateTime.MinValue) instead of an error. Text is read the
    /// Brazilian way (pt-BR): "1.234,56" is 1234.56 and dates are dd/MM/yyyy.
    /// </summary>
    public abstract class ConversorHelper
    {
        public static readonly CultureInfo CulturaBrasil = new CultureInfo("pt-BR");

        private static bool Vazio(object valor)
        {
            return valor == null || valor is DBNull || (valor is string s && string.IsNullOrWhiteSpace(s));
        }

        private static bool Numerico(object valor)
        {
            return valor is decimal || valor is double || valor is float || valor is int || valor is long || valor is short
                || valor is byte || valor is sbyte || valor is uint || valor is ulong || valor is ushort || valor is Enum;
        }

        public static string String(object valor)
        {
            if (valor == null || valor is DBNull)
                return string.Empty;
            return valor.ToString();
        }

        public static decimal Decimal(object valor)
        {
            if (Vazio(valor))
                return 0;
            if (valor is bool b)
                return b ? 1 : 0;
            if (valor is Enum)
                return Convert.ToInt64(valor);
            if (Numerico(valor))
            {
                try { return Convert.ToDecimal(valor); }
                catch (OverflowException) { return 0; }
            }

            decimal retorno;
            return decimal.TryParse(valor.ToString().Trim(), NumberStyles.Any, CulturaBrasil, out retorno) ? retorno : 0;
        }

        /// <summary>
        /// Reads text whose decimal separator is a dot, as APIs send it: "1234.56" is 1234.56.
        /// </summary>
        public static decimal Decimal_SeparadorPonto(object valor)
        {
            if (Vazio(valor))
                return 0;
            if (Numerico(valor))
                return Decimal(valor);

            decimal retorno;
            return decimal.TryParse(valor.ToString().Trim(), NumberStyles.Float, CultureInfo.InvariantCulture, out retorno) ? retorno : 0;
        }

        /// <summary>
        /// Rounds to two places by the ABNT NBR 5891 rule: an exact half goes to the even digit,
        /// so 2.345 gives 2.34 and 2.355 gives 2.36.
        /// </summary>
        public static decimal DecimalABNT(object valor)
        {
            return Math.Round(Decimal(valor), 2, MidpointRounding.ToEven);
        }

        public static double Double(object valor)
        {
            return (double)Decimal(valor);
        }

        public static long Long(object valor)
        {
            if (Vazio(valor))
                return 0;
            if (valor is Enum)
                return Convert.ToInt64(valor);

            long retorno;
            if (!Numerico(valor) && long.TryParse(valor.ToString().Trim(), NumberStyles.Integer, CulturaBrasil, out retorno))
                return retorno;
            try { return Convert.ToInt64(Decimal(valor)); }
            catch (OverflowException) { return 0; }
        }

        public static int Int(object valor)
        {
            long retorno = Long(valor);
            return retorno > int.MaxValue || retorno < int.MinValue ? 0 : (int)retorno;
        }

        public static short Short(object valor)
        {
            long retorno = Long(valor);
            return retorno > short.MaxValue || retorno < short.MinValue ? (short)0 : (short)retorno;
        }

        public static byte Byte(object valor)
        {
            long retorno = Long(valor);
            return retorno > byte.MaxValue || retorno < byte.MinValue ? (byte)0 : (byte)retorno;
        }

        /// <summary>
        /// True for a true bool, a non-zero number and the texts "true", "1", "S", "Sim", "T",
        /// "Y" and "Yes" (any case).
        /// </summary>
        public static bool Bool(object valor)
        {
            if (Vazio(valor))
                return false;
            if (valor is bool b)
                return b;
            if (Numerico(valor))
                return Decimal(valor) != 0;

            switch (valor.ToString().Trim().ToUpperInvariant())
            {
                case "TRUE":
                case "1":
                case "S":
                case "SIM":
                case "T":
                case "Y":
                case "YES":
                    return true;
                default:
                    return false;
            }
        }

        /// <summary>
        /// Rounds half away from zero: 4.005 gives 4.01.
        /// </summary>
        public static decimal Round(decimal valor, int casasDecimais = 2)
        {
            return Math.Round(valor, casasDecimais, MidpointRounding.AwayFromZero);
        }

        public static decimal Round(object valor, int casasDecimais = 2)
        {
            return Round(Decimal(valor), casasDecimais);
        }

        public static decimal Absoluto(object valor)
        {
            return Math.Abs(Decimal(valor));
        }

        private static readonly string[] FormatosData =
        {
            "dd/MM/yyyy HH:mm:ss", "dd/MM/yyyy HH:mm", "dd/MM/yyyy", "d/M/yyyy H:mm:ss", "d/M/yyyy", "dd/MM/yy",
            "yyyy-MM-ddTHH:mm:ss", "yyyy-MM-dd HH:mm:ss", "yyyy-MM-dd", "yyyyMMddHHmmss", "yyyyMMdd", "ddMMyyyy", "dd.MM.yyyy"
        };

        /// <summary>
        /// Today's date and time.
        /// </summary>
        public static DateTime Date()
        {
            return DateTime.Now;
        }

        /// <summary>
        /// Reads a date: a DateTime as it is, text as dd/MM/yyyy (with or without time), ISO
        /// yyyy-MM-dd(THH:mm:ss, with or without zone) or yyyyMMdd. Anything else gives
        /// DateTime.MinValue.
        /// </summary>
        public static DateTime Date(object valor)
        {
            return DateNull(valor) ?? DateTime.MinValue;
        }

        public static DateTime Date(object valor, string formato)
        {
            DateTime retorno;
            if (Vazio(valor))
                return DateTime.MinValue;
            if (valor is DateTime data)
                return data;
            return DateTime.TryParseExact(valor.ToString().Trim(), formato, CulturaBrasil, DateTimeStyles.None, out retorno) ? retorno : Date(valor);
        }

        public static DateTime? DateNull(object valor)
        {
            if (Vazio(valor))
                return null;
            if (valor is DateTime data)
                return data;
            if (valor is DateTimeOffset dataOffset)
                return dataOffset.DateTime;

            string texto = valor.ToString().Trim();
            DateTime retorno;
            if (DateTime.TryParseExact(texto, FormatosData, CulturaBrasil, DateTimeStyles.None, out retorno))
                return retorno;
            if (texto.Contains("-") && texto.IndexOf('-') == 4 &&
                DateTime.TryParse(texto, CultureInfo.InvariantCulture, DateTimeStyles.RoundtripKind, out retorno))
                return retorno.Kind == DateTimeKind.Utc ? retorno.ToLocalTime() : retorno;
            if (DateTime.TryParse(texto, CulturaBrasil, DateTimeStyles.None, out retorno))
                return retorno;
            return null;
        }

        /// <summary>
        /// The same as Date: a date read from a DateTime or text, DateTime.MinValue when unreadable.
        /// </summary>
        public static DateTime Data(object valor)
        {
            return Date(valor);
        }

        public static DateTime? Data_Null(object valor)
        {
            return DateNull(valor);
        }

        /// <summary>
        /// Whole intervals from dataInicial to dataFinal, truncated toward zero and negative when
        /// dataFinal comes first. The interval is any enum whose member names the unit: Day
        /// (DIAS, DayOfYear), Hour, Minute, Second, Month, Quarter, Year, Weekday or Week (whole
        /// 7-day spans) and WeekOfYear (weeks between the first days of the two weeks under the
        /// current culture). Month, Quarter and Year count calendar boundaries: 31 Dec to 1 Jan is
        /// one month. An unknown unit gives 0.
        /// </summary>
        public static int DateDiff(Enum intervalo, DateTime dataInicial, DateTime dataFinal)
        {
            TimeSpan diferenca = dataFinal - dataInicial;
            switch (intervalo == null ? string.Empty : intervalo.ToString().ToUpperInvariant())
            {
                case "WEEKOFYEAR":
                    while (dataFinal.DayOfWeek != DateTimeFormatInfo.CurrentInfo.FirstDayOfWeek)
                        dataFinal = dataFinal.AddDays(-1);
                    while (dataInicial.DayOfWeek != DateTimeFormatInfo.CurrentInfo.FirstDayOfWeek)
                        dataInicial = dataInicial.AddDays(-1);
                    return (int)((dataFinal - dataInicial).TotalDays / 7);
                case "DAY":
                case "DIAS":
                case "DAYOFYEAR":
                    return (int)diferenca.TotalDays;
                case "HOUR":
                    return (int)diferenca.TotalHours;
                case "MINUTE":
                    return (int)diferenca.TotalMinutes;
                case "SECOND":
                    return (int)diferenca.TotalSeconds;
                case "MONTH":
                    return (dataFinal.Year - dataInicial.Year) * 12 + dataFinal.Month - dataInicial.Month;
                case "QUARTER":
                    return 4 * (dataFinal.Year - dataInicial.Year) + (int)Math.Ceiling(dataFinal.Month / 3.0) - (int)Math.Ceiling(dataInicial.Month / 3.0);
                case "WEEKDAY":
                case "WEEK":
                    return (int)(diferenca.TotalDays / 7);
                case "YEAR":
                    return dataFinal.Year - dataInicial.Year;
                default:
                    return 0;
            }
        }

        /// <summary>
        /// Reads a number the schema classes hold as text with a dot ("1234.56"); the same as
        /// Decimal_SeparadorPonto.
        /// </summary>
        public static decimal ValidarCampoString(object valor)
        {
            return Decimal_SeparadorPonto(valor);
        }

        /// <summary>
        /// A number for a text field: fixed decimals, no group separator and the separator given,
        /// so (1500, 2, ',') gives "1500,00".
        /// </summary>
        public static string ValidarCampoDecimal(object valor, int casasDecimais, char separador)
        {
            return FormatHelper.ValorDecimalToString(valor, casasDecimais, separador);
        }

        public static string Base64(string texto, Encoding encoding)
        {
            return Convert.ToBase64String((encoding ?? Encoding.UTF8).GetBytes(texto ?? string.Empty));
        }

        /// <summary>
        /// True when the value is a number written the Brazilian way ("123", "-1,5", "1.234,56").
        /// </summary>
        public static bool IsNumeric(object valor)
        {
            if (Vazio(valor))
                return false;
            if (Numerico(valor))
                return true;
            decimal retorno;
            return decimal.TryParse(valor.ToString().Trim(), NumberStyles.Number, CulturaBrasil, out retorno);
        }

        public static string SomenteNumeros(object valor)
        {
            return TextoHelper.SomenteNumeros(String(valor));
        }

        public static byte[] StringToByteArray(string texto, Encoding encoding)
        {
            return (encoding ?? Encoding.UTF8).GetBytes(texto ?? string.Empty);
        }

        /// <summary>
        /// Writes a value out in Portuguese words. As money (moeda true) it names reais and
        /// centavos: 1250.5 gives "mil, duzentos e cinquenta reais e cinquenta centavos". Otherwise
        /// the whole part is written and a fraction follows as "vírgula" and its digits as a number.
        /// </summary>
        public static string ValorExtenso(decimal valor, bool moeda = false)
        {
            valor = Math.Abs(Math.Round(valor, 2, MidpointRounding.AwayFromZero));
            long inteiro = (long)Math.Truncate(valor);
            int centavos = (int)((valor - inteiro) * 100);

            if (!moeda)
            {
                string texto = NumeroExtenso(inteiro);
                if (centavos > 0)
                    texto += " vírgula " + NumeroExtenso(centavos % 10 == 0 ? centavos / 10 : centavos);
                return texto;
            }

            var partes = new List<string>();
            if (inteiro > 0)
            {
                // "um milhão de reais": round millions take "de".
                bool milhaoRedondo = inteiro >= 1000000 && inteiro % 1000000 == 0;
                partes.Add(NumeroExtenso(inteiro) + (milhaoRedondo ? " de" : string.Empty) + (inteiro == 1 ? " real" : " reais"));
            }
            if (centavos > 0)
                partes.Add(NumeroExtenso(centavos) + (centavos == 1 ? " centavo" : " centavos"));
            return partes.Count == 0 ? "zero reais" : string.Join(" e ", partes);
        }

        private static readonly string[] Unidades = { "zero", "um", "dois", "três", "quatro", "cinco", "seis", "sete", "oito", "nove", "dez",
            "onze", "doze", "treze", "quatorze", "quinze", "dezesseis", "dezessete", "dezoito", "dezenove" };
        private static readonly string[] Dezenas = { "", "", "vinte", "trinta", "quarenta", "cinquenta", "sessenta", "setenta", "oitenta", "noventa" };
        private static readonly string[] Centenas = { "", "cento", "duzentos", "trezentos", "quatrocentos", "quinhentos", "seiscentos", "setecentos", "oitocentos", "novecentos" };

        private static string CentenaExtenso(int numero)
        {
            if (numero == 100)
                return "cem";
            var partes = new List<string>();
            if (numero >= 100)
                partes.Add(Centenas[numero / 100]);
            int resto = numero % 100;
            if (resto >= 20)
            {
                partes.Add(Dezenas[resto / 10]);
                if (resto % 10 > 0)
                    partes.Add(Unidades[resto % 10]);
            }
            else if (resto > 0)
                partes.Add(Unidades[resto]);
            return string.Join(" e ", partes);
        }

        private static string NumeroExtenso(long numero)
        {
            if (numero == 0)
                return "zero";

            string[] singular = { "", "mil", "milhão", "bilhão", "trilhão" };
            string[] plural = { "", "mil", "milhões", "bilhões", "trilhões" };
            var grupos = new List<int>();
            while (numero > 0)
            {
                grupos.Add((int)(numero % 1000));
                numero /= 1000;
            }

            var partes = new List<string>();
            for (int i = grupos.Count - 1; i >= 0; i--)
            {
                int grupo = grupos[i];
                if (grupo == 0)
                    continue;
                string texto = i == 1 && grupo == 1 ? "mil" : CentenaExtenso(grupo) + (i > 0 ? " " + (grupo == 1 ? singular[i] : plural[i]) : string.Empty);
                partes.Add(texto);
            }

            // The last group is joined by "e" when it is below 100 or a round hundred
            // ("mil e cem", "dois mil e cinco"); the others by commas.
            if (partes.Count > 1 && grupos[0] > 0 && (grupos[0] < 100 || grupos[0] % 100 == 0))
                return string.Join(", ", partes.Take(partes.Count - 1)) + " e " + partes.Last();
            return string.Join(", ", partes);
        }

        public static DataTable ListToDataTable<T>(IEnumerable<T> lista)
        {
            var dataTable = new DataTable(typeof(T).Name);
            PropertyInfo[] propriedades = typeof(T).GetProperties(BindingFlags.Public | BindingFlags.Instance).Where(p => p.CanRead && p.GetIndexParameters().Length == 0).ToArray();
            foreach (var propriedade in propriedades)
                dataTable.Columns.Add(propriedade.Name, Nullable.GetUnderlyingType(propriedade.PropertyType) ?? propriedade.PropertyType);

            if (lista != null)
            {
                foreach (var item in lista)
                {
                    var valores = new object[propriedades.Length];
                    for (int i = 0; i < propriedades.Length; i++)
                        valores[i] = propriedades[i].GetValue(item, null) ?? DBNull.Value;
                    dataTable.Rows.Add(valores);
                }
            }
            return dataTable;
        }

        /// <summary>
        /// Fills a new T per row, matching columns to writable properties by name (any case).
        /// Values are converted to the property's type; DBNull leaves the property as it is.
        /// </summary>
        public static List<T> DataTableToList<T>(DataTable dataTable) where T : new()
        {
            var lista = new List<T>();
            if (dataTable == null)
                return lista;

            var propriedades = typeof(T).GetProperties(BindingFlags.Public | BindingFlags.Instance).Where(p => p.CanWrite)
                .Where(p => dataTable.Columns.Contains(p.Name)).ToList();
            foreach (DataRow row in dataTable.Rows)
            {
                var item = new T();
                foreach (var propriedade in propriedades)
                {
                    object valor = row[propriedade.Name];
                    if (valor is DBNull)
                        continue;
                    propriedade.SetValue(item, ConverterPara(valor, propriedade.PropertyType), null);
                }
                lista.Add(item);
            }
            return lista;
        }

        private static object ConverterPara(object valor, Type tipo)
        {
            Type tipoBase = Nullable.GetUnderlyingType(tipo) ?? tipo;
            if (tipoBase.IsInstanceOfType(valor))
                return valor;
            if (tipoBase == typeof(string)) return String(valor);
            if (tipoBase == typeof(int)) return Int(valor);
            if (tipoBase == typeof(long)) return Long(valor);
            if (tipoBase == typeof(short)) return Short(valor);
            if (tipoBase == typeof(byte)) return Byte(valor);
            if (tipoBase == typeof(decimal)) return Decimal(valor);
            if (tipoBase == typeof(double)) return Double(valor);
            if (tipoBase == typeof(float)) return (float)Double(valor);
            if (tipoBase == typeof(bool)) return Bool(valor);
            if (tipoBase == typeof(DateTime)) return Date(valor);
            if (tipoBase.IsEnum) return Enum.ToObject(tipoBase, Long(valor));
            return Convert.ChangeType(valor, tipoBase, CulturaBrasil);
        }
    }
}
