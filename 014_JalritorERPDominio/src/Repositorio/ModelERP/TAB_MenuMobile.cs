/*
 * Entity row of a mobile menu entry under a required menu type, with an optional subtype
 * navigation and the user mobile-access rows that reference it.
 */
using System;
using System.Collections.Generic;
using System.Data.Entity.Spatial;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
	public partial class TAB_MenuMobile
	{
		/// <summary>
		/// The access collection starts empty, so rows can be added before saving.
		/// </summary>
		public TAB_MenuMobile()
		{
			this.TAB_UsuariosAcessosMobile = new HashSet<TAB_UsuariosAcessosMobile>();
		}

		public int Cod { get; set; }
		public int CodMenuMobileTipo { get; set; }

		public virtual TAB_MenuMobileSubTipo TAB_MenuMobileSubTipo { get; set; }
		public virtual TAB_MenuMobileTipo TAB_MenuMobileTipo { get; set; }
		public virtual ICollection<TAB_UsuariosAcessosMobile> TAB_UsuariosAcessosMobile { get; set; }
	}
}
