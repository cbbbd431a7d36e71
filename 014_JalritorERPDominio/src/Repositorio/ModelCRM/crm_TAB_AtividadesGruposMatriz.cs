// Entity class written from its map (crm_TAB_AtividadesGruposMatrizMap.cs) and its users.
using System;
using System.Collections.Generic;
using System.Data.Entity.Spatial;

namespace Jalritor.ERP.Dominio.Repositorio.ModelCRM
{
	public partial class crm_TAB_AtividadesGruposMatriz
	{
		public crm_TAB_AtividadesGruposMatriz()
		{
			this.crm_TAB_AtividadesGruposMatrizCriteriosEntrada = new HashSet<crm_TAB_AtividadesGruposMatrizCriteriosEntrada>();
			this.crm_TAB_AtividadesGruposMatrizCriteriosSaida = new HashSet<crm_TAB_AtividadesGruposMatrizCriteriosSaida>();
		}

		public int Cod { get; set; }
		public int CodAtividadesGrupos { get; set; }
		public string Descricao { get; set; }

		public virtual crm_TAB_AtividadesGrupos crm_TAB_AtividadesGrupos { get; set; }
		public virtual ICollection<crm_TAB_AtividadesGruposMatrizCriteriosEntrada> crm_TAB_AtividadesGruposMatrizCriteriosEntrada { get; set; }
		public virtual ICollection<crm_TAB_AtividadesGruposMatrizCriteriosSaida> crm_TAB_AtividadesGruposMatrizCriteriosSaida { get; set; }
	}
}
