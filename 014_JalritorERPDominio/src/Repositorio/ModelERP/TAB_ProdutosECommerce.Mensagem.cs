// Members of TAB_ProdutosECommerce that the store integrations read (the store-specific fields of a product's
// link: its categories there, ad type, category attributes and ad status); the map leaves them to EF's conventions
// (a column of the same name).
namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
	public partial class TAB_ProdutosECommerce
	{
		public string CodigoCategoriasIntegracao { get; set; }
		public string TipoAnuncioIntegracao { get; set; }
		public string JsonAtributosCategoria { get; set; }
		public string StatusAnuncioIntegracao { get; set; }
	}
}
