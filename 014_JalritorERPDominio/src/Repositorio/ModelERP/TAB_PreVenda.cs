/*
 * Entity for a pre-sale document with its freight, total and discount amounts, a cancellation
 * reason key, an optional fiscal printer key and its child collections.
 */
using System;
using System.Collections.Generic;
using System.Data.Entity.Spatial;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
	public partial class TAB_PreVenda
	{
		/// <summary>
		/// Every child collection starts as an empty set, so items, files or schedules can be added
		/// to a new pre-sale without null checks.
		/// </summary>
		public TAB_PreVenda()
		{
			this.TAB_AgendamentoEntregas = new HashSet<TAB_AgendamentoEntregas>();
			this.TAB_PedidosPreVenda = new HashSet<TAB_PedidosPreVenda>();
			this.TAB_PreVendaArquivos = new HashSet<TAB_PreVendaArquivos>();
			this.TAB_PreVendaDevolucaoItens = new HashSet<TAB_PreVendaDevolucaoItens>();
			this.TAB_PreVendaItens = new HashSet<TAB_PreVendaItens>();
		}

		public int Cod { get; set; }
		public decimal? ValorFrete { get; set; }
		public decimal? TotalVenda { get; set; }
		public decimal? ValorDesconto { get; set; }
		/// <summary>
		/// Non-nullable, so a new instance holds 0 here until a value is set.
		/// </summary>
		public int CodMotivoCancelamento { get; set; }
		public int? CodECF { get; set; }

		/// <summary>
		/// The fiscal printer type comes from the ModelPAF model, so this link crosses into that
		/// namespace.
		/// </summary>
		public virtual Jalritor.ERP.Dominio.Repositorio.ModelPAF.paf_TAB_ECF TAB_ECF { get; set; }
		public virtual TAB_Motivos TAB_Motivos { get; set; }
		public virtual ICollection<TAB_AgendamentoEntregas> TAB_AgendamentoEntregas { get; set; }
		public virtual ICollection<TAB_PedidosPreVenda> TAB_PedidosPreVenda { get; set; }
		public virtual ICollection<TAB_PreVendaArquivos> TAB_PreVendaArquivos { get; set; }
		public virtual ICollection<TAB_PreVendaDevolucaoItens> TAB_PreVendaDevolucaoItens { get; set; }
		public virtual ICollection<TAB_PreVendaItens> TAB_PreVendaItens { get; set; }
	}
}
