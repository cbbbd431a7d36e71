/*
 * Entity row breaking the purchase cost of one stock ledger movement into unit value, freight,
 * taxes, discounts and import charges. Each component is its own nullable column.
 */
using System;
using System.Collections.Generic;
using System.Data.Entity.Spatial;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
	public partial class TAB_KardexHistoricosCustos
	{
		public int Cod { get; set; }
		/// <summary>
		/// Adding nullable decimals gives null if any term is null. For example, ValorUnitario 10
		/// plus a null ValorFrete is null, so a total over these fields needs ?? 0 on each term.
		/// </summary>
		public decimal? ValorUnitario { get; set; }
		public decimal? ValorFrete { get; set; }
		public decimal? ValorFreteCTE { get; set; }
		public decimal? ValorIPI { get; set; }
		public decimal? ValorDespesasAcessorias { get; set; }
		public decimal? ValorSubstituicaoTributaria { get; set; }
		public decimal? ValorSubstituicaoTributariaDiminuirCusto { get; set; }
		public decimal? ValorFCPST { get; set; }
		public decimal? ValorGuiaST { get; set; }
		public decimal? ValorGuiaFCPST { get; set; }
		public decimal? ValorDiferencialAliquota { get; set; }
		public decimal? ValorDesconto { get; set; }
		public decimal? ValorAbatimento { get; set; }
		public decimal? ValorICM { get; set; }
		public decimal? ValorPIS { get; set; }
		public decimal? ValorCOFINS { get; set; }
		public decimal? ValorCOFINSImportacao { get; set; }
		public decimal? ValorDescontoProcessoImportacao { get; set; }
		public decimal? OutrosValoresAdicionaisCompra { get; set; }
		public decimal? ValorII { get; set; }
		/// <summary>
		/// CodKardex is required, unlike the cost fields, so every history row belongs to a
		/// movement.
		/// </summary>
		public int CodKardex { get; set; }

		public virtual TAB_Kardex TAB_Kardex { get; set; }
	}
}
