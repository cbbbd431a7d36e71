/*
 * Entity for a user group that serves as the parent of many per-user settings entities in this
 * namespace and one from ModelCRM, each reached through a virtual collection. Cod is its only
 * scalar member, so everything else about a group lives in those child rows. The constructor gives
 * every collection an empty HashSet, so a group created in memory can take child rows at once
 * without null checks. Being virtual, the collections let EF proxies load the related rows on
 * demand when lazy loading is enabled.
 */
using System;
using System.Collections.Generic;
using System.Data.Entity.Spatial;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
	public partial class TAB_UsuariosGrupos
	{
		/// <summary>
		/// All 21 collections are set here, matching the 21 collection properties below. A
		/// collection added later without its own line here would start as null on new instances,
		/// and calling Add on it would throw.
		/// </summary>
		public TAB_UsuariosGrupos()
		{
			this.TAB_UsuariosAcessos = new HashSet<TAB_UsuariosAcessos>();
			this.TAB_UsuariosBancos = new HashSet<TAB_UsuariosBancos>();
			this.TAB_UsuariosBibliotecaConteudoStatusCRM = new HashSet<TAB_UsuariosBibliotecaConteudoStatusCRM>();
			this.TAB_UsuariosCondicoes = new HashSet<TAB_UsuariosCondicoes>();
			this.TAB_UsuariosEmpresas = new HashSet<TAB_UsuariosEmpresas>();
			this.TAB_UsuariosFuncionarios = new HashSet<TAB_UsuariosFuncionarios>();
			this.TAB_UsuariosGruposCRM = new HashSet<TAB_UsuariosGruposCRM>();
			this.TAB_UsuariosGruposUsuarios = new HashSet<TAB_UsuariosGruposUsuarios>();
			this.TAB_UsuariosHorasBloqueio = new HashSet<TAB_UsuariosHorasBloqueio>();
			this.TAB_UsuariosNaturezaOperacao = new HashSet<TAB_UsuariosNaturezaOperacao>();
			this.TAB_UsuariosOrdensServicosNewStatus = new HashSet<TAB_UsuariosOrdensServicosNewStatus>();
			this.TAB_UsuariosPedidosStatus = new HashSet<TAB_UsuariosPedidosStatus>();
			this.TAB_UsuariosPedidosStatusLogistica = new HashSet<TAB_UsuariosPedidosStatusLogistica>();
			this.TAB_UsuariosPermissoes = new HashSet<TAB_UsuariosPermissoes>();
			this.TAB_UsuariosPermissoesCRM = new HashSet<TAB_UsuariosPermissoesCRM>();
			this.TAB_UsuariosPermissoesCRMAtividadesTiposCampos = new HashSet<TAB_UsuariosPermissoesCRMAtividadesTiposCampos>();
			this.TAB_UsuariosPermissoesCRMAtividadesTiposCamposEspecificos = new HashSet<TAB_UsuariosPermissoesCRMAtividadesTiposCamposEspecificos>();
			this.TAB_UsuariosPreVendaStatus = new HashSet<TAB_UsuariosPreVendaStatus>();
			this.TAB_UsuariosProdutosPrecosTipos = new HashSet<TAB_UsuariosProdutosPrecosTipos>();
			this.TAB_UsuariosSetores = new HashSet<TAB_UsuariosSetores>();
			this.crm_TAB_UsuariosCRM = new HashSet<Jalritor.ERP.Dominio.Repositorio.ModelCRM.crm_TAB_UsuariosCRM>();
		}

		/// <summary>
		/// Child entities shown in this namespace hold this value in their CodUsuariosGrupos
		/// column. In most of them that column is int?, so a child row need not belong to any
		/// group; TAB_UsuariosGruposUsuarios is the one shown child where it is required.
		/// </summary>
		public int Cod { get; set; }

		public virtual ICollection<TAB_UsuariosAcessos> TAB_UsuariosAcessos { get; set; }
		public virtual ICollection<TAB_UsuariosBancos> TAB_UsuariosBancos { get; set; }
		public virtual ICollection<TAB_UsuariosBibliotecaConteudoStatusCRM> TAB_UsuariosBibliotecaConteudoStatusCRM { get; set; }
		public virtual ICollection<TAB_UsuariosCondicoes> TAB_UsuariosCondicoes { get; set; }
		public virtual ICollection<TAB_UsuariosEmpresas> TAB_UsuariosEmpresas { get; set; }
		public virtual ICollection<TAB_UsuariosFuncionarios> TAB_UsuariosFuncionarios { get; set; }
		public virtual ICollection<TAB_UsuariosGruposCRM> TAB_UsuariosGruposCRM { get; set; }
		public virtual ICollection<TAB_UsuariosGruposUsuarios> TAB_UsuariosGruposUsuarios { get; set; }
		public virtual ICollection<TAB_UsuariosHorasBloqueio> TAB_UsuariosHorasBloqueio { get; set; }
		public virtual ICollection<TAB_UsuariosNaturezaOperacao> TAB_UsuariosNaturezaOperacao { get; set; }
		public virtual ICollection<TAB_UsuariosOrdensServicosNewStatus> TAB_UsuariosOrdensServicosNewStatus { get; set; }
		public virtual ICollection<TAB_UsuariosPedidosStatus> TAB_UsuariosPedidosStatus { get; set; }
		public virtual ICollection<TAB_UsuariosPedidosStatusLogistica> TAB_UsuariosPedidosStatusLogistica { get; set; }
		public virtual ICollection<TAB_UsuariosPermissoes> TAB_UsuariosPermissoes { get; set; }
		public virtual ICollection<TAB_UsuariosPermissoesCRM> TAB_UsuariosPermissoesCRM { get; set; }
		public virtual ICollection<TAB_UsuariosPermissoesCRMAtividadesTiposCampos> TAB_UsuariosPermissoesCRMAtividadesTiposCampos { get; set; }
		public virtual ICollection<TAB_UsuariosPermissoesCRMAtividadesTiposCamposEspecificos> TAB_UsuariosPermissoesCRMAtividadesTiposCamposEspecificos { get; set; }
		public virtual ICollection<TAB_UsuariosPreVendaStatus> TAB_UsuariosPreVendaStatus { get; set; }
		public virtual ICollection<TAB_UsuariosProdutosPrecosTipos> TAB_UsuariosProdutosPrecosTipos { get; set; }
		public virtual ICollection<TAB_UsuariosSetores> TAB_UsuariosSetores { get; set; }
		/// <summary>
		/// This is the one collection whose type comes from the ModelCRM namespace. It is fully
		/// qualified because this file imports only System, System.Collections.Generic and
		/// System.Data.Entity.Spatial.
		/// </summary>
		public virtual ICollection<Jalritor.ERP.Dominio.Repositorio.ModelCRM.crm_TAB_UsuariosCRM> crm_TAB_UsuariosCRM { get; set; }
	}
}
