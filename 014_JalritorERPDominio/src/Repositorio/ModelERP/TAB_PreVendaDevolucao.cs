/*
 * Entity for a pre-sale return with its returned item rows; the constructor starts that collection
 * empty, so items can be added before saving.
 */
using System;
using System.Collections.Generic;
using System.Data.Entity.Spatial;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
	public partial class TAB_PreVendaDevolucao
	{
		public TAB_PreVendaDevolucao()
		{
			this.TAB_PreVendaDevolucaoItens = new HashSet<TAB_PreVendaDevolucaoItens>();
		}

		public int Cod { get; set; }

		public virtual ICollection<TAB_PreVendaDevolucaoItens> TAB_PreVendaDevolucaoItens { get; set; }
	}
}
