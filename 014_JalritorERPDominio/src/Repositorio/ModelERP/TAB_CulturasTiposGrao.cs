/*
 * Entity tying a grain type to a crop through the required CodCulturas and an optional CodMoedas,
 * plus the CPR contracts that reference it. When CodMoedas is null, TAB_Moedas loads as null.
 */
using System;
using System.Collections.Generic;
using System.Data.Entity.Spatial;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
	public partial class TAB_CulturasTiposGrao
	{
		public TAB_CulturasTiposGrao()
		{
			this.TAB_ContratosGraosCPR = new HashSet<TAB_ContratosGraosCPR>();
		}

		public int CodCulturas { get; set; }
		public int? CodMoedas { get; set; }
		public int Cod { get; set; }

		public virtual TAB_Culturas TAB_Culturas { get; set; }
		public virtual TAB_Moedas TAB_Moedas { get; set; }
		public virtual ICollection<TAB_ContratosGraosCPR> TAB_ContratosGraosCPR { get; set; }
	}
}
