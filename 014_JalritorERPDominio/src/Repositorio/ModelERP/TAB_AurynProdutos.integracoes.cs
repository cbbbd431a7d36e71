// Columns of TAB_AurynProdutos, the link between a product of the order platform (kind, model, size,
// cover, case, paper type and subtype, as MV_AurynProdutosGravar names them) and an ERP product, that
// the Auryn integration reads; the map leaves them to EF's conventions (a column of the same name).
namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
	public partial class TAB_AurynProdutos
	{
		public int CodigoIntegracaoProduto { get; set; }
		public int? CodigoIntegracaoModelo { get; set; }
		public int? CodigoIntegracaoTamanho { get; set; }
		public string DescricaoTamanho { get; set; }
		public int? CodigoIntegracaoCapa { get; set; }
		public string DescricaoCapa { get; set; }
		public int? CodigoIntegracaoEstojo { get; set; }
		public string DescricaoEstojo { get; set; }
		public decimal? Valor { get; set; }
		public int? CodIntegracaoTipoPapel { get; set; }
		public int? CodIntegracaoSubtipoPapel { get; set; }
	}
}
