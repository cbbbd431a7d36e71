/*
 * Entity row of a mobile menu subtype. It holds only its key and the mobile menu entries that
 * reference it.
 */
using System;
using System.Collections.Generic;
using System.Data.Entity.Spatial;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
	public partial class TAB_MenuMobileSubTipo
	{
		public TAB_MenuMobileSubTipo()
		{
			this.TAB_MenuMobile = new HashSet<TAB_MenuMobile>();
		}

		public int Cod { get; set; }

		public virtual ICollection<TAB_MenuMobile> TAB_MenuMobile { get; set; }
	}
}
