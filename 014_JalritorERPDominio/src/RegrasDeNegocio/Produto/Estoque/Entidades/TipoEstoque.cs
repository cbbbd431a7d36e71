namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Produto.Estoque.Entidades
{
    /// <summary>
    /// Stock types the rules name by code (TAB_ProdutosEstoque/TAB_Kardex.TipoEstoque); 1 is the
    /// company's own stock, the one the integrations' SQL also reads.
    /// </summary>
    public enum TipoEstoque
    {
        Estoque = 1
    }
}
