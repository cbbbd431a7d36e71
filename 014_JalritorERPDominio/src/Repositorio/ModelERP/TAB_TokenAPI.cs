/*
 * Entity Framework entity for an API token with an optional owning user and the e-commerce,
 * automatic routine and SQL query rows tied to it.
 */
using System;
using System.Collections.Generic;
using System.Data.Entity.Spatial;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
	public partial class TAB_TokenAPI
	{
		public TAB_TokenAPI()
		{
			this.TAB_ECommerce = new HashSet<TAB_ECommerce>();
			this.TAB_RotinasAutomaticas = new HashSet<TAB_RotinasAutomaticas>();
			this.TAB_TokenAPIQuerySQL = new HashSet<TAB_TokenAPIQuerySQL>();
		}

		/// <summary>
		/// Nullable here, but the Api part's ValidarCampos rejects a null or 0 user.
		/// </summary>
		public int? CodUsuarios { get; set; }
		public int Cod { get; set; }

		public virtual TAB_Usuarios TAB_Usuarios { get; set; }
		public virtual ICollection<TAB_ECommerce> TAB_ECommerce { get; set; }
		public virtual ICollection<TAB_RotinasAutomaticas> TAB_RotinasAutomaticas { get; set; }
		public virtual ICollection<TAB_TokenAPIQuerySQL> TAB_TokenAPIQuerySQL { get; set; }
	}
}
