/*
 * Entity Framework entity for a permission row that ties a user to a data source table. Both keys
 * are required, and each has its own navigation.
 */
using System;
using System.Collections.Generic;
using System.Data.Entity.Spatial;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
	public partial class TAB_TabelasFonteDadosPermissoes
	{
		public int Cod { get; set; }
		public int CodTabelasFonteDados { get; set; }
		public int CodUsuarios { get; set; }

		public virtual TAB_TabelasFonteDados TAB_TabelasFonteDados { get; set; }
		public virtual TAB_Usuarios TAB_Usuarios { get; set; }
	}
}
