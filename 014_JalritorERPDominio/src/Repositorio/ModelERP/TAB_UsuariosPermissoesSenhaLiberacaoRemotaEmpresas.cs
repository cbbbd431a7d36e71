/*
 * Links a user permission (CodUsuariosPermissoes) to a company (CodEmpresas) for remote-release
 * password rights. Validar stores the validation type and context, runs base.Validar and then
 * writes an audit entry keyed by Cod, passing the optional pagina argument on to the audit. On
 * include and update, both codes must be nonzero; nothing here checks that they exist or are
 * unique.
 */
using Jalritor.ERP.Dominio.RegrasDeNegocio;
using Jalritor.NF_e.Entidade;
using Jalritor.Util;
using Evvavex.Util;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
	public class TAB_UsuariosPermissoesSenhaLiberacaoRemotaEmpresas : EntidadeRN, IEntidade
	{
		public void Validar(TipoDeValidacao tipoDeValidacao, DataBaseEntities db, string pagina = "")
		{
			this._tipoDeValidacao = tipoDeValidacao;
			this._db = db;

			base.Validar();

			Auditoria auditoria = new Auditoria(this._db);
			// The action word is "Excluiu" for deletions and "Gravou" for any other action.
			auditoria.Gravar(this.auditoriaAcao, $"{(this.auditoriaAcao == Auditoria.Acao.Excluiu ? "Excluiu" : "Gravou")} Permissão de senha de liberação remota empresa. [{this.Cod.ToString()}]", "UsuariosPermissoesSenhaLiberacaoRemotaEmpresas", this.Cod.ToString(), pagina);
		}

		public int Cod { get; set; }
		public int CodEmpresas { get; set; }
		public int CodUsuariosPermissoes { get; set; }

		public virtual TAB_Empresas TAB_Empresas { get; set; }
		public virtual TAB_UsuariosPermissoes TAB_UsuariosPermissoes { get; set; }

		protected override void ValidarAoIncluir()
		{
			this.AjustarCampos();
			this.ValidarCampos();
		}

		protected override void ValidarAoAtualizar()
		{
			this.AjustarCampos();
			this.ValidarCampos();
		}

		protected override void ValidarAoCancelar()
		{
		}

		protected override void ValidarAoExcluir()
		{
		}

		private void AjustarCampos()
		{

		}

		private void ValidarCampos()
		{
			// A value of 0, the int default, means the field was not filled in, and each missing
			// code adds its own message.
			if (this.CodUsuariosPermissoes == 0)
				this._inconformidades.Add(new RegraInvalida("Permissão do usuário não foi informada.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_UsuariosPermissoesSenhaLiberacaoRemotaEmpresas>(x => x.CodUsuariosPermissoes)));

			if (this.CodEmpresas == 0)
				this._inconformidades.Add(new RegraInvalida("Empresa não foi informada.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_UsuariosPermissoesSenhaLiberacaoRemotaEmpresas>(x => x.CodEmpresas)));
		}
	}
}
