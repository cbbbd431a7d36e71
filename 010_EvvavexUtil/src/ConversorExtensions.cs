/*
 * Exposes the conversion, formatting and text helpers as extension methods. Each is a one-line
 * pass-through, so empty or unreadable input follows the helper it calls and gives zero, false,
 * empty text or DateTime.MinValue rather than an exception. Several names are aliases for one
 * helper, such as Int, ToInt and ConvertInt. The Coalesce overloads hold the only logic here. Each
 * is paired with an expression twin that LinqKit inlines when a query runs through AsExpandable.
 */
using System;
using System.Linq.Expressions;
using LinqKit;

namespace Evvavex.Util
{
    /// <summary>
    /// The ConversorHelper, FormatHelper and TextoHelper jobs as extension methods, so that
    /// value.Int(), texto.Date() or valor.Valor(2, 2) read like the helpers they call.
    /// </summary>
    public static class ConversorExtensions
    {
        public static string String(this object valor) => ConversorHelper.String(valor);
        /// <summary>
        /// Goes through Long and gives 0 outside the int range, so 3000000000.Int() is 0 rather
        /// than a wrapped value.
        /// </summary>
        public static int Int(this object valor) => ConversorHelper.Int(valor);
        public static long Long(this object valor) => ConversorHelper.Long(valor);
        public static short Short(this object valor) => ConversorHelper.Short(valor);
        public static byte Byte(this object valor) => ConversorHelper.Byte(valor);
        public static decimal Decimal(this object valor) => ConversorHelper.Decimal(valor);
        public static double Double(this object valor) => ConversorHelper.Double(valor);
        /// <summary>
        /// Any text outside the accepted true words, such as "N" or "Não", gives false.
        /// </summary>
        public static bool Bool(this object valor) => ConversorHelper.Bool(valor);
        /// <summary>
        /// Use for dot-decimal text: "1234.56".Decimal_SeparadorPonto() is 1234.56, while
        /// "1234.56".Decimal() reads the dot as a pt-BR group separator and gives 123456.
        /// </summary>
        public static decimal Decimal_SeparadorPonto(this object valor) => ConversorHelper.Decimal_SeparadorPonto(valor);
        public static DateTime Date(this object valor) => ConversorHelper.Date(valor);
        /// <summary>
        /// Gives null for empty or unreadable input, where Date gives DateTime.MinValue.
        /// </summary>
        public static DateTime? DateNull(this object valor) => ConversorHelper.DateNull(valor);
        public static DateTime? Data_Null(this object valor) => ConversorHelper.Data_Null(valor);
        public static bool IsNumeric(this object valor) => ConversorHelper.IsNumeric(valor);
        public static int ToInt(this object valor) => ConversorHelper.Int(valor);
        public static DateTime ToDate(this object valor) => ConversorHelper.Date(valor);
        public static int ConvertInt(this object valor) => ConversorHelper.Int(valor);
        public static decimal ToDecimal(this object valor) => ConversorHelper.Decimal(valor);
        public static bool ToBool(this object valor) => ConversorHelper.Bool(valor);
        public static bool IsNullOrEmpty(this string texto) => string.IsNullOrEmpty(texto);
        public static bool ValidaOperacoesSQL(this string sql, bool palavraInteira = true) => ValidacoesHelper.ValidaOperacoesSQL(sql, palavraInteira);

        public static decimal Round(this decimal valor, int casasDecimais = 2) => ConversorHelper.Round(valor, casasDecimais);
        /// <summary>
        /// A null decimal rounds as 0.
        /// </summary>
        public static decimal Round(this decimal? valor, int casasDecimais = 2) => ConversorHelper.Round(valor.GetValueOrDefault(), casasDecimais);
        /// <summary>
        /// The value is read through ConversorHelper.Decimal first, so the text "4,005" rounds half
        /// away from zero to 4.01.
        /// </summary>
        public static decimal Round(this object valor, int casasDecimais = 2) => ConversorHelper.Round(valor, casasDecimais);

        /// <summary>
        /// A null list gives an empty table that still has the columns, and null property values
        /// are stored as DBNull.
        /// </summary>
        public static System.Data.DataTable ListToDataTable<T>(this System.Collections.Generic.IEnumerable<T> lista) => ConversorHelper.ListToDataTable(lista);

        public static string Valor(this object valor, int casasMinimas = 2, int casasMaximas = 2) => FormatHelper.Valor(valor, casasMinimas, casasMaximas);
        /// <summary>
        /// Rounds half away from zero, then writes fixed decimals with no grouping; separador '\0'
        /// drops the separator, so 12.5 with 2 places gives "1250".
        /// </summary>
        public static string ValorDecimalToString(this decimal valor, int casasDecimais = 2, char separador = ',') => FormatHelper.ValorDecimalToString(valor, casasDecimais, separador);
        /// <summary>
        /// Empty or unreadable input gives "" rather than a formatted MinValue.
        /// </summary>
        public static string Data(this object data, FormatHelper.FormatData formato = FormatHelper.FormatData.DiaMesAno) => FormatHelper.Data(data, formato);
        public static string DataHora(this object data, FormatHelper.FormatHoraMinuto formato = FormatHelper.FormatHoraMinuto.Normal) => FormatHelper.DataHora(data, formato);
        public static string CPF(this string cpf) => FormatHelper.CPF(cpf);
        public static string CNPJ(this string cnpj) => FormatHelper.CNPJ(cnpj);
        /// <summary>
        /// Eleven digits or fewer take the CPF mask, padded on the left with zeros; more digits
        /// than the chosen mask holds come back unchanged.
        /// </summary>
        public static string CNPJ_CPF(this string documento) => FormatHelper.CPF_CNPJ(documento);
        public static string CEP(this string cep) => FormatHelper.CEP(cep);

        public static string Telefone(this string telefone) => FormatHelper.Telefone(telefone);
        /// <summary>
        /// "000" gives "", since every leading zero is removed; null also gives "".
        /// </summary>
        public static string RemoveZerosEsquerda(this string texto) => FormatHelper.RemoveZerosEsquerda(texto);

        /// <summary>
        /// The value or, when null, the type's default or the value given. Called inside Entity
        /// Framework projections: AsExpandable swaps each call for its ?? expression below.
        /// </summary>
        [Expandable(nameof(CoalesceInt))]
        public static int Coalesce(this int? valor) => valor ?? 0;
        [Expandable(nameof(CoalesceIntPadrao))]
        public static int Coalesce(this int? valor, int padrao) => valor ?? padrao;
        [Expandable(nameof(CoalesceBool))]
        public static bool Coalesce(this bool? valor) => valor ?? false;
        [Expandable(nameof(CoalesceBoolPadrao))]
        public static bool Coalesce(this bool? valor, bool padrao) => valor ?? padrao;
        /// <summary>
        /// Each expression must keep the same ?? logic as the Coalesce it stands for, because
        /// expanded queries run this body while in-memory calls run the method's own.
        /// </summary>
        private static Expression<Func<int?, int>> CoalesceInt() => valor => valor ?? 0;
        private static Expression<Func<int?, int, int>> CoalesceIntPadrao() => (valor, padrao) => valor ?? padrao;
        private static Expression<Func<bool?, bool>> CoalesceBool() => valor => valor ?? false;
        private static Expression<Func<bool?, bool, bool>> CoalesceBoolPadrao() => (valor, padrao) => valor ?? padrao;

        public static string SomenteNumeros(this string texto) => TextoHelper.SomenteNumeros(texto);
        public static string RemoveAcentos(this string texto) => TextoHelper.RemoveAcentos(texto);
    }
}
