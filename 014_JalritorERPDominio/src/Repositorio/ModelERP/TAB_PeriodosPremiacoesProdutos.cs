/*
 * Entity for a product's award period: one required product key, plus the award rows
 * (TAB_Premiacoes) that point back to it.
 */
using System;
using System.Collections.Generic;
using System.Data.Entity.Spatial;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
	public partial class TAB_PeriodosPremiacoesProdutos
	{
		public TAB_PeriodosPremiacoesProdutos()
		{
			this.TAB_Premiacoes = new HashSet<TAB_Premiacoes>();
		}

		public int Cod { get; set; }
		public int CodProdutos { get; set; }

		public virtual TAB_Produtos TAB_Produtos { get; set; }
		public virtual ICollection<TAB_Premiacoes> TAB_Premiacoes { get; set; }
	}
}
