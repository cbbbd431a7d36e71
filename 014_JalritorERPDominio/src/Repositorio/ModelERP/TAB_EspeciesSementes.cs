/*
 * Entity Framework entity for a seed species. The constructor starts its TAB_Culturas and
 * TAB_ProdutosGraos sets empty, and CodCulturasTipos may be null. Another partial adds Descricao,
 * NomeCientifico and the AreaMaxima columns.
 */
using System;
using System.Collections.Generic;
using System.Data.Entity.Spatial;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
	public partial class TAB_EspeciesSementes
	{
		public TAB_EspeciesSementes()
		{
			this.TAB_Culturas = new HashSet<TAB_Culturas>();
			this.TAB_ProdutosGraos = new HashSet<TAB_ProdutosGraos>();
		}

		public int Cod { get; set; }
		public int? CodCulturasTipos { get; set; }

		public virtual TAB_CulturasTipos TAB_CulturasTipos { get; set; }
		public virtual ICollection<TAB_Culturas> TAB_Culturas { get; set; }
		public virtual ICollection<TAB_ProdutosGraos> TAB_ProdutosGraos { get; set; }
	}
}
