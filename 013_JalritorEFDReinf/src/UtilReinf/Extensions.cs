namespace Jalritor.EFDReinf.UtilReinf.Extensions
{
    /// <summary>Text helpers of the event classes.</summary>
    public static class StringExtensions
    {
        /// <summary>string.Format over the text, e.g. "{0}-{1}".ToFormat(codigo, descricao).</summary>
        public static string ToFormat(this string formato, params object[] valores)
        {
            return string.Format(formato, valores);
        }
    }
}
