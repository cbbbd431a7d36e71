/*
 * A product brand, with the products and promotion rules that refer to it; its description is kept
 * in another part of the class.
 */
using System;
using System.Collections.Generic;
using System.Data.Entity.Spatial;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
	public partial class TAB_ProdutosMarcas
	{
		public TAB_ProdutosMarcas()
		{
			this.TAB_Produtos = new HashSet<TAB_Produtos>();
			this.TAB_RegrasPromocoes = new HashSet<TAB_RegrasPromocoes>();
		}

		public int Cod { get; set; }

		public virtual ICollection<TAB_Produtos> TAB_Produtos { get; set; }
		public virtual ICollection<TAB_RegrasPromocoes> TAB_RegrasPromocoes { get; set; }
	}
}
