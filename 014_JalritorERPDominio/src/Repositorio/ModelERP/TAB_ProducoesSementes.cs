/*
 * Entity for a seed production: status text, crop year, total cost and quantity, linked to
 * company, customer, laboratory customer, status, product and formulation, with its input and item
 * rows.
 */
using System;
using System.Collections.Generic;
using System.Data.Entity.Spatial;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
	public partial class TAB_ProducoesSementes
	{
		/// <summary>
		/// Input and item collections start as empty sets, so a new production can take rows before
		/// it is saved.
		/// </summary>
		public TAB_ProducoesSementes()
		{
			this.TAB_ProducoesSementesInsumos = new HashSet<TAB_ProducoesSementesInsumos>();
			this.TAB_ProducoesSementesItens = new HashSet<TAB_ProducoesSementesItens>();
		}

		public int Cod { get; set; }
		public string Situacao { get; set; }
		/// <summary>
		/// Nullable short: null leaves the crop year unset.
		/// </summary>
		public short? Safra { get; set; }
		public decimal? ValorCustoTotal { get; set; }
		public decimal? Quantidade { get; set; }
		public int? CodEmpresas { get; set; }
		public int? CodClientes { get; set; }
		/// <summary>
		/// TAB_Clientes is reached twice, CodClientes for the customer and CodClientesLaboratorio
		/// for the laboratory, each with its own navigation.
		/// </summary>
		public int? CodClientesLaboratorio { get; set; }
		public int? CodProducoesSementesStatus { get; set; }
		public int? CodProdutosFormulacoes { get; set; }
		public int? CodProdutos { get; set; }

		public virtual TAB_Clientes TAB_Clientes { get; set; }
		public virtual TAB_Clientes TAB_ClientesLaboratorio { get; set; }
		public virtual TAB_Empresas TAB_Empresas { get; set; }
		public virtual TAB_ProducoesSementesStatus TAB_ProducoesSementesStatus { get; set; }
		public virtual TAB_Produtos TAB_Produtos { get; set; }
		public virtual TAB_ProdutosFormulacoes TAB_ProdutosFormulacoes { get; set; }
		public virtual ICollection<TAB_ProducoesSementesInsumos> TAB_ProducoesSementesInsumos { get; set; }
		public virtual ICollection<TAB_ProducoesSementesItens> TAB_ProducoesSementesItens { get; set; }
	}
}
