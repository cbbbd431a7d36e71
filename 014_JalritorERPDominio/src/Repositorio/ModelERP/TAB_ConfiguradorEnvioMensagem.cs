// Entity class written from its map (TAB_ConfiguradorEnvioMensagemMap.cs) and its users.
using System;
using System.Collections.Generic;
using System.Data.Entity.Spatial;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
	public partial class TAB_ConfiguradorEnvioMensagem
	{
		public TAB_ConfiguradorEnvioMensagem()
		{
			this.TAB_Alertas = new HashSet<TAB_Alertas>();
			this.TAB_ConfiguradorEnvioMensagemDeParaTemplate = new HashSet<TAB_ConfiguradorEnvioMensagemDeParaTemplate>();
		}

		public int Cod { get; set; }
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
	}
}
