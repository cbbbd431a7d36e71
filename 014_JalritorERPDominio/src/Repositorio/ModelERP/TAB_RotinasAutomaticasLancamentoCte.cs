// Entity class written from its map (TAB_RotinasAutomaticasLancamentoCteMap.cs) and its users.
using System;
using System.Collections.Generic;
using System.Data.Entity.Spatial;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
	public partial class TAB_RotinasAutomaticasLancamentoCte
	{
		public int Cod { get; set; }
		public int CodPlanoContas { get; set; }
		public int CodNaturezaOperacao { get; set; }

		public virtual TAB_ContabilidadePlanoContas TAB_ContabilidadePlanoContas { get; set; }
		public virtual TAB_NaturezaOperacao TAB_NaturezaOperacao { get; set; }
	}
}
