namespace Jalritor.Util.UI.Controls
{
    /// <summary>
    /// Names of the cookies the pages read through CookieHelper.
    /// </summary>
    public static class Cookie
    {
        /// <summary>How the user reached the system (a FormaAcesso value).</summary>
        public const string FormaAcesso = "FormaAcesso";
    }
}
