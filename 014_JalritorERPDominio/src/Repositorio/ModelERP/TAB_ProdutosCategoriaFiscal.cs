/*
 * Entity Framework row with Cod and Descricao that products, TAB_RegrasICMSProdutosCategoriaFiscal
 * and TAB_RegrasPisCofinsProdutosCategoriaFiscal point to; its three collections start empty.
 */
using System;
using System.Collections.Generic;
using System.Data.Entity.Spatial;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
	public partial class TAB_ProdutosCategoriaFiscal
	{
		/// <summary>
		/// TAB_Produtos holds a non-nullable CodProdutosCategoriaFiscal, so every product row
		/// carries a category code, 0 if never set.
		/// </summary>
		public TAB_ProdutosCategoriaFiscal()
		{
			this.TAB_Produtos = new HashSet<TAB_Produtos>();
			this.TAB_RegrasICMSProdutosCategoriaFiscal = new HashSet<TAB_RegrasICMSProdutosCategoriaFiscal>();
			this.TAB_RegrasPisCofinsProdutosCategoriaFiscal = new HashSet<TAB_RegrasPisCofinsProdutosCategoriaFiscal>();
		}

		public int Cod { get; set; }
		public string Descricao { get; set; }

		public virtual ICollection<TAB_Produtos> TAB_Produtos { get; set; }
		public virtual ICollection<TAB_RegrasICMSProdutosCategoriaFiscal> TAB_RegrasICMSProdutosCategoriaFiscal { get; set; }
		public virtual ICollection<TAB_RegrasPisCofinsProdutosCategoriaFiscal> TAB_RegrasPisCofinsProdutosCategoriaFiscal { get; set; }
	}
}
