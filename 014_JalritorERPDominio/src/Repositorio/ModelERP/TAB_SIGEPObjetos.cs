/*
 * Maps a posted object. It carries nullable declared and cash-on-delivery values and is tied to a
 * note, a contract, a posting card and a card service through non-nullable keys, so those four
 * always hold a value.
 */
using System;
using System.Collections.Generic;
using System.Data.Entity.Spatial;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
	public partial class TAB_SIGEPObjetos
	{
		public int Cod { get; set; }
		public decimal? ValorDeclarado { get; set; }
		public decimal? ValorACobrar { get; set; }
		public int CodNotas { get; set; }
		public int CodSIGEPContratos { get; set; }
		public int CodSIGEPContratosCartaoPostagem { get; set; }
		public int CodSIGEPContratosCartaoPostagemServicos { get; set; }
		/// <summary>
		/// The only optional key, so an object can be stored before it belongs to any pre-listing.
		/// </summary>
		public int? CodSIGEPPreListagemPostagem { get; set; }

		public virtual TAB_Notas TAB_Notas { get; set; }
		public virtual TAB_SIGEPContratos TAB_SIGEPContratos { get; set; }
		public virtual TAB_SIGEPContratosCartaoPostagem TAB_SIGEPContratosCartaoPostagem { get; set; }
		public virtual TAB_SIGEPContratosCartaoPostagemServicos TAB_SIGEPContratosCartaoPostagemServicos { get; set; }
		public virtual TAB_SIGEPPreListagemPostagem TAB_SIGEPPreListagemPostagem { get; set; }
	}
}
