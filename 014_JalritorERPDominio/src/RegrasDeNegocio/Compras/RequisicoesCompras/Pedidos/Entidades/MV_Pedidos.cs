/*
 * Plain view model carrying an order's key, optional requisition key and optional 64-bit number.
 */
using System;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Compras.RequisicoesCompras.Pedidos.Entidades
{
	public class MV_Pedidos
	{
		public int Cod { get; set; }
		public int? CodRequisicoesCompras { get; set; }
		public Int64? Numero { get; set; }
		public MV_Pedidos() { }
	}
}
