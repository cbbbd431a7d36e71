/*
 * Entity linking a crop to a product group; both keys are required. It holds ValorBaixa,
 * ValorMedia and ValorAlta, each of which may be null.
 */
using System;
using System.Collections.Generic;
using System.Data.Entity.Spatial;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
	public partial class TAB_CulturasGrupos
	{
		public int Cod { get; set; }
		public decimal? ValorBaixa { get; set; }
		public decimal? ValorMedia { get; set; }
		public decimal? ValorAlta { get; set; }
		public int CodCulturas { get; set; }
		public int CodProdutosGrupos { get; set; }

		public virtual TAB_Culturas TAB_Culturas { get; set; }
		public virtual TAB_ProdutosGrupos TAB_ProdutosGrupos { get; set; }
	}
}
