/*
 * Pairs an order-item product with a work-phase row, carrying the quantity still available and the
 * quantity on that row.
 */
namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Pedido.PedidosItens.PedidoItensFasesObra.Entidades
{
	public class MV_ProdutosFase
	{
		public int CodPedidosItens { get; set; }
		public int CodProdutos { get; set; }
		public string DescricaoProduto { get; set; }

		public int CodPedidosItensFasesObra { get; set; }
		public decimal QuantidadeDisponivel { get; set; }
		public decimal QuantidadePedidosItensFasesObra { get; set; }
	}
}
