/*
 * Integer codes for order item, product, order, CodPavimento, CodFase and CodSubFase; none are
 * nullable, so an unset one reads as 0.
 */
namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Pedido.PedidosItens.PedidoItensFasesObra.Entidades
{
	public class FiltrosFasesObra
	{
		public int CodPedidosItens { get; set; }
		public int CodProdutos { get; set; }
		public int CodPedidos { get; set; }
		public int CodPavimento { get; set; }
		public int CodFase { get; set; }
		public int CodSubFase { get; set; }
	}
}
