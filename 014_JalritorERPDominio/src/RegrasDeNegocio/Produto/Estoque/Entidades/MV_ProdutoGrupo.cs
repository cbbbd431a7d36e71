/*
 * Pairs a product code with its cost calculation mode. The class is visible only inside this
 * assembly.
 */
namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Produto.Estoque.Entidades
{
    internal class MV_ProdutoGrupo
    {
        public int CodProdutos { get; set; }
        public byte CalculoCusto { get; set; }
    }
}
