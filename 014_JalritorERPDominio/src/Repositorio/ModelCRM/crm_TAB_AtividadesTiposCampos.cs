/*
 * A field entry that may belong to an activity type; CodAtividadesTipos is nullable.
 */
using System;
using System.Collections.Generic;
using System.Data.Entity.Spatial;

namespace Jalritor.ERP.Dominio.Repositorio.ModelCRM
{
	public partial class crm_TAB_AtividadesTiposCampos
	{
		public int Cod { get; set; }
		public int? CodAtividadesTipos { get; set; }

		public virtual crm_TAB_AtividadesTipos TAB_AtividadesTipos { get; set; }
	}
}
