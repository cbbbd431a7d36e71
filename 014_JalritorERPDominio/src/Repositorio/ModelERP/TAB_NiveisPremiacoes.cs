/*
 * Entity row of an award level, holding its key and the awards that reference it. Descricao is
 * declared in the class's other part.
 */
using System;
using System.Collections.Generic;
using System.Data.Entity.Spatial;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
	public partial class TAB_NiveisPremiacoes
	{
		public TAB_NiveisPremiacoes()
		{
			this.TAB_Premiacoes = new HashSet<TAB_Premiacoes>();
		}

		public int Cod { get; set; }

		public virtual ICollection<TAB_Premiacoes> TAB_Premiacoes { get; set; }
	}
}
