/*
 * Task configuration entity linking a CodTarefasTipos code to its ERP task type through the
 * TAB_TarefasTipos navigation.
 */
using System;
using System.Collections.Generic;
using System.Data.Entity.Spatial;

namespace Jalritor.ERP.Dominio.Repositorio.ModelCRM
{
	public partial class crm_TAB_ConfiguracoesTarefas
	{
		public int Cod { get; set; }
		public int CodTarefasTipos { get; set; }

		public virtual Jalritor.ERP.Dominio.Repositorio.ModelERP.TAB_TarefasTipos TAB_TarefasTipos { get; set; }
	}
}
