namespace Jalritor.ERP.Dominio.RegrasDeNegocio.IntegracaoEcommerces.Produtos.Entidades
{
    /// <summary>
    /// One product chosen for integration: its code and, for a grade variant, the variant's grade
    /// type (0 or null for the whole product), as the integrations and their queries read it.
    /// </summary>
    public class FiltrosProdutosIntegrar
    {
        public int Cod { get; set; }
        public int? CodProdutoGradeTipo { get; set; }
    }
}
