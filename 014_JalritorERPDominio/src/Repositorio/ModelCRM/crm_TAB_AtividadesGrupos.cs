/*
 * An activity group that holds the collections of activities, statuses, activity types, SLAs,
 * tasks, projects, group matrices, CRM user groups and two kinds of user field permissions tied to
 * it. It also points to one required specific-fields configurator and to up to three statuses.
 * Each of those three status keys has its own navigation, and crm_TAB_AtividadesStatus holds a
 * separate inverse collection for each, which lets EF keep the three relationships apart instead
 * of merging them into one.
 */
using System;
using System.Collections.Generic;
using System.Data.Entity.Spatial;

namespace Jalritor.ERP.Dominio.Repositorio.ModelCRM
{
	public partial class crm_TAB_AtividadesGrupos
	{
		/// <summary>
		/// Every collection starts as an empty HashSet, so code that adds related rows to a new
		/// group needs no null check first.
		/// </summary>
		public crm_TAB_AtividadesGrupos()
		{
			this.TAB_Atividades = new HashSet<crm_TAB_Atividades>();
			this.TAB_AtividadesStatus = new HashSet<crm_TAB_AtividadesStatus>();
			this.TAB_AtividadesTipos = new HashSet<crm_TAB_AtividadesTipos>();
			this.TAB_SLA = new HashSet<crm_TAB_SLA>();
			// The task, user group and permission collections name their types in full because
			// those entities belong to the ModelERP namespace, not this one.
			this.TAB_Tarefas = new HashSet<Jalritor.ERP.Dominio.Repositorio.ModelERP.TAB_Tarefas>();
			this.crm_TAB_AtividadesGruposMatriz = new HashSet<crm_TAB_AtividadesGruposMatriz>();
			this.crm_TAB_Projetos = new HashSet<crm_TAB_Projetos>();
			this.erp_TAB_UsuariosGruposCRM = new HashSet<Jalritor.ERP.Dominio.Repositorio.ModelERP.TAB_UsuariosGruposCRM>();
			this.erp_TAB_UsuariosPermissoesCRMAtividadesTiposCampos = new HashSet<Jalritor.ERP.Dominio.Repositorio.ModelERP.TAB_UsuariosPermissoesCRMAtividadesTiposCampos>();
			this.erp_TAB_UsuariosPermissoesCRMAtividadesTiposCamposEspecificos = new HashSet<Jalritor.ERP.Dominio.Repositorio.ModelERP.TAB_UsuariosPermissoesCRMAtividadesTiposCamposEspecificos>();
		}

		public int Cod { get; set; }
		/// <summary>
		/// Non-nullable, so every group must reference a configurator row before it can be saved.
		/// </summary>
		public int CodCamposEspecificosConfigurador { get; set; }
		/// <summary>
		/// The three status keys are nullable, so a group may leave any of them unset; each is
		/// matched to the navigation with the corresponding suffix below.
		/// </summary>
		public int? CodAtividadesStatusAberta { get; set; }
		public int? CodAtividadesStatusAbertaEmProjeto { get; set; }
		public int? CodStatusPadraoReaberturaAtividade { get; set; }

		/// <summary>
		/// These three navigations all target crm_TAB_AtividadesStatus; TAB_AtividadesStatus below
		/// is the group's own status list, a separate relationship.
		/// </summary>
		public virtual crm_TAB_AtividadesStatus TAB_AtividadesStatus_Aberta { get; set; }
		public virtual crm_TAB_AtividadesStatus TAB_AtividadesStatus_AbertaProjeto { get; set; }
		public virtual crm_TAB_AtividadesStatus TAB_AtividadesStatus_ReaberturaAtividade { get; set; }
		public virtual Jalritor.ERP.Dominio.Repositorio.ModelERP.TAB_CamposEspecificosConfigurador TAB_CamposEspecificosConfigurador { get; set; }
		public virtual ICollection<crm_TAB_Atividades> TAB_Atividades { get; set; }
		public virtual ICollection<crm_TAB_AtividadesStatus> TAB_AtividadesStatus { get; set; }
		public virtual ICollection<crm_TAB_AtividadesTipos> TAB_AtividadesTipos { get; set; }
		public virtual ICollection<crm_TAB_SLA> TAB_SLA { get; set; }
		public virtual ICollection<Jalritor.ERP.Dominio.Repositorio.ModelERP.TAB_Tarefas> TAB_Tarefas { get; set; }
		public virtual ICollection<crm_TAB_AtividadesGruposMatriz> crm_TAB_AtividadesGruposMatriz { get; set; }
		public virtual ICollection<crm_TAB_Projetos> crm_TAB_Projetos { get; set; }
		public virtual ICollection<Jalritor.ERP.Dominio.Repositorio.ModelERP.TAB_UsuariosGruposCRM> erp_TAB_UsuariosGruposCRM { get; set; }
		public virtual ICollection<Jalritor.ERP.Dominio.Repositorio.ModelERP.TAB_UsuariosPermissoesCRMAtividadesTiposCampos> erp_TAB_UsuariosPermissoesCRMAtividadesTiposCampos { get; set; }
		public virtual ICollection<Jalritor.ERP.Dominio.Repositorio.ModelERP.TAB_UsuariosPermissoesCRMAtividadesTiposCamposEspecificos> erp_TAB_UsuariosPermissoesCRMAtividadesTiposCamposEspecificos { get; set; }
	}
}
