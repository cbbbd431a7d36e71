// Entity class written from its map (6_df33c51b128b6ccdbcac881e43b9a078ccefc54530baf7aeaa8c0b9026e6a1f1.TAB_PreVendaItensCamposEspecificosMap.cs) and its users.
using System;
using System.Collections.Generic;
using System.Data.Entity.Spatial;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
	public partial class TAB_PreVendaItensCamposEspecificos
	{
		public int Cod { get; set; }
		public int? CodCamposEspecificos { get; set; }

		public virtual TAB_CamposEspecificos TAB_CamposEspecificos { get; set; }
	}
}
