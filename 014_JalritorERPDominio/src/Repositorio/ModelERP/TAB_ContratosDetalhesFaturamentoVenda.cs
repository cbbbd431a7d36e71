/*
 * Billing detail of a contract with an optional value and date. CodContratos is required and
 * CodNotas optional, so a detail may have no note linked. The Contratos partial adds Validar.
 */
using System;
using System.Collections.Generic;
using System.Data.Entity.Spatial;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
	public partial class TAB_ContratosDetalhesFaturamentoVenda
	{
		public int Cod { get; set; }
		public decimal? Valor { get; set; }
		public DateTime? Data { get; set; }
		public int CodContratos { get; set; }
		public int? CodNotas { get; set; }

		public virtual TAB_Contratos TAB_Contratos { get; set; }
		public virtual TAB_Notas TAB_Notas { get; set; }
	}
}
