/*
 * Entity row of one stock ledger movement of a product in a company. It carries the quantity, the
 * resulting stock and cost figures, and optional links to a client, user, invoice and co-product
 * production.
 */
using System;
using System.Collections.Generic;
using System.Data.Entity.Spatial;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
	public partial class TAB_Kardex
	{
		/// <summary>
		/// The cost history collection starts empty, so its rows can be attached to the movement
		/// before saving.
		/// </summary>
		public TAB_Kardex()
		{
			this.TAB_KardexHistoricosCustos = new HashSet<TAB_KardexHistoricosCustos>();
		}

		public int Cod { get; set; }
		/// <summary>
		/// Every quantity and cost figure is a nullable decimal. In C#, arithmetic on them gives
		/// null whenever any operand is null, unless the caller substitutes zero.
		/// </summary>
		public decimal? QuantidadeNota { get; set; }
		public decimal? EstoqueAtual { get; set; }
		public decimal? Custo { get; set; }
		public decimal? CustoMedio { get; set; }
		public decimal? CustoBaseAVista { get; set; }
		public int CodEmpresas { get; set; }
		public int? CodClientes { get; set; }
		public int? CodUsuarios { get; set; }
		public int? CodNotas { get; set; }
		public int? CodProducoesCoprodutosSubprodutos { get; set; }
		public int CodProdutos { get; set; }

		public virtual TAB_Clientes TAB_Clientes { get; set; }
		public virtual TAB_Empresas TAB_Empresas { get; set; }
		public virtual TAB_Notas TAB_Notas { get; set; }
		public virtual TAB_ProducoesCoprodutosSubprodutos TAB_ProducoesCoprodutosSubprodutos { get; set; }
		public virtual TAB_Produtos TAB_Produtos { get; set; }
		public virtual TAB_Usuarios TAB_Usuarios { get; set; }
		public virtual ICollection<TAB_KardexHistoricosCustos> TAB_KardexHistoricosCustos { get; set; }
	}
}
