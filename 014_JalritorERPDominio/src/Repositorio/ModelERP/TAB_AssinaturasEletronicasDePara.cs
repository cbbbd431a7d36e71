/*
 * Mapping row tying an e-signature configuration to one message template component, both through
 * required codes with matching navigations.
 */
using System;
using System.Collections.Generic;
using System.Data.Entity.Spatial;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
	public partial class TAB_AssinaturasEletronicasDePara
	{
		public int Cod { get; set; }
		public int CodAssinaturasEletronicasConfiguracoes { get; set; }
		public int CodTemplatesMensagensComponentes { get; set; }

		public virtual TAB_AssinaturasEletronicasConfiguracoes TAB_AssinaturasEletronicasConfiguracoes { get; set; }
		public virtual TAB_TemplatesMensagensComponentes TAB_TemplatesMensagensComponentes { get; set; }
	}
}
