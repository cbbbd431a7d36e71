namespace Jalritor.NF_e
{
    /// <summary>
    /// Layout versions written into the versao attribute and the versaoDados header of a request.
    /// </summary>
    public static class VersaoServico
    {
        public const string _200 = "2.00";
        public const string _310 = "3.10";
    }
}
