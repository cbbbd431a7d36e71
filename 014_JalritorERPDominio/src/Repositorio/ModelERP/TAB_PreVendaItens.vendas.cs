namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    // Company of the item and the tax results the pre-sale's tax calculation
    // (RegrasDeNegocio/Impostos/CalculoImpostosPreVenda) writes on it.
    public partial class TAB_PreVendaItens
    {
        public string CST { get; set; }
        public string CFOP { get; set; }
        public string CSOSN { get; set; }
        public decimal? ValorDifal { get; set; }
        public decimal? AliquotaICMSDiferido { get; set; }
    }
}
