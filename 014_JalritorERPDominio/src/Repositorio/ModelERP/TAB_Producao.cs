/*
 * Entity for a production run of a finished product, with its quantity, company and lot rows.
 */
using System;
using System.Collections.Generic;
using System.Data.Entity.Spatial;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
	public partial class TAB_Producao
	{
		/// <summary>
		/// Lot rows start as an empty set, so lots can be added to a new run before it is saved.
		/// </summary>
		public TAB_Producao()
		{
			this.TAB_ProducaoLote = new HashSet<TAB_ProducaoLote>();
		}

		public int Cod { get; set; }
		public decimal? QuantidadeProdutoPronto { get; set; }
		public int? CodEmpresas { get; set; }
		public int? CodProdutoPronto { get; set; }

		public virtual TAB_Empresas TAB_Empresas { get; set; }
		public virtual TAB_Produtos TAB_Produtos_Pronto { get; set; }
		public virtual ICollection<TAB_ProducaoLote> TAB_ProducaoLote { get; set; }
	}
}
