/*
 * Pairs the stored stock of a company, stock type, product and lot with a recalculated figure, so
 * the two can be compared.
 */
namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Produto.Estoque.Entidades
{
    public class MV_EstoqueKardexDivergente
    {
        public int CodEmpresas { get; set; }
        public int TipoEstoque { get; set; }
        public int CodProdutos { get; set; }
        public string Lote { get; set; }
        public decimal EstoqueAtual { get; set; }
        public decimal EstoqueRecalculado { get; set; }
    }
}
