/*
 * Entity Framework entity that links a message template to a provider configuration. Both keys are
 * required, and each has its own navigation.
 */
using System;
using System.Collections.Generic;
using System.Data.Entity.Spatial;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
	public partial class TAB_TemplatesMensagensProvedores
	{
		public int Cod { get; set; }
		public int CodTemplatesMensagens { get; set; }
		public int CodConfiguradorProvedores { get; set; }

		public virtual TAB_ConfiguradorProvedores TAB_ConfiguradorProvedores { get; set; }
		public virtual TAB_TemplatesMensagens TAB_TemplatesMensagens { get; set; }
	}
}
