/*
 * Entity for an EF mapped table, identified by its integer key Cod.
 */
using System;
using System.Collections.Generic;
using System.Data.Entity.Spatial;

namespace Jalritor.ERP.Dominio.Repositorio.ModelCRM
{
	public partial class crm_TAB_AtividadesTags
	{
		public int Cod { get; set; }
	}
}
