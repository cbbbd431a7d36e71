/*
 * An activity status belonging to one group through CodAtividadesGrupos, with a description. It is
 * referred to by logs, status task types, type-status links, activity configurations and OLA
 * status rows. The three group collections are the inverse sides of the three status keys on
 * crm_TAB_AtividadesGrupos, distinct from TAB_AtividadesGrupos, which is the group the status
 * itself belongs to.
 */
using System;
using System.Collections.Generic;
using System.Data.Entity.Spatial;

namespace Jalritor.ERP.Dominio.Repositorio.ModelCRM
{
	public partial class crm_TAB_AtividadesStatus
	{
		/// <summary>
		/// All eight collections start empty, so related rows can be added to a new status without
		/// null checks.
		/// </summary>
		public crm_TAB_AtividadesStatus()
		{
			this.crm_TAB_AtividadesGrupos_AtividadeAberta = new HashSet<crm_TAB_AtividadesGrupos>();
			this.crm_TAB_AtividadesGrupos_AtividadeAbertaProjeto = new HashSet<crm_TAB_AtividadesGrupos>();
			this.crm_TAB_AtividadesGrupos_ReaberturaAtividade = new HashSet<crm_TAB_AtividadesGrupos>();
			this.crm_TAB_AtividadesLog = new HashSet<crm_TAB_AtividadesLog>();
			this.crm_TAB_AtividadesStatusTarefasTipos = new HashSet<crm_TAB_AtividadesStatusTarefasTipos>();
			this.crm_TAB_AtividadesTiposStatus = new HashSet<crm_TAB_AtividadesTiposStatus>();
			this.crm_TAB_ConfiguracoesAtividades = new HashSet<crm_TAB_ConfiguracoesAtividades>();
			this.crm_TAB_OLAAtividadesStatus = new HashSet<crm_TAB_OLAAtividadesStatus>();
		}

		public int Cod { get; set; }
		public int CodAtividadesGrupos { get; set; }
		public string Descricao { get; set; }

		public virtual crm_TAB_AtividadesGrupos TAB_AtividadesGrupos { get; set; }
		/// <summary>
		/// Groups that use this status as their Aberta, AbertaProjeto or ReaberturaAtividade
		/// status, one collection per key.
		/// </summary>
		public virtual ICollection<crm_TAB_AtividadesGrupos> crm_TAB_AtividadesGrupos_AtividadeAberta { get; set; }
		public virtual ICollection<crm_TAB_AtividadesGrupos> crm_TAB_AtividadesGrupos_AtividadeAbertaProjeto { get; set; }
		public virtual ICollection<crm_TAB_AtividadesGrupos> crm_TAB_AtividadesGrupos_ReaberturaAtividade { get; set; }
		public virtual ICollection<crm_TAB_AtividadesLog> crm_TAB_AtividadesLog { get; set; }
		public virtual ICollection<crm_TAB_AtividadesStatusTarefasTipos> crm_TAB_AtividadesStatusTarefasTipos { get; set; }
		public virtual ICollection<crm_TAB_AtividadesTiposStatus> crm_TAB_AtividadesTiposStatus { get; set; }
		public virtual ICollection<crm_TAB_ConfiguracoesAtividades> crm_TAB_ConfiguracoesAtividades { get; set; }
		public virtual ICollection<crm_TAB_OLAAtividadesStatus> crm_TAB_OLAAtividadesStatus { get; set; }
	}
}
