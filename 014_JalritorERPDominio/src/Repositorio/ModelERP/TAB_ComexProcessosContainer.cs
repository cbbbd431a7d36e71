/*
 * Container of an import process, with an optional weight and a required process key.
 */
using System;
using System.Collections.Generic;
using System.Data.Entity.Spatial;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
	public partial class TAB_ComexProcessosContainer
	{
		/// <summary>
		/// Both collections, the storage charge links and the product quantities loaded into this
		/// container, start as empty sets, so they are never null on a new container.
		/// </summary>
		public TAB_ComexProcessosContainer()
		{
			this.TAB_ComexProcessosArmazenagemContainer = new HashSet<TAB_ComexProcessosArmazenagemContainer>();
			this.TAB_ComexProcessosProdutosContainer = new HashSet<TAB_ComexProcessosProdutosContainer>();
		}

		public int Cod { get; set; }
		public decimal? Peso { get; set; }
		public int CodComexProcessos { get; set; }

		public virtual TAB_ComexProcessos TAB_ComexProcessos { get; set; }
		public virtual ICollection<TAB_ComexProcessosArmazenagemContainer> TAB_ComexProcessosArmazenagemContainer { get; set; }
		public virtual ICollection<TAB_ComexProcessosProdutosContainer> TAB_ComexProcessosProdutosContainer { get; set; }
	}
}
