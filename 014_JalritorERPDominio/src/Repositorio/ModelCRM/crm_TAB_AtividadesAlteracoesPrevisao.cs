/*
 * Entity row tied to one activity through the required CodAtividades, with a crm_TAB_Atividades
 * navigation EF can load on demand.
 */
using System;
using System.Collections.Generic;
using System.Data.Entity.Spatial;

namespace Jalritor.ERP.Dominio.Repositorio.ModelCRM
{
	public partial class crm_TAB_AtividadesAlteracoesPrevisao
	{
		public int Cod { get; set; }
		public int CodAtividades { get; set; }

		public virtual crm_TAB_Atividades crm_TAB_Atividades { get; set; }
	}
}
