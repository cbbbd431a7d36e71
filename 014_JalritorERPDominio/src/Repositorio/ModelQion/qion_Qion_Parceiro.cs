/*
 * Entity with a single string key, IdParceiro, and no other column.
 */
using System;
using System.Collections.Generic;
using System.Data.Entity.Spatial;

namespace Jalritor.ERP.Dominio.Repositorio.ModelQion
{
	public partial class qion_Qion_Parceiro
	{
		public String IdParceiro { get; set; }
	}
}
