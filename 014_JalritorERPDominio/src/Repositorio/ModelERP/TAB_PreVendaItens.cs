/*
 * Entity for a pre-sale item: quantity, price, total, discount and surcharge, the per-item results
 * for ICMS, ICMS-ST, FCP-ST and IPI as rate, base and value, and links to the pre-sale, product,
 * tax rule and promotion rules.
 */
using System;
using System.Collections.Generic;
using System.Data.Entity.Spatial;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
	public partial class TAB_PreVendaItens
	{
		/// <summary>
		/// Delivery schedule items and lot rows start as empty sets, so a new item can take lots
		/// before it is saved.
		/// </summary>
		public TAB_PreVendaItens()
		{
			this.TAB_AgendamentoEntregaItens = new HashSet<TAB_AgendamentoEntregaItens>();
			this.TAB_PreVendaItensLote = new HashSet<TAB_PreVendaItensLote>();
		}

		public int Cod { get; set; }
		public decimal? Quantidade { get; set; }
		public decimal? Preco { get; set; }
		public decimal? Total { get; set; }
		public decimal? DescontoPercentual { get; set; }
		public decimal? DescontoValor { get; set; }
		public decimal? AcrescimoValor { get; set; }
		public decimal? AliquotaICMS { get; set; }
		public decimal? ValorBaseCalculoICMS { get; set; }
		public decimal? ValorICMS { get; set; }
		public decimal? AliquotaICMSST { get; set; }
		public decimal? ValorBaseCalculoICMST { get; set; }
		public decimal? ValorICMSST { get; set; }
		public decimal? AliquotaICMSFCPST { get; set; }
		public decimal? ValorBaseCalculoICMSFCPST { get; set; }
		public decimal? ValorICMSFCPST { get; set; }
		public decimal? MVA { get; set; }
		public decimal? AliquotaIPI { get; set; }
		public decimal? ValorBaseCalculoIPI { get; set; }
		public decimal? ValorIPI { get; set; }
		public decimal? ValorDescontoUnitarioRegraPromocao { get; set; }
		public int? CodRegrasICMS { get; set; }
		public int? CodRegrasPromocoes { get; set; }
		/// <summary>
		/// Both keys are nullable, so the entity can hold an item with no pre-sale or product set.
		/// </summary>
		public int? CodPreVenda { get; set; }
		public int? CodProdutos { get; set; }

		public virtual TAB_PreVenda TAB_PreVenda { get; set; }
		public virtual TAB_Produtos TAB_ProdutosKitPai { get; set; }
		public virtual TAB_RegrasICMS TAB_RegrasICMS { get; set; }
		public virtual TAB_RegrasPromocoes TAB_RegrasPromocoes { get; set; }
		/// <summary>
		/// A second link to TAB_RegrasPromocoes, separate from TAB_RegrasPromocoes above, so the
		/// same promotion table is reached through two keys.
		/// </summary>
		public virtual TAB_RegrasPromocoes TAB_RegrasPromocoes_ItemSemSaldo { get; set; }
		public virtual ICollection<TAB_AgendamentoEntregaItens> TAB_AgendamentoEntregaItens { get; set; }
		public virtual ICollection<TAB_PreVendaItensLote> TAB_PreVendaItensLote { get; set; }
	}
}
