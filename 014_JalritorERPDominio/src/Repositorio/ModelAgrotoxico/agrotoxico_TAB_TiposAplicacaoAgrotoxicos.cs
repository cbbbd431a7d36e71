/*
 * Entity for a pesticide application type keyed by Cod, holding its equipment and integration
 * child rows.
 */
using System;
using System.Collections.Generic;
using System.Data.Entity.Spatial;

namespace Jalritor.ERP.Dominio.Repositorio.ModelAgrotoxico
{
	public partial class agrotoxico_TAB_TiposAplicacaoAgrotoxicos
	{
		public agrotoxico_TAB_TiposAplicacaoAgrotoxicos()
		{
			// Both collections start empty; the equipment property is spelled with a capital A,
			// unlike the integrations one, and references must use each name as written.
			this.Agrotoxico_TAB_TiposAplicacaoAgrotoxicosEquipamentos = new HashSet<agrotoxico_TAB_TiposAplicacaoAgrotoxicosEquipamentos>();
			this.agrotoxico_TAB_TiposAplicacaoAgrotoxicosIntegracoes = new HashSet<agrotoxico_TAB_TiposAplicacaoAgrotoxicosIntegracoes>();
		}

		public int Cod { get; set; }

		public virtual ICollection<agrotoxico_TAB_TiposAplicacaoAgrotoxicosEquipamentos> Agrotoxico_TAB_TiposAplicacaoAgrotoxicosEquipamentos { get; set; }
		public virtual ICollection<agrotoxico_TAB_TiposAplicacaoAgrotoxicosIntegracoes> agrotoxico_TAB_TiposAplicacaoAgrotoxicosIntegracoes { get; set; }
	}
}
