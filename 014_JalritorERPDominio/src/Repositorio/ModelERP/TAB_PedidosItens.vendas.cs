namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    // Tax results the order's tax calculation (RegrasDeNegocio/Impostos/CalculoImpostosPedido) writes on each item.
    public partial class TAB_PedidosItens
    {
        public string CFOP { get; set; }
        public string CSOSN { get; set; }
        public decimal? ValorDifal { get; set; }
        public decimal? AliquotaICMSDiferido { get; set; }
        public decimal? ValorICMSDesonerado { get; set; }
        public decimal? ValorAbatimento { get; set; }
        public decimal? BaseCalculoICMSDesonerado { get; set; }
    }
}
