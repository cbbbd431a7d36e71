/*
 * Key and money columns of a billing authorisation item. All values are nullable decimals, so C#
 * arithmetic on them yields null when any operand is null unless the caller coalesces first.
 */
using System;
using System.Collections.Generic;
using System.Data.Entity.Spatial;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
	public partial class TAB_AutorizacaoFaturamentoNewItens
	{
		public int Cod { get; set; }
		public decimal? ValorTotal { get; set; }
		public decimal? ValorUnitario { get; set; }
		public decimal? ValorUnitarioCompraFixacao { get; set; }
		public decimal? ValorFunrural { get; set; }
		public decimal? ValorSenar { get; set; }
		public decimal? ValorSenarCompraFixacao { get; set; }
		public decimal? ValorRoyalties { get; set; }
		public decimal? ValorLiquido { get; set; }
	}
}
