/*
 * Entity row of one provider message: its IdMensagemMeta, content, error text, MensagemRecebida
 * flag, file path and name, and send date. It has optional links to a user, a contact, a template
 * and a provider configuration.
 */
using System;
using System.Collections.Generic;
using System.Data.Entity.Spatial;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
	public partial class TAB_MensagensProvedores
	{
		public int Cod { get; set; }
		public string IdMensagemMeta { get; set; }
		public string ConteudoMensagem { get; set; }
		public string Erro { get; set; }
		public bool MensagemRecebida { get; set; }
		public string CaminhoArquivo { get; set; }
		/// <summary>
		/// DataEnvio is the only required date, and every key below is nullable.
		/// </summary>
		public DateTime DataEnvio { get; set; }
		public string NomeArquivo { get; set; }
		public int? CodUsuarios { get; set; }
		public int? CodProvedoresContatos { get; set; }
		public int? CodTemplatesMensagens { get; set; }
		public int? CodConfiguradorProvedores { get; set; }

		public virtual TAB_ConfiguradorProvedores TAB_ConfiguradorProvedores { get; set; }
		public virtual TAB_ProvedoresContatos TAB_ProvedoresContatos { get; set; }
		public virtual TAB_TemplatesMensagens TAB_TemplatesMensagens { get; set; }
		public virtual TAB_Usuarios TAB_Usuarios { get; set; }
	}
}
