/*
 * Entity row of a menu type, parent of menu subtypes, menu entries and report generator rows. Each
 * collection starts empty on a new instance, so child rows can be added before the first save.
 */
using System;
using System.Collections.Generic;
using System.Data.Entity.Spatial;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
	public partial class TAB_MenuTipo
	{
		public TAB_MenuTipo()
		{
			this.TAB_GeradorRelatorios = new HashSet<TAB_GeradorRelatorios>();
			this.TAB_Menu = new HashSet<TAB_Menu>();
			this.TAB_MenuSubTipo = new HashSet<TAB_MenuSubTipo>();
		}

		public int Cod { get; set; }

		public virtual ICollection<TAB_GeradorRelatorios> TAB_GeradorRelatorios { get; set; }
		public virtual ICollection<TAB_Menu> TAB_Menu { get; set; }
		public virtual ICollection<TAB_MenuSubTipo> TAB_MenuSubTipo { get; set; }
	}
}
