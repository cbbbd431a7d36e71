/*
 * Delivery schedule item that ties a pre-sale item and a product to one delivery schedule, with
 * nullable Quantidade and Reagendado amounts. It can point to another item of the same type as its
 * origin, and the Origens collection holds the items that point back to it.
 */
using System;
using System.Collections.Generic;
using System.Data.Entity.Spatial;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
	public partial class TAB_AgendamentoEntregaItens
	{
		public TAB_AgendamentoEntregaItens()
		{
			this.TAB_AgendamentoEntregaItens_Origens = new HashSet<TAB_AgendamentoEntregaItens>();
		}

		public int Cod { get; set; }
		public decimal? Quantidade { get; set; }
		public decimal? Reagendado { get; set; }
		public int CodPreVendaItens { get; set; }
		/// <summary>
		/// Null marks an item with no origin; when set, it refers to another row of this same
		/// entity.
		/// </summary>
		public int? CodAgendamentoEntregaItensOrigem { get; set; }
		public int CodAgendamentoEntregas { get; set; }
		public int CodProdutos { get; set; }

		public virtual TAB_AgendamentoEntregaItens TAB_AgendamentoEntregaItens_Origem { get; set; }
		public virtual TAB_AgendamentoEntregas TAB_AgendamentoEntregas { get; set; }
		public virtual TAB_PreVendaItens TAB_PreVendaItens { get; set; }
		public virtual TAB_Produtos TAB_Produtos { get; set; }
		public virtual ICollection<TAB_AgendamentoEntregaItens> TAB_AgendamentoEntregaItens_Origens { get; set; }
	}
}
