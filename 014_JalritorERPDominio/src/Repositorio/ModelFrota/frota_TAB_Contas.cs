/*
 * Entity with an optional link to a TAB_Produtos row from the ModelERP namespace. Its
 * frota_TAB_VeiculosAbastecimentos and frota_TAB_VeiculosLancamentos collections start as empty
 * HashSets, so a new instance can take child rows before it is saved.
 */
using System;
using System.Collections.Generic;
using System.Data.Entity.Spatial;

namespace Jalritor.ERP.Dominio.Repositorio.ModelFrota
{
	public partial class frota_TAB_Contas
	{
		public frota_TAB_Contas()
		{
			this.frota_TAB_VeiculosAbastecimentos = new HashSet<frota_TAB_VeiculosAbastecimentos>();
			this.frota_TAB_VeiculosLancamentos = new HashSet<frota_TAB_VeiculosLancamentos>();
		}

		public int Cod { get; set; }
		/// <summary>
		/// This is nullable, so an account need not be tied to a product; check HasValue before
		/// relying on TAB_Produtos.
		/// </summary>
		public int? CodProdutos { get; set; }

		public virtual Jalritor.ERP.Dominio.Repositorio.ModelERP.TAB_Produtos TAB_Produtos { get; set; }
		public virtual ICollection<frota_TAB_VeiculosAbastecimentos> frota_TAB_VeiculosAbastecimentos { get; set; }
		public virtual ICollection<frota_TAB_VeiculosLancamentos> frota_TAB_VeiculosLancamentos { get; set; }
	}
}
