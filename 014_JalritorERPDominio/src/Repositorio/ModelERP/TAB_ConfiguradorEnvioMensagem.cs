/*
 * Message-sending configuration. It holds the message text, or an SQL-driven template with its
 * data source, plus attachment flags for an invoice's DANFE, boletos, delivery order and custom
 * print. It links to a company, report file, template and provider, and has the alerts and
 * template mappings that use it.
 */
using System;
using Jalritor.ERP.Dominio.RegrasDeNegocio;
using Jalritor.Util;
using System.Collections.Generic;
using System.Data.Entity.Spatial;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
	public partial class TAB_ConfiguradorEnvioMensagem : EntidadeRN
	{
		/// <summary>
		/// Alerts and template mappings start as empty sets, so a new configuration can take them
		/// without null checks.
		/// </summary>
		public TAB_ConfiguradorEnvioMensagem()
		{
			this.TAB_Alertas = new HashSet<TAB_Alertas>();
			this.TAB_ConfiguradorEnvioMensagemDeParaTemplate = new HashSet<TAB_ConfiguradorEnvioMensagemDeParaTemplate>();
		}

		public int Cod { get; set; }
		public string TextoMensagem { get; set; }
		/// <summary>
		/// TipoConteudoMensagem is the only non-nullable enum here, so when unset it holds the
		/// enum's zero value, while FonteDados may be null.
		/// </summary>
		public TipoConteudoMensagem TipoConteudoMensagem { get; set; }
		public string ConsultaSQLTemplate { get; set; }
		public FonteDadosTemplate? FonteDados { get; set; }
		public int? CodStatusFinalidade { get; set; }
		public bool? EnviarDanfeNota { get; set; }
		public bool? EnviarBoletosNota { get; set; }
		public bool? EnviarOrdemEntregaNota { get; set; }
		public bool? EnviarImpressaoPersonalizada { get; set; }
		public int? CodEmpresas { get; set; }
		public int? CodImpressaoGeradorRelatorioArquivos { get; set; }
		public int? CodTemplatesMensagens { get; set; }
		public int? CodConfiguradorProvedores { get; set; }

		public virtual TAB_ConfiguradorProvedores TAB_ConfiguradorProvedores { get; set; }
		public virtual TAB_Empresas TAB_Empresas { get; set; }
		public virtual TAB_GeradorRelatoriosArquivos TAB_GeradorRelatoriosArquivos { get; set; }
		public virtual TAB_TemplatesMensagens TAB_TemplatesMensagens { get; set; }
		public virtual ICollection<TAB_Alertas> TAB_Alertas { get; set; }
		public virtual ICollection<TAB_ConfiguradorEnvioMensagemDeParaTemplate> TAB_ConfiguradorEnvioMensagemDeParaTemplate { get; set; }

		/// <summary>
		/// Runs the entity's validation for the operation before the caller saves it.
		/// </summary>
		public void Validar(TipoDeValidacao tipoDeValidacao, DataBaseEntities db = null)
		{
			// db defaults to null. The kind and the context go into the EntidadeRN fields first
			// because the inherited Validar() takes no arguments.
			_tipoDeValidacao = tipoDeValidacao;
			_db = db;
			Validar();
		}
	}
}
