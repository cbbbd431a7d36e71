namespace Jalritor.ERP.Dominio.ApiControllers.Mobile.Entidades
{
    /// <summary>
    /// A component of a product kit with its price in one price table, as the mobile app reads it.
    /// </summary>
    public class ProdutosKit
    {
        public int CodProdutosPai { get; set; }
        public int CodProdutos { get; set; }
        public decimal? Quantidade { get; set; }
        public int CodProdutosPrecosTipos { get; set; }
        public decimal Preco { get; set; }
    }
}
