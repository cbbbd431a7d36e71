namespace Jalritor.ERP.Dominio.Relatorios.OrdemEntrega
{
    /// <summary>
    /// The note whose delivery order is printed, the companies (comma-separated codes; the first
    /// gives the logo and all give the stock locations) and whether the report opens in the page.
    /// </summary>
    public class MV_FiltrosOrdemEntrega
    {
        public int CodNotas { get; set; }
        public string CodEmpresas { get; set; }
        public bool AbrirNaPaginaLocal { get; set; }
    }
}
