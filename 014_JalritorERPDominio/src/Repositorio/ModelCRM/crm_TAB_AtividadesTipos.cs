/*
 * An activity type belonging to one group, optionally under a parent type, with the activities,
 * cards, fields, statuses, CRM user groups and OLA status rows tied to it; the parent link makes
 * types a tree.
 */
using System;
using System.Collections.Generic;
using System.Data.Entity.Spatial;

namespace Jalritor.ERP.Dominio.Repositorio.ModelCRM
{
	public partial class crm_TAB_AtividadesTipos
	{
		/// <summary>
		/// Collections start empty, including the child types, so a new type can take related rows
		/// without null checks.
		/// </summary>
		public crm_TAB_AtividadesTipos()
		{
			this.TAB_Atividades = new HashSet<crm_TAB_Atividades>();
			this.TAB_AtividadesCards = new HashSet<crm_TAB_AtividadesCards>();
			this.TAB_AtividadesTiposCampos = new HashSet<crm_TAB_AtividadesTiposCampos>();
			this.TAB_AtividadesTiposStatus = new HashSet<crm_TAB_AtividadesTiposStatus>();
			this.TAB_AtividadesTipos_TipoPai = new HashSet<crm_TAB_AtividadesTipos>();
			this.TAB_UsuariosGruposCRM = new HashSet<Jalritor.ERP.Dominio.Repositorio.ModelERP.TAB_UsuariosGruposCRM>();
			this.crm_TAB_OLAAtividadesStatus = new HashSet<crm_TAB_OLAAtividadesStatus>();
		}

		/// <summary>
		/// The key is spelled cod in lower case, unlike the Cod of the other entities, and queries
		/// must use this spelling.
		/// </summary>
		public int cod { get; set; }
		public int CodAtividadesGrupos { get; set; }
		/// <summary>
		/// Null CodPai leaves a type with no parent; when set, TAB_AtividadesTipos_Pai is that
		/// parent and the parent's TAB_AtividadesTipos_TipoPai lists this type.
		/// </summary>
		public int? CodPai { get; set; }

		public virtual crm_TAB_AtividadesGrupos TAB_AtividadesGrupos { get; set; }
		public virtual crm_TAB_AtividadesTipos TAB_AtividadesTipos_Pai { get; set; }
		public virtual ICollection<crm_TAB_Atividades> TAB_Atividades { get; set; }
		public virtual ICollection<crm_TAB_AtividadesCards> TAB_AtividadesCards { get; set; }
		public virtual ICollection<crm_TAB_AtividadesTiposCampos> TAB_AtividadesTiposCampos { get; set; }
		public virtual ICollection<crm_TAB_AtividadesTiposStatus> TAB_AtividadesTiposStatus { get; set; }
		public virtual ICollection<crm_TAB_AtividadesTipos> TAB_AtividadesTipos_TipoPai { get; set; }
		public virtual ICollection<Jalritor.ERP.Dominio.Repositorio.ModelERP.TAB_UsuariosGruposCRM> TAB_UsuariosGruposCRM { get; set; }
		public virtual ICollection<crm_TAB_OLAAtividadesStatus> crm_TAB_OLAAtividadesStatus { get; set; }
	}
}
