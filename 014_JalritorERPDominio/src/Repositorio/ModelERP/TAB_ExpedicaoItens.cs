/*
 * Item of a shipment: nullable Quantidade and QuantidadeSeparada, required keys to the shipment,
 * phase, sub-phase, order, product and pavement, and an optional ItemPedido; it declares no
 * navigation properties.
 */
using System;
using System.Collections.Generic;
using System.Data.Entity.Spatial;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
	public partial class TAB_ExpedicaoItens
	{
		public int Cod { get; set; }
		public decimal? Quantidade { get; set; }
		public decimal? QuantidadeSeparada { get; set; }
		public int CodExpedicao { get; set; }
		public int CodFase { get; set; }
		public int CodPedidos { get; set; }
		public int CodSubFase { get; set; }
		public int? ItemPedido { get; set; }
		public int CodProdutos { get; set; }
		public int CodPavimento { get; set; }
	}
}
