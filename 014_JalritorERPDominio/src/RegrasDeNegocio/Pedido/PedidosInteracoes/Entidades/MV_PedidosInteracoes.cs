/*
 * Input model carrying the text, status, user code and order code that GravarPedidosInteracoes
 * records.
 */
namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Pedido.PedidosInteracoes.Entidades
{
	public sealed class MV_PedidosInteracoes
	{
		public string Texto { get; set; }

		public int Status { get; set; }

		public int CodUsuarios { get; set; }

		public int CodPedidos { get; set; }
	}
}
