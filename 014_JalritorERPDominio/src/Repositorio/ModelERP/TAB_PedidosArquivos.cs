/*
 * File attached to an order, with a required CodPedidos key and its navigation.
 */
using System;
using System.Collections.Generic;
using System.Data.Entity.Spatial;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
	public partial class TAB_PedidosArquivos
	{
		public int Cod { get; set; }
		public int CodPedidos { get; set; }

		public virtual TAB_Pedidos TAB_Pedidos { get; set; }
	}
}
