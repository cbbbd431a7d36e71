/*
 * Entity of one refuelling: the optional amounts Valor, ValorArla, OutrosValores, Quantidade and
 * KM, and optional keys, each with navigation, to a customer vehicle, an account, a fleet vehicle
 * and a trip; every key is nullable, so a row may carry none of them.
 */
using System;
using System.Collections.Generic;
using System.Data.Entity.Spatial;

namespace Jalritor.ERP.Dominio.Repositorio.ModelFrota
{
	public partial class frota_TAB_VeiculosAbastecimentos
	{
		public int Cod { get; set; }
		public decimal? Valor { get; set; }
		public decimal? ValorArla { get; set; }
		public decimal? OutrosValores { get; set; }
		public decimal? Quantidade { get; set; }
		public decimal? KM { get; set; }
		public int? CodClientesVeiculos { get; set; }
		public int? CodContas { get; set; }
		public int? CodVeiculos { get; set; }
		public int? CodViagens { get; set; }

		public virtual Jalritor.ERP.Dominio.Repositorio.ModelERP.TAB_ClientesVeiculos TAB_ClientesVeiculos { get; set; }
		public virtual frota_TAB_Contas frota_TAB_Contas { get; set; }
		public virtual frota_TAB_Veiculos frota_TAB_Veiculos { get; set; }
		public virtual frota_TAB_Viagens frota_TAB_Viagens { get; set; }
	}
}
