/*
 * Entity Framework entity for a phone, with an optional type, an optional registration key, a
 * client navigation and provider contacts.
 */
using System;
using System.Collections.Generic;
using System.Data.Entity.Spatial;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
	public partial class TAB_Telefones
	{
		public TAB_Telefones()
		{
			this.TAB_ProvedoresContatos = new HashSet<TAB_ProvedoresContatos>();
		}

		public int Cod { get; set; }
		/// <summary>
		/// Both keys are nullable, so a phone may have no type.
		/// </summary>
		public int? CodTelefonesTipos { get; set; }
		public int? CodCadastro { get; set; }

		public virtual TAB_Clientes TAB_Clientes { get; set; }
		public virtual TAB_TelefonesTipos TAB_TelefonesTipos { get; set; }
		public virtual ICollection<TAB_ProvedoresContatos> TAB_ProvedoresContatos { get; set; }
	}
}
