/*
 * Item row of a seed production: a lot and its quantity, with stage rows and field registration
 * rows beneath it.
 */
using System;
using System.Collections.Generic;
using System.Data.Entity.Spatial;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
	public partial class TAB_ProducoesSementesItens
	{
		/// <summary>
		/// Both child collections start empty, so stages and field registrations can be added to a
		/// new item.
		/// </summary>
		public TAB_ProducoesSementesItens()
		{
			this.TAB_ProducoesSementesItensEtapas = new HashSet<TAB_ProducoesSementesItensEtapas>();
			this.TAB_ProducoesSementesItensInscricoesCampos = new HashSet<TAB_ProducoesSementesItensInscricoesCampos>();
		}

		public int Cod { get; set; }
		public string Lote { get; set; }
		public decimal? Quantidade { get; set; }
		public int? CodProducoesSementes { get; set; }

		public virtual TAB_ProducoesSementes TAB_ProducoesSementes { get; set; }
		public virtual ICollection<TAB_ProducoesSementesItensEtapas> TAB_ProducoesSementesItensEtapas { get; set; }
		public virtual ICollection<TAB_ProducoesSementesItensInscricoesCampos> TAB_ProducoesSementesItensInscricoesCampos { get; set; }
	}
}
