/*
 * Join row tying one TAB_ObjetosConfiguracaoCheckList to one TAB_AurynCamposJSON through two
 * required foreign keys, each with a matching virtual navigation property.
 */
using System;
using System.Collections.Generic;
using System.Data.Entity.Spatial;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
	public partial class TAB_AurynConfiguracoesCheckListObjetos
	{
		public int Cod { get; set; }
		public int CodObjetosConfiguracaoCheckList { get; set; }
		public int CodAurynCamposJSON { get; set; }

		public virtual TAB_AurynCamposJSON TAB_AurynCamposJSON { get; set; }
		public virtual TAB_ObjetosConfiguracaoCheckList TAB_ObjetosConfiguracaoCheckList { get; set; }
	}
}
