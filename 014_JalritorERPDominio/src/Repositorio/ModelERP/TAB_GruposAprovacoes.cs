/*
 * Holds an approval group's key, an optional product group and its value-range rows.
 */
using System;
using System.Collections.Generic;
using System.Data.Entity.Spatial;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
	public partial class TAB_GruposAprovacoes
	{
		public TAB_GruposAprovacoes()
		{
			this.TAB_GruposAprovacoesFaixasValores = new HashSet<TAB_GruposAprovacoesFaixasValores>();
		}

		/// <summary>
		/// Nullable, so a group need not be tied to any product group.
		/// </summary>
		public int? CodProdutosGrupos { get; set; }
		public int Cod { get; set; }

		public virtual TAB_ProdutosGrupos TAB_ProdutosGrupos { get; set; }
		public virtual ICollection<TAB_GruposAprovacoesFaixasValores> TAB_GruposAprovacoesFaixasValores { get; set; }
	}
}
