/*
 * Field of an object configuration, with an optional parent key and a set of label layout settings
 * that the constructor starts empty.
 */
using System;
using System.Collections.Generic;
using System.Data.Entity.Spatial;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
	public partial class TAB_ObjetosConfiguracaoCampos
	{
		public TAB_ObjetosConfiguracaoCampos()
		{
			this.TAB_EtiquetasLayoutsConfiguracoes = new HashSet<TAB_EtiquetasLayoutsConfiguracoes>();
		}

		public int Cod { get; set; }
		/// <summary>
		/// When this is null, the field has no configuration and the navigation below stays null.
		/// </summary>
		public int? CodObjetosConfiguracao { get; set; }

		public virtual TAB_ObjetosConfiguracao TAB_ObjetosConfiguracao { get; set; }
		public virtual ICollection<TAB_EtiquetasLayoutsConfiguracoes> TAB_EtiquetasLayoutsConfiguracoes { get; set; }
	}
}
