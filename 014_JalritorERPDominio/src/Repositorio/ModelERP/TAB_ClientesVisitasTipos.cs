/*
 * Visit type entity: a key and the visits of that type, a collection the constructor starts empty
 * rather than null.
 */
using System;
using System.Collections.Generic;
using System.Data.Entity.Spatial;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
	public partial class TAB_ClientesVisitasTipos
	{
		public TAB_ClientesVisitasTipos()
		{
			this.TAB_ClientesVisitas = new HashSet<TAB_ClientesVisitas>();
		}

		public int Cod { get; set; }

		public virtual ICollection<TAB_ClientesVisitas> TAB_ClientesVisitas { get; set; }
	}
}
