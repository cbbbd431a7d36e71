/*
 * Core of the TAB_AurynCamposJSON entity: its Cod and the checklist objects that reference it, a
 * set the constructor starts empty.
 */
using System;
using System.Collections.Generic;
using System.Data.Entity.Spatial;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
	public partial class TAB_AurynCamposJSON
	{
		public TAB_AurynCamposJSON()
		{
			this.TAB_AurynConfiguracoesCheckListObjetos = new HashSet<TAB_AurynConfiguracoesCheckListObjetos>();
		}

		public int Cod { get; set; }

		public virtual ICollection<TAB_AurynConfiguracoesCheckListObjetos> TAB_AurynConfiguracoesCheckListObjetos { get; set; }
	}
}
