/*
 * Carries the stock and cost columns of VIEW_ProdutosEstoque plus CodClientes, without group,
 * minimum stock, last purchase date or LocalEstoque.
 */
namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    public partial class VIEW_ProdutosEstoqueClientes
    {
        public int CodProdutos { get; set; }
        public int CodEmpresas { get; set; }
        public byte TipoEstoque { get; set; }
        public int CodClientes { get; set; }
        public decimal EstoqueAtual { get; set; }
        public decimal Custo { get; set; }
        public decimal CustoMedio { get; set; }
        public decimal CustoCotacaoLiquido { get; set; }
        public decimal CustoBaseAVista { get; set; }
    }
}
