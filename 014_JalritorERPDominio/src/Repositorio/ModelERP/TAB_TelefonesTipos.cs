/*
 * Entity Framework entity for a phone type, with the phones of that type in a set that starts
 * empty.
 */
using System;
using System.Collections.Generic;
using System.Data.Entity.Spatial;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
	public partial class TAB_TelefonesTipos
	{
		public TAB_TelefonesTipos()
		{
			this.TAB_Telefones = new HashSet<TAB_Telefones>();
		}

		public int Cod { get; set; }

		public virtual ICollection<TAB_Telefones> TAB_Telefones { get; set; }
	}
}
