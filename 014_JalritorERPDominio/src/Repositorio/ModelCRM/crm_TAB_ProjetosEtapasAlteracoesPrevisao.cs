/*
 * Records a change to a project stage's forecast date with the same fields and rules as the
 * project-level change record, but tied to a stage. Insert and update require a stage, a reason
 * and a new forecast date, and the remaining hooks do nothing.
 */
using System;
using System.ComponentModel.DataAnnotations.Schema;
using System.Data.Entity;
using System.Diagnostics.CodeAnalysis;
using Jalritor.ERP.Dominio.RegrasDeNegocio;
using Jalritor.Util.UI;

namespace Jalritor.ERP.Dominio.Repositorio.ModelCRM
{
	public class crm_TAB_ProjetosEtapasAlteracoesPrevisao : EntidadeRN, IEntidade
	{
		public int Cod { get; set; }
		public int CodProjetosEtapas { get; set; }
		public int CodUsuarios { get; set; }
		public DateTime DataAlteracao { get; set; }
		public DateTime NovaDataPrevisao { get; set; }
		public DateTime? AntigaDataPrevisao { get; set; }
		public string Motivo { get; set; }

		public virtual crm_TAB_ProjetosEtapas crm_TAB_ProjetosEtapas { get; set; }

		public void Validar(Util.TipoDeValidacao tipoDeValidacao, DataBaseEntities db)
		{
			_tipoDeValidacao = tipoDeValidacao;
			_db = db;
			Validar();
		}

		protected override void ValidarAoIncluir()
		{
			AjustarCampos();
			ValidarCampos();
			ValidarRegistroDuplicado();
		}

		protected override void ValidarAoAtualizar()
		{
			AjustarCampos();
			ValidarCampos();
			ValidarRegistroDuplicado();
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
			// A zero stage code is accepted when the stage navigation object is set, which covers
			// a change attached to its stage before the key is known.
			if (Evvavex.Util.ConversorHelper.Int(this.CodProjetosEtapas) == 0 && this.crm_TAB_ProjetosEtapas == null)
				_inconformidades.Add(new RegraInvalida("Código da Etapa não informado.", Evvavex.Util.ReflectionHelper.RecuperaNomeDaPropriedade<crm_TAB_ProjetosEtapasAlteracoesPrevisao>(x => x.CodProjetosEtapas)));

			if (string.IsNullOrEmpty(this.Motivo))
				_inconformidades.Add(new RegraInvalida("Motivo não informado.", Evvavex.Util.ReflectionHelper.RecuperaNomeDaPropriedade<crm_TAB_ProjetosEtapasAlteracoesPrevisao>(x => x.Motivo)));

			// An unassigned DateTime equals DateTime.MinValue, so this rejects a forecast that was
			// never filled in.
			if (NovaDataPrevisao == DateTime.MinValue)
				_inconformidades.Add(new RegraInvalida("Data de Previsão não informada.", "DataPrevisao"));
		}

		private void ValidarRegistroDuplicado()
		{
		}
	}
}
