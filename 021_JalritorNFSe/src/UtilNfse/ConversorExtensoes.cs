namespace Jalritor.NFS_e.UtilNfse
{
    /// <summary>
    /// ConversorHelper's reading of a value written with '.' or ',' as decimal separator, called on
    /// the text itself.
    /// </summary>
    internal static class ConversorExtensoes
    {
        internal static decimal RetornaValorDecimal(this string valor)
        {
            return ConversorHelper.RetornaValorDecimal(valor);
        }
    }
}
