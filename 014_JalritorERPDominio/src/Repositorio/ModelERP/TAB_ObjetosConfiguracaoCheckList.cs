/*
 * Checklist entry of an object configuration that Auryn configurations and pendencies, label
 * layout settings and service-order checklists refer to. The constructor starts all four sets
 * empty, so rows can be attached before saving.
 */
using System;
using System.Collections.Generic;
using System.Data.Entity.Spatial;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
	public partial class TAB_ObjetosConfiguracaoCheckList
	{
		public TAB_ObjetosConfiguracaoCheckList()
		{
			this.TAB_AurynConfiguracoesCheckListObjetos = new HashSet<TAB_AurynConfiguracoesCheckListObjetos>();
			this.TAB_AurynPendenciasCheckListObjetos = new HashSet<TAB_AurynPendenciasCheckListObjetos>();
			this.TAB_EtiquetasLayoutsConfiguracoes = new HashSet<TAB_EtiquetasLayoutsConfiguracoes>();
			this.TAB_OrdensServicosNewCheckListObjetos = new HashSet<TAB_OrdensServicosNewCheckListObjetos>();
		}

		public int Cod { get; set; }
		/// <summary>
		/// Nullable, so a checklist entry can stand without a configuration. Code reading
		/// TAB_ObjetosConfiguracao must handle null.
		/// </summary>
		public int? CodObjetosConfiguracao { get; set; }

		public virtual TAB_ObjetosConfiguracao TAB_ObjetosConfiguracao { get; set; }
		public virtual ICollection<TAB_AurynConfiguracoesCheckListObjetos> TAB_AurynConfiguracoesCheckListObjetos { get; set; }
		public virtual ICollection<TAB_AurynPendenciasCheckListObjetos> TAB_AurynPendenciasCheckListObjetos { get; set; }
		public virtual ICollection<TAB_EtiquetasLayoutsConfiguracoes> TAB_EtiquetasLayoutsConfiguracoes { get; set; }
		public virtual ICollection<TAB_OrdensServicosNewCheckListObjetos> TAB_OrdensServicosNewCheckListObjetos { get; set; }
	}
}
