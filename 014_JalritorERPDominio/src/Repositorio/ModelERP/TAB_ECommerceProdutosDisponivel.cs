// Entity class written from its map (TAB_ECommerceProdutosDisponivel.Map.cs) and its users.
using System;
using System.Collections.Generic;
using System.Data.Entity.Spatial;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
	public partial class TAB_ECommerceProdutosDisponivel
	{
		public int Cod { get; set; }
	}
}
