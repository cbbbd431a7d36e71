/*
 * Combines the lot and client splits: stock and cost per product, company, TipoEstoque,
 * CodClientes and Lote, without group or LocalEstoque.
 */
namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    public partial class VIEW_ProdutosEstoqueLoteClientes
    {
        public int CodProdutos { get; set; }
        public int CodEmpresas { get; set; }
        public byte TipoEstoque { get; set; }
        public int CodClientes { get; set; }
        public string Lote { get; set; }
        public decimal EstoqueAtual { get; set; }
        public decimal Custo { get; set; }
        public decimal CustoMedio { get; set; }
        public decimal CustoCotacaoLiquido { get; set; }
        public decimal CustoBaseAVista { get; set; }
    }
}
