/*
 * Entity for a configurable pre-sale status, referenced by e-commerce status mappings, e-commerce
 * settings, automatic cancellation routines and per-user status rows.
 */
using System;
using System.Collections.Generic;
using System.Data.Entity.Spatial;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
	public partial class TAB_PreVendaConfiguradorStatus
	{
		/// <summary>
		/// Empty sets keep every collection non-null on a new status.
		/// </summary>
		public TAB_PreVendaConfiguradorStatus()
		{
			this.TAB_ECommerceStatus = new HashSet<TAB_ECommerceStatus>();
			this.TAB_ECommerce_BaixaTitulo = new HashSet<TAB_ECommerce>();
			this.TAB_ECommerce_Entrada = new HashSet<TAB_ECommerce>();
			this.TAB_RotinasAutomaticasCancelamentoDocumentosPreVendaStatus = new HashSet<TAB_RotinasAutomaticasCancelamentoDocumentosPreVendaStatus>();
			this.TAB_UsuariosPreVendaStatus = new HashSet<TAB_UsuariosPreVendaStatus>();
		}

		public int Cod { get; set; }

		public virtual ICollection<TAB_ECommerceStatus> TAB_ECommerceStatus { get; set; }
		/// <summary>
		/// TAB_ECommerce refers to a status through two separate links, so each gets its own
		/// collection, TAB_ECommerce_BaixaTitulo and TAB_ECommerce_Entrada; keep them apart when
		/// changing the map.
		/// </summary>
		public virtual ICollection<TAB_ECommerce> TAB_ECommerce_BaixaTitulo { get; set; }
		public virtual ICollection<TAB_ECommerce> TAB_ECommerce_Entrada { get; set; }
		public virtual ICollection<TAB_RotinasAutomaticasCancelamentoDocumentosPreVendaStatus> TAB_RotinasAutomaticasCancelamentoDocumentosPreVendaStatus { get; set; }
		public virtual ICollection<TAB_UsuariosPreVendaStatus> TAB_UsuariosPreVendaStatus { get; set; }
	}
}
