/*
 * Carries the VIEW_ProdutosEstoque stock and cost figures split by Lote, keeping group and
 * LocalEstoque but not minimum stock or last purchase date.
 */
namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    public partial class VIEW_ProdutosEstoqueLote
    {
        public int CodProdutos { get; set; }
        public int CodProdutosGrupos { get; set; }
        public int CodEmpresas { get; set; }
        public byte TipoEstoque { get; set; }
        /// <summary>
        /// A string, so lots are matched by text.
        /// </summary>
        public string Lote { get; set; }
        public decimal EstoqueAtual { get; set; }
        public decimal Custo { get; set; }
        public decimal CustoMedio { get; set; }
        public decimal CustoCotacaoLiquido { get; set; }
        public decimal CustoBaseAVista { get; set; }
        public string LocalEstoque { get; set; }
    }
}
