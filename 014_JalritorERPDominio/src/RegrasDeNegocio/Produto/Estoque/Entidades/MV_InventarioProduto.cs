/*
 * Holds one inventory line per company, product and stock type: the quantity on hand, its total
 * value and the average unit cost.
 */
namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Produto.Estoque.Entidades
{
    public class MV_InventarioProduto
    {
        public int CodEmpresas { get; set; }
        public int CodProdutos { get; set; }
        public byte TipoEstoque { get; set; }
        public decimal EstoqueAtual { get; set; }
        public decimal ValorEstoque { get; set; }
        public decimal CustoMedio { get; set; }
    }
}
