/*
 * Configuration entity that is the parent of label layouts, objects, configuration fields and
 * checklist entries. The constructor gives each of the four sets an empty HashSet. Fields and
 * checklist entries point back through a nullable CodObjetosConfiguracao, so their rows can exist
 * without a parent.
 */
using System;
using System.Collections.Generic;
using System.Data.Entity.Spatial;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
	public partial class TAB_ObjetosConfiguracao
	{
		public TAB_ObjetosConfiguracao()
		{
			this.TAB_EtiquetasLayouts = new HashSet<TAB_EtiquetasLayouts>();
			this.TAB_Objetos = new HashSet<TAB_Objetos>();
			this.TAB_ObjetosConfiguracaoCampos = new HashSet<TAB_ObjetosConfiguracaoCampos>();
			this.TAB_ObjetosConfiguracaoCheckList = new HashSet<TAB_ObjetosConfiguracaoCheckList>();
		}

		public int Cod { get; set; }

		public virtual ICollection<TAB_EtiquetasLayouts> TAB_EtiquetasLayouts { get; set; }
		public virtual ICollection<TAB_Objetos> TAB_Objetos { get; set; }
		public virtual ICollection<TAB_ObjetosConfiguracaoCampos> TAB_ObjetosConfiguracaoCampos { get; set; }
		public virtual ICollection<TAB_ObjetosConfiguracaoCheckList> TAB_ObjetosConfiguracaoCheckList { get; set; }
	}
}
