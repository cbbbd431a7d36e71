/*
 * Settings of a message provider: its type, environment, credentials and default reply. The entity
 * links to the signature, sending, routine and template records that refer to it. The constructor
 * starts each navigation collection as an empty HashSet, so callers can add to them before the
 * entity is saved. Validar stores the operation and context in the EntidadeRN fields first and
 * only then runs the parameterless Validar, so that run sees both.
 */
using System;
using System.Collections.Generic;
using System.Data.Entity.Spatial;
using Jalritor.ERP.Dominio.RegrasDeNegocio;
using Jalritor.Util;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
	public partial class TAB_ConfiguradorProvedores : EntidadeRN
	{
		public TAB_ConfiguradorProvedores()
		{
			this.TAB_AssinaturasEletronicasConfiguracoesMensagens = new HashSet<TAB_AssinaturasEletronicasConfiguracoesMensagens>();
			this.TAB_ConfiguradorEnvioMensagem = new HashSet<TAB_ConfiguradorEnvioMensagem>();
			this.TAB_MensagensProvedores = new HashSet<TAB_MensagensProvedores>();
			this.TAB_RotinasAutomaticasAlertaFinanceiro = new HashSet<TAB_RotinasAutomaticasAlertaFinanceiro>();
			this.TAB_RotinasAutomaticasEnvioMensagens = new HashSet<TAB_RotinasAutomaticasEnvioMensagens>();
			this.TAB_TemplatesMensagens = new HashSet<TAB_TemplatesMensagens>();
			this.TAB_TemplatesMensagensProvedores = new HashSet<TAB_TemplatesMensagensProvedores>();
		}

		public int Cod { get; set; }
		public Jalritor.Util.TipoProvedor TipoProvedor { get; set; }
		public bool HabilitarEnvioSMSLongo { get; set; }
		public string Descricao { get; set; }
		public TipoAmbienteProvedor TipoAmbiente { get; set; }
		public string Token { get; set; }
		public string Usuario { get; set; }
		public string Senha { get; set; }
		public string PhoneNumberId { get; set; }
		public string WhatsappBusinessId { get; set; }
		public string AccessToken { get; set; }
		public string IdAplicativo { get; set; }
		public string RespostaPadrao { get; set; }

		/// <summary>
		/// The properties are virtual, so EF can load these related records on first access when
		/// lazy loading is on.
		/// </summary>
		public virtual ICollection<TAB_AssinaturasEletronicasConfiguracoesMensagens> TAB_AssinaturasEletronicasConfiguracoesMensagens { get; set; }
		public virtual ICollection<TAB_ConfiguradorEnvioMensagem> TAB_ConfiguradorEnvioMensagem { get; set; }
		public virtual ICollection<TAB_MensagensProvedores> TAB_MensagensProvedores { get; set; }
		public virtual ICollection<TAB_RotinasAutomaticasAlertaFinanceiro> TAB_RotinasAutomaticasAlertaFinanceiro { get; set; }
		public virtual ICollection<TAB_RotinasAutomaticasEnvioMensagens> TAB_RotinasAutomaticasEnvioMensagens { get; set; }
		public virtual ICollection<TAB_TemplatesMensagens> TAB_TemplatesMensagens { get; set; }
		public virtual ICollection<TAB_TemplatesMensagensProvedores> TAB_TemplatesMensagensProvedores { get; set; }

		/// <summary>
		/// Runs the entity's validation for the operation before the caller saves it.
		/// </summary>
		public void Validar(TipoDeValidacao tipoDeValidacao, DataBaseEntities db)
		{
			// Unlike TAB_ConfiguradorGeralNCMFundoReformaRS.Validar, db has no default here, so
			// each caller must pass a context.
			_tipoDeValidacao = tipoDeValidacao;
			_db = db;
			Validar();
		}
	}
}
