/*
 * A priority with its description, plus the activities, priority changes and matrix exit criteria
 * that refer to it.
 */
using System;
using System.Collections.Generic;
using System.Data.Entity.Spatial;

namespace Jalritor.ERP.Dominio.Repositorio.ModelCRM
{
	public partial class crm_TAB_AtividadesPrioridades
	{
		/// <summary>
		/// The three collections start empty, so a new priority can take related rows without a
		/// null check; EF fills them when loading.
		/// </summary>
		public crm_TAB_AtividadesPrioridades()
		{
			this.crm_TAB_Atividades = new HashSet<crm_TAB_Atividades>();
			this.crm_TAB_AtividadesAlteracoesPrioridades = new HashSet<crm_TAB_AtividadesAlteracoesPrioridades>();
			this.crm_TAB_AtividadesGruposMatrizCriteriosSaida = new HashSet<crm_TAB_AtividadesGruposMatrizCriteriosSaida>();
		}

		public int Cod { get; set; }
		public string Descricao { get; set; }

		public virtual ICollection<crm_TAB_Atividades> crm_TAB_Atividades { get; set; }
		public virtual ICollection<crm_TAB_AtividadesAlteracoesPrioridades> crm_TAB_AtividadesAlteracoesPrioridades { get; set; }
		public virtual ICollection<crm_TAB_AtividadesGruposMatrizCriteriosSaida> crm_TAB_AtividadesGruposMatrizCriteriosSaida { get; set; }
	}
}
