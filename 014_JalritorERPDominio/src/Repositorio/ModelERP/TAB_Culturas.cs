/*
 * Crop entity's key and links: Cod, an optional CustoHA, optional codes for a seed species and a
 * crop type with their navigations, and the collections of rows that point at the crop. The other
 * partial halves of TAB_Culturas add Descricao, validation and IEntidade to this same class.
 */
using System;
using System.Collections.Generic;
using System.Data.Entity.Spatial;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
	public partial class TAB_Culturas
	{
		/// <summary>
		/// Every collection starts as an empty HashSet, so code can add related rows to a new crop
		/// before saving without a null check.
		/// </summary>
		public TAB_Culturas()
		{
			this.TAB_CidadesCulturas = new HashSet<TAB_CidadesCulturas>();
			this.TAB_ClientesAreas = new HashSet<TAB_ClientesAreas>();
			this.TAB_ClientesVisitas = new HashSet<TAB_ClientesVisitas>();
			this.TAB_CulturasGrupos = new HashSet<TAB_CulturasGrupos>();
			this.TAB_CulturasIntegracoes = new HashSet<TAB_CulturasIntegracoes>();
			this.TAB_CulturasTiposGrao = new HashSet<TAB_CulturasTiposGrao>();
			this.TAB_ProdutosGraos = new HashSet<TAB_ProdutosGraos>();
			// agrotoxico_TAB_Receita is typed from the ModelAgrotoxico namespace, so this entity
			// reaches across both model namespaces.
			this.agrotoxico_TAB_Receita = new HashSet<Jalritor.ERP.Dominio.Repositorio.ModelAgrotoxico.agrotoxico_TAB_Receita>();
		}

		public int Cod { get; set; }
		public decimal? CustoHA { get; set; }
		/// <summary>
		/// Both codes are nullable, so TAB_EspeciesSementes and TAB_CulturasTipos can be null even
		/// after loading.
		/// </summary>
		public int? CodEspeciesSementes { get; set; }
		public int? CodCulturasTipos { get; set; }

		public virtual TAB_CulturasTipos TAB_CulturasTipos { get; set; }
		public virtual TAB_EspeciesSementes TAB_EspeciesSementes { get; set; }
		public virtual ICollection<TAB_CidadesCulturas> TAB_CidadesCulturas { get; set; }
		public virtual ICollection<TAB_ClientesAreas> TAB_ClientesAreas { get; set; }
		public virtual ICollection<TAB_ClientesVisitas> TAB_ClientesVisitas { get; set; }
		public virtual ICollection<TAB_CulturasGrupos> TAB_CulturasGrupos { get; set; }
		public virtual ICollection<TAB_CulturasIntegracoes> TAB_CulturasIntegracoes { get; set; }
		public virtual ICollection<TAB_CulturasTiposGrao> TAB_CulturasTiposGrao { get; set; }
		public virtual ICollection<TAB_ProdutosGraos> TAB_ProdutosGraos { get; set; }
		public virtual ICollection<Jalritor.ERP.Dominio.Repositorio.ModelAgrotoxico.agrotoxico_TAB_Receita> agrotoxico_TAB_Receita { get; set; }
	}
}
