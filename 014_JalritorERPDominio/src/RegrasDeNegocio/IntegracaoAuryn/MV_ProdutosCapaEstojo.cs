namespace Jalritor.ERP.Dominio.RegrasDeNegocio.IntegracaoAuryn
{
    /// <summary>
    /// One ERP product a book of the order platform stands for: its cover (integration product 1)
    /// or its case (3).
    /// </summary>
    public class MV_ProdutosCapaEstojo
    {
        public int CodProdutos { get; set; }
        public int CodigoIntegracaoProduto { get; set; }
    }
}
