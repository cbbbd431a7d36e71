/*
 * Row tied to one TAB_Culturas through the required CodCulturas key and its navigation.
 */
using System;
using System.Collections.Generic;
using System.Data.Entity.Spatial;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
	public partial class TAB_CidadesCulturas
	{
		public int Cod { get; set; }
		public int CodCulturas { get; set; }

		public virtual TAB_Culturas TAB_Culturas { get; set; }
	}
}
