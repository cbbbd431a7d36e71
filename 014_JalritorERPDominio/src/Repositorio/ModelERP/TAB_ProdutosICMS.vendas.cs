namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    // ICMS of the product for one state: Estado is "I" inside the company's state, a state's
    // code, or the region ("R1" South/Southeast, "R2" North/Northeast) outside it.
    public partial class TAB_ProdutosICMS
    {
        public string Estado { get; set; }
        public string CST { get; set; }
        public string CSOSN { get; set; }
        public string CFOP { get; set; }
        public decimal? AliquotaInterna { get; set; }
        public string CodigoBeneficioFiscal { get; set; }
    }
}
