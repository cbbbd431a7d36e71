/*
 * Entity Framework entity for one component of a message template. It has a name, a component type
 * and a value, belongs to one template, and lists the DePara rows of four features that refer to
 * it.
 */
using System;
using System.Collections.Generic;
using System.Data.Entity.Spatial;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
	public partial class TAB_TemplatesMensagensComponentes
	{
		public TAB_TemplatesMensagensComponentes()
		{
			// Each of the four DePara sets starts empty on a new instance.
			this.TAB_AssinaturasEletronicasDePara = new HashSet<TAB_AssinaturasEletronicasDePara>();
			this.TAB_ConfiguradorEnvioMensagemDeParaTemplate = new HashSet<TAB_ConfiguradorEnvioMensagemDeParaTemplate>();
			this.TAB_RotinasAutomaticasAlertaFinanceiroDePara = new HashSet<TAB_RotinasAutomaticasAlertaFinanceiroDePara>();
			this.TAB_RotinasAutomaticasEnvioMensagensDePara = new HashSet<TAB_RotinasAutomaticasEnvioMensagensDePara>();
		}

		public int Cod { get; set; }
		public string Nome { get; set; }
		/// <summary>
		/// Enum from Jalritor.Util. A new instance holds the value 0 until it is set.
		/// </summary>
		public Jalritor.Util.TipoComponenteTemplate TipoComponente { get; set; }
		public int CodTemplatesMensagens { get; set; }
		public string Valor { get; set; }

		public virtual TAB_TemplatesMensagens TAB_TemplatesMensagens { get; set; }
		public virtual ICollection<TAB_AssinaturasEletronicasDePara> TAB_AssinaturasEletronicasDePara { get; set; }
		public virtual ICollection<TAB_ConfiguradorEnvioMensagemDeParaTemplate> TAB_ConfiguradorEnvioMensagemDeParaTemplate { get; set; }
		public virtual ICollection<TAB_RotinasAutomaticasAlertaFinanceiroDePara> TAB_RotinasAutomaticasAlertaFinanceiroDePara { get; set; }
		public virtual ICollection<TAB_RotinasAutomaticasEnvioMensagensDePara> TAB_RotinasAutomaticasEnvioMensagensDePara { get; set; }
	}
}
