/*
 * An entity with only a Cod key and the set of TAB_Cidades rows linked to it. That set starts
 * empty.
 */
using System;
using System.Collections.Generic;
using System.Data.Entity.Spatial;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
	public partial class TAB_ClientesTipologia
	{
		public TAB_ClientesTipologia()
		{
			this.TAB_Cidades = new HashSet<TAB_Cidades>();
		}

		public int Cod { get; set; }

		public virtual ICollection<TAB_Cidades> TAB_Cidades { get; set; }
	}
}
