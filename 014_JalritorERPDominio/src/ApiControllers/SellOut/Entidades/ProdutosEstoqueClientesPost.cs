// The stock a customer informs of a product.
namespace Jalritor.ERP.Dominio.ApiControllers.SellOut.Entidades
{
    public class ProdutosEstoqueClientesPost
    {
        public int CodClientes { get; set; }
        public int CodProdutos { get; set; }
        public decimal? Quantidade { get; set; }
    }
}
