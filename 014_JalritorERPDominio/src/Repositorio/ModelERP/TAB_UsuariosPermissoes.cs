/*
 * Entity holding a permission record for either a user or a user group, since both CodUsuarios and
 * CodUsuariosGrupos are nullable. Its flags mix bool, bool? and int? types, so for the nullable
 * ones null and false or zero are distinct states. The Api and Componentes partials add further
 * nullable flags to the same class. The constructor starts the
 * TAB_UsuariosPermissoesSenhaLiberacaoRemotaEmpresas collection empty, so new records can add to
 * it without a null check.
 */
using System;
using System.Collections.Generic;
using System.Data.Entity.Spatial;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
	public partial class TAB_UsuariosPermissoes
	{
		public TAB_UsuariosPermissoes()
		{
			this.TAB_UsuariosPermissoesSenhaLiberacaoRemotaEmpresas = new HashSet<TAB_UsuariosPermissoesSenhaLiberacaoRemotaEmpresas>();
		}

		public int Cod { get; set; }
		public int? CodUsuariosGrupos { get; set; }
		public int? CodUsuarios { get; set; }
		public bool BloquearAlteracaoTitulos { get; set; }
		public PermiteVisualizarRegistrosFuncionarios PermiteVisualizarRegistrosFuncionarios { get; set; }
		public bool? PermiteRealizarLiberacaoRemota { get; set; }
		/// <summary>
		/// These seven int? values sit beside bool flags. Null is a separate state from any number,
		/// so reads need a HasValue check before comparing.
		/// </summary>
		public int? PermiteCadastrarSenhaLiberacaoBaixaTitulos { get; set; }
		public int? PermiteCadastrarSenhaLiberacaoCancExcluDocumentos { get; set; }
		public int? PermiteCadastrarSenhaLiberacaoClientesDevedores { get; set; }
		public int? PermiteCadastrarSenhaLiberacaoExclItensOS { get; set; }
		public int? PermiteCadastrarSenhaLiberacaoLimiteCredito { get; set; }
		public int? PermiteCadastrarSenhaLiberacaoNFNaturezaBloqueada { get; set; }
		public int? PermiteCadastrarSenhaLiberacaoPrecoMinimo { get; set; }

		public virtual TAB_Usuarios TAB_Usuarios { get; set; }
		public virtual TAB_UsuariosGrupos TAB_UsuariosGrupos { get; set; }
		public virtual ICollection<TAB_UsuariosPermissoesSenhaLiberacaoRemotaEmpresas> TAB_UsuariosPermissoesSenhaLiberacaoRemotaEmpresas { get; set; }
	}
}
