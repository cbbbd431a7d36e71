namespace Jalritor.ERP.Dominio.ApiControllers.Mobile.Entidades
{
    /// <summary>
    /// A nature of operation a company may not use, as the mobile app reads it.
    /// </summary>
    public class EmpresaNaturezasOperacoesBloqueadas
    {
        public int Cod { get; set; }
        public int CodEmpresas { get; set; }
        public int CodNaturezaOperacao { get; set; }
    }
}
