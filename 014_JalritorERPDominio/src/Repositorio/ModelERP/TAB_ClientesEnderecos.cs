/*
 * An address row with coordinates. TAB_Notas and TAB_Notas_Retirada are two separate relationships
 * from notes to the address, so one note may appear in either set or in both.
 */
using System;
using System.Collections.Generic;
using System.Data.Entity.Spatial;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
	public partial class TAB_ClientesEnderecos
	{
		public TAB_ClientesEnderecos()
		{
			this.TAB_Notas = new HashSet<TAB_Notas>();
			this.TAB_Notas_Retirada = new HashSet<TAB_Notas>();
		}

		public int Cod { get; set; }
		public decimal? Latitude { get; set; }
		public decimal? Longitude { get; set; }

		public virtual ICollection<TAB_Notas> TAB_Notas { get; set; }
		public virtual ICollection<TAB_Notas> TAB_Notas_Retirada { get; set; }
	}
}
