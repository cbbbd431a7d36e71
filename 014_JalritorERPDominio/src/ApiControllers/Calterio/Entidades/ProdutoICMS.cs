/*
 * Data holder for a product's ICMS tax setup: rate, base, diferido rate, CFOP and both CSOSN and
 * CST codes, tied to a product through CodProdutos.
 */
namespace Jalritor.ERP.Dominio.ApiControllers.Calterio.Entidades
{
    public class ProdutoICMS
    {
        public int Cod { get; set; }
        public int? CodProdutos { get; set; }
        public decimal? AliquotaICMS { get; set; }
        public decimal? BaseICMS { get; set; }
        public string CFOP { get; set; }
        public string CSOSN { get; set; }
        public string CST { get; set; }
        public decimal? AliquotaICMDiferido { get; set; }
    }
}
