/*
 * A specific field defined under one required configurator, with its list entries and the rows of
 * other tables that refer to it: grain contracts, CPR contracts, service order products, pre-sale
 * items, CRM activity type permissions and CRM activity types. The last collection names its
 * element type fully qualified, because that entity lives in the ModelCRM namespace rather than
 * ModelERP.
 */
using System;
using System.Collections.Generic;
using System.Data.Entity.Spatial;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
	public partial class TAB_CamposEspecificos
	{
		/// <summary>
		/// All seven collections start empty, so a new field can take list entries or usages before
		/// it is saved, and code iterating them never meets null.
		/// </summary>
		public TAB_CamposEspecificos()
		{
			this.TAB_CamposEspecificosLista = new HashSet<TAB_CamposEspecificosLista>();
			this.TAB_ContratosGraosCPRCamposEspecificos = new HashSet<TAB_ContratosGraosCPRCamposEspecificos>();
			this.TAB_ContratosGraosCamposEspecificos = new HashSet<TAB_ContratosGraosCamposEspecificos>();
			this.TAB_OrdensServicosNewProdutosCamposEspecificos = new HashSet<TAB_OrdensServicosNewProdutosCamposEspecificos>();
			this.TAB_PreVendaItensCamposEspecificos = new HashSet<TAB_PreVendaItensCamposEspecificos>();
			this.TAB_UsuariosPermissoesCRMAtividadesTiposCamposEspecificos = new HashSet<TAB_UsuariosPermissoesCRMAtividadesTiposCamposEspecificos>();
			this.crm_TAB_AtividadesTiposCamposEspecificos = new HashSet<Jalritor.ERP.Dominio.Repositorio.ModelCRM.crm_TAB_AtividadesTiposCamposEspecificos>();
		}

		public int Cod { get; set; }
		/// <summary>
		/// Required key of the owning configurator; the non-nullable int means a field cannot be
		/// stored without one.
		/// </summary>
		public int CodCamposEspecificosConfigurador { get; set; }

		public virtual TAB_CamposEspecificosConfigurador TAB_CamposEspecificosConfigurador { get; set; }
		public virtual ICollection<TAB_CamposEspecificosLista> TAB_CamposEspecificosLista { get; set; }
		public virtual ICollection<TAB_ContratosGraosCPRCamposEspecificos> TAB_ContratosGraosCPRCamposEspecificos { get; set; }
		public virtual ICollection<TAB_ContratosGraosCamposEspecificos> TAB_ContratosGraosCamposEspecificos { get; set; }
		public virtual ICollection<TAB_OrdensServicosNewProdutosCamposEspecificos> TAB_OrdensServicosNewProdutosCamposEspecificos { get; set; }
		public virtual ICollection<TAB_PreVendaItensCamposEspecificos> TAB_PreVendaItensCamposEspecificos { get; set; }
		public virtual ICollection<TAB_UsuariosPermissoesCRMAtividadesTiposCamposEspecificos> TAB_UsuariosPermissoesCRMAtividadesTiposCamposEspecificos { get; set; }
		public virtual ICollection<Jalritor.ERP.Dominio.Repositorio.ModelCRM.crm_TAB_AtividadesTiposCamposEspecificos> crm_TAB_AtividadesTiposCamposEspecificos { get; set; }
	}
}
