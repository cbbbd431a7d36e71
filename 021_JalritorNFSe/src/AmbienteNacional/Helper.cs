namespace Jalritor.NFS_e.AmbienteNacional
{
    /// <summary>
    /// The application version the national documents carry (verAplic, up to 20 characters): the
    /// version of this assembly.
    /// </summary>
    internal static class Helper
    {
        internal static string GetVersaoAplicacao()
        {
            string versao = "Jalritor " + typeof(Helper).Assembly.GetName().Version;
            return versao.Length > 20 ? versao.Substring(0, 20) : versao;
        }
    }
}
