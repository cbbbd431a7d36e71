/*
 * Holds a web communication manager's key, its printer links through
 * TAB_GerenciadoresComunicacaoWebImpressoras and the users tied to it.
 */
using System;
using System.Collections.Generic;
using System.Data.Entity.Spatial;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
	public partial class TAB_GerenciadoresComunicacaoWeb
	{
		public TAB_GerenciadoresComunicacaoWeb()
		{
			// Collections start empty, so links can be added to a new manager before saving.
			this.TAB_GerenciadoresComunicacaoWebImpressoras = new HashSet<TAB_GerenciadoresComunicacaoWebImpressoras>();
			this.TAB_Usuarios = new HashSet<TAB_Usuarios>();
		}

		public int Cod { get; set; }

		public virtual ICollection<TAB_GerenciadoresComunicacaoWebImpressoras> TAB_GerenciadoresComunicacaoWebImpressoras { get; set; }
		public virtual ICollection<TAB_Usuarios> TAB_Usuarios { get; set; }
	}
}
