// Entity class written from its map (TAB_ComexProcessosProdutosMap.cs) and its users.
using System;
using System.Collections.Generic;
using System.Data.Entity.Spatial;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
	public class TAB_ComexProcessosProdutos
	{
		public decimal? ValorUnitario { get; set; }
		public decimal? ValorUnitarioOriginal { get; set; }
		public decimal? Quantidade { get; set; }
		public decimal? Saldo { get; set; }
		public decimal? ValorTotal { get; set; }
		public decimal? PercentualAliquotaICMS { get; set; }
		public decimal? PercentualAliquotaIPI { get; set; }
		public decimal? Peso { get; set; }
		public int CodProdutos { get; set; }

		public virtual TAB_Produtos TAB_Produtos { get; set; }
	}
}
