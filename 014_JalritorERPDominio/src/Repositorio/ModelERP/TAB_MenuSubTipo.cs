/*
 * Entity row of a menu subtype under one required menu type, with the menu entries and report
 * generator rows that reference it.
 */
using System;
using System.Collections.Generic;
using System.Data.Entity.Spatial;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
	public partial class TAB_MenuSubTipo
	{
		/// <summary>
		/// Both collections start empty, so child rows can be added before saving.
		/// </summary>
		public TAB_MenuSubTipo()
		{
			this.TAB_GeradorRelatorios = new HashSet<TAB_GeradorRelatorios>();
			this.TAB_Menu = new HashSet<TAB_Menu>();
		}

		public int Cod { get; set; }
		public int CodMenuTipo { get; set; }

		public virtual TAB_MenuTipo TAB_MenuTipo { get; set; }
		public virtual ICollection<TAB_GeradorRelatorios> TAB_GeradorRelatorios { get; set; }
		public virtual ICollection<TAB_Menu> TAB_Menu { get; set; }
	}
}
