/*
 * Configurator that groups specific fields and is referenced by products and CRM activity groups;
 * the constructor gives all three collections empty sets, so they can be filled before EF loads or
 * saves them.
 */
using System;
using System.Collections.Generic;
using System.Data.Entity.Spatial;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
	public partial class TAB_CamposEspecificosConfigurador
	{
		public TAB_CamposEspecificosConfigurador()
		{
			this.TAB_CamposEspecificos = new HashSet<TAB_CamposEspecificos>();
			this.TAB_Produtos = new HashSet<TAB_Produtos>();
			this.crm_TAB_AtividadesGrupos = new HashSet<Jalritor.ERP.Dominio.Repositorio.ModelCRM.crm_TAB_AtividadesGrupos>();
		}

		public int Cod { get; set; }

		public virtual ICollection<TAB_CamposEspecificos> TAB_CamposEspecificos { get; set; }
		public virtual ICollection<TAB_Produtos> TAB_Produtos { get; set; }
		public virtual ICollection<Jalritor.ERP.Dominio.Repositorio.ModelCRM.crm_TAB_AtividadesGrupos> crm_TAB_AtividadesGrupos { get; set; }
	}
}
