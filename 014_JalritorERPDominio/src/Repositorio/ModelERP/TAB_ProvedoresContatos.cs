/*
 * Maps a provider contact with a description, a number and an origin. Nullable keys optionally tie
 * it to a client, phone, user or employee. The client, phone and user keys have navigation
 * properties here, and so does the set of provider messages that point back to the contact.
 */
using System;
using System.Collections.Generic;
using System.Data.Entity.Spatial;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
	public partial class TAB_ProvedoresContatos
	{
		public TAB_ProvedoresContatos()
		{
			// Starts the message set empty, so a new contact can take messages without a null
			// check.
			this.TAB_MensagensProvedores = new HashSet<TAB_MensagensProvedores>();
		}

		public int Cod { get; set; }
		public string Descricao { get; set; }
		public string Numero { get; set; }
		public Jalritor.Util.OrigemContato OrigemContato { get; set; }
		public int? CodFuncionarios { get; set; }
		public int? CodTelefones { get; set; }
		public int? CodClientes { get; set; }
		public int? CodUsuarios { get; set; }

		public virtual TAB_Clientes TAB_Clientes { get; set; }
		public virtual TAB_Telefones TAB_Telefones { get; set; }
		public virtual TAB_Usuarios TAB_Usuarios { get; set; }
		public virtual ICollection<TAB_MensagensProvedores> TAB_MensagensProvedores { get; set; }
	}
}
