// Entity class written from its map (TAB_ConfiguracaoIntegracaoCFOPViewsMap.cs) and its users.
using System;
using System.Collections.Generic;
using System.Data.Entity.Spatial;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
	public partial class TAB_ConfiguracaoIntegracaoCFOPViews
	{
		public int Cod { get; set; }
	}
}
