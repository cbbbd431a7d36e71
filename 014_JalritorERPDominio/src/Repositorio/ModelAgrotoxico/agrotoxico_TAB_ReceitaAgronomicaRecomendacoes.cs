/*
 * Entity for a recommendation line of a prescription: quantity, area to treat and dosage, all
 * nullable, with required prescription and diagnosis keys and optional product and equipment keys.
 */
using System;
using System.Collections.Generic;
using System.Data.Entity.Spatial;

namespace Jalritor.ERP.Dominio.Repositorio.ModelAgrotoxico
{
	public partial class agrotoxico_TAB_ReceitaAgronomicaRecomendacoes
	{
		public int Cod { get; set; }
		public decimal? Quantidade { get; set; }
		public decimal? AreaTratar { get; set; }
		public decimal? Dosagem { get; set; }
		public int? CodProdutos { get; set; }
		public int CodReceitaAgronomica { get; set; }
		/// <summary>
		/// Required like CodReceitaAgronomica; a line with no diagnosis set keeps 0 here.
		/// </summary>
		public int CodReceitaDiagnosticos { get; set; }
		public int? CodEquipamentos { get; set; }

		public virtual Jalritor.ERP.Dominio.Repositorio.ModelERP.TAB_Produtos TAB_Produtos { get; set; }
		public virtual agrotoxico_TAB_Equipamentos agrotoxico_TAB_Equipamentos { get; set; }
		public virtual agrotoxico_TAB_ReceitaAgronomica agrotoxico_TAB_ReceitaAgronomica { get; set; }
		public virtual agrotoxico_TAB_ReceitaDiagnosticos agrotoxico_TAB_ReceitaDiagnosticos { get; set; }
	}
}
