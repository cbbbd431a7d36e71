// Members of crm_TAB_Atividades that the Azure DevOps work item integration reads; the map leaves
// them to EF's conventions (a column of the same name).
using System;

namespace Jalritor.ERP.Dominio.Repositorio.ModelCRM
{
	public partial class crm_TAB_Atividades
	{
		public string Titulo { get; set; }
		public DateTime? DataAbertura { get; set; }
		public DateTime? DataPrevisao { get; set; }
	}
}
