/*
 * Work-phase model for an order item; GravarFasesObra copies its codes and Quantidade into
 * TAB_PedidosItensFasesObra, treating Cod > 0 as an edit.
 */
namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Pedido.PedidosItens.PedidoItensFasesObra.Entidades
{
	public class MV_FasesObra
	{
		public int Cod { get; set; }
		public int CodPedidosItens { get; set; }
		public int CodProdutos { get; set; }
		/// <summary>
		/// Nullable, and copied to the entity as is, null included.
		/// </summary>
		public int? CodPavimento { get; set; }
		public string DescricaoPavimento { get; set; }
		public int? CodFase { get; set; }
		public string DescricaoFase { get; set; }
		public int? CodSubFase { get; set; }
		public string DescricaoSubFase { get; set; }
		public decimal Quantidade { get; set; }
		public string DescricaoProduto { get; set; }
		public decimal Valor { get; set; }
		public string Descricao { get; set; }
	}
}
