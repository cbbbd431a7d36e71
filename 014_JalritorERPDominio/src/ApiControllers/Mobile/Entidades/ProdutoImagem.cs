namespace Jalritor.ERP.Dominio.ApiControllers.Mobile.Entidades
{
    /// <summary>
    /// One of a product's images (TAB_ProdutosImagens) as the mobile app reads it: its file and
    /// whether it is the product's main image.
    /// </summary>
    public class ProdutoImagem
    {
        public int Cod { get; set; }
        public int CodProduto { get; set; }
        public string NomeArquivo { get; set; }
        public bool Padrao { get; set; }
    }
}
