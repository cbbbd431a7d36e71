/*
 * Product line of an import process: unit value and original unit value, quantity, Saldo, total,
 * ICMS and IPI rates and weight, all nullable, plus required process and product keys.
 */
using System;
using System.Collections.Generic;
using System.Data.Entity.Spatial;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
	public partial class TAB_ComexProcessosProdutos
	{
		/// <summary>
		/// Its four collections (apportioned expenses, container quantities, LI entries and invoice
		/// items) start as empty sets, so a new line can take children without null checks.
		/// </summary>
		public TAB_ComexProcessosProdutos()
		{
			this.TAB_ComexProcessosDespesasProdutosRateio = new HashSet<TAB_ComexProcessosDespesasProdutosRateio>();
			this.TAB_ComexProcessosProdutosContainer = new HashSet<TAB_ComexProcessosProdutosContainer>();
			this.TAB_ComexProcessosProdutosLI = new HashSet<TAB_ComexProcessosProdutosLI>();
			this.TAB_NotasItens = new HashSet<TAB_NotasItens>();
		}

		public int Cod { get; set; }
		public decimal? ValorUnitario { get; set; }
		public decimal? ValorUnitarioOriginal { get; set; }
		public decimal? Quantidade { get; set; }
		/// <summary>
		/// Saldo and Quantidade are separate columns; this class does not keep either one in step
		/// with the other.
		/// </summary>
		public decimal? Saldo { get; set; }
		public decimal? ValorTotal { get; set; }
		public decimal? PercentualAliquotaICMS { get; set; }
		public decimal? PercentualAliquotaIPI { get; set; }
		public decimal? Peso { get; set; }
		public int CodComexProcessos { get; set; }
		public int CodProdutos { get; set; }

		public virtual TAB_ComexProcessos TAB_ComexProcessos { get; set; }
		public virtual TAB_Produtos TAB_Produtos { get; set; }
		public virtual ICollection<TAB_ComexProcessosDespesasProdutosRateio> TAB_ComexProcessosDespesasProdutosRateio { get; set; }
		public virtual ICollection<TAB_ComexProcessosProdutosContainer> TAB_ComexProcessosProdutosContainer { get; set; }
		public virtual ICollection<TAB_ComexProcessosProdutosLI> TAB_ComexProcessosProdutosLI { get; set; }
		public virtual ICollection<TAB_NotasItens> TAB_NotasItens { get; set; }
	}
}
