// Entity class written from its map (DAL_Mapping_Custom_ModelERP3.cs) and its users.
using System;
using System.Collections.Generic;
using System.Data.Entity.Spatial;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
	public partial class TAB_TarefasTempos
	{
		public int Cod { get; set; }
		public int CodTarefas { get; set; }

		public virtual TAB_Tarefas TAB_Tarefas { get; set; }
	}
}
