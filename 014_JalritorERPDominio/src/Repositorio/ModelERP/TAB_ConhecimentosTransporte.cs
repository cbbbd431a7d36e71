/*
 * Entity of a transport document. It holds product total, weights, freight and accounting value,
 * cargo value, the ICMS, PIS, COFINS, DIFAL and FCP bases, rates and amounts, an optional
 * cancellation reason and the financial titles linked to it. The constructor starts the titles as
 * an empty set.
 */
using System;
using System.Collections.Generic;
using System.Data.Entity.Spatial;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
	public partial class TAB_ConhecimentosTransporte
	{
		public TAB_ConhecimentosTransporte()
		{
			this.TAB_FinanceiroTitulos = new HashSet<TAB_FinanceiroTitulos>();
		}

		public int Cod { get; set; }
		public decimal? ValorTotalProdutos { get; set; }
		public decimal? PesoBruto { get; set; }
		public decimal? PesoLiquido { get; set; }
		public decimal? ValorFrete { get; set; }
		public decimal? ValorBaseICMS { get; set; }
		public decimal? ValorICMS { get; set; }
		public decimal? ValorContabil { get; set; }
		public decimal? ValorCargaAverbacao { get; set; }
		/// <summary>
		/// Bases, rates and values are separate nullable columns; nothing in the entity derives one
		/// from the others.
		/// </summary>
		public decimal? AliqPis { get; set; }
		public decimal? AliqCofins { get; set; }
		public decimal? BaseCalculoPis { get; set; }
		public decimal? BaseCalculoCofins { get; set; }
		public decimal? ValorPis { get; set; }
		public decimal? ValorCofins { get; set; }
		public decimal? AliquotaDifal { get; set; }
		public decimal? ValorDiferencialAliquota { get; set; }
		public decimal? ValorDiferencialAliquotaUFDestino { get; set; }
		public decimal? ValorDiferencialAliquotaUFOrigem { get; set; }
		public decimal? ValorFCP { get; set; }
		public decimal? AliquotaFCP { get; set; }
		/// <summary>
		/// Key of TAB_Motivos; while it is null the document has no reason linked.
		/// </summary>
		public int? CodMotivoCancelamento { get; set; }

		public virtual TAB_Motivos TAB_Motivos { get; set; }
		public virtual ICollection<TAB_FinanceiroTitulos> TAB_FinanceiroTitulos { get; set; }
	}
}
