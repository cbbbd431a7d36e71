/*
 * Entity for one component product of a production, with its quantity, average cost, optional user
 * and its lot rows.
 */
using System;
using System.Collections.Generic;
using System.Data.Entity.Spatial;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
	public partial class TAB_ProducoesComponentes
	{
		/// <summary>
		/// Lot rows start empty, so a component can take lots before it is saved.
		/// </summary>
		public TAB_ProducoesComponentes()
		{
			this.TAB_ProducoesComponentesLote = new HashSet<TAB_ProducoesComponentesLote>();
		}

		public int Cod { get; set; }
		public decimal? Quantidade { get; set; }
		public decimal? CustoMedio { get; set; }
		public int? CodProducoes { get; set; }
		public int? CodUsuarios { get; set; }
		public int? CodProdutos { get; set; }

		public virtual TAB_Producoes TAB_Producoes { get; set; }
		public virtual TAB_Produtos TAB_Produtos { get; set; }
		public virtual TAB_Usuarios TAB_Usuarios { get; set; }
		public virtual ICollection<TAB_ProducoesComponentesLote> TAB_ProducoesComponentesLote { get; set; }
	}
}
