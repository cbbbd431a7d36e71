/*
 * ICMS rates, base, MVA and deferral for a product in one state or region, optionally for a
 * company, with links to an ICMS message and a document message.
 */
using System;
using System.Collections.Generic;
using System.Data.Entity.Spatial;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
	public partial class TAB_ProdutosICMS
	{
		public int Cod { get; set; }
		public decimal? Base { get; set; }
		public decimal? Aliquota { get; set; }
		public decimal? AliquotaFCPICMS { get; set; }
		public decimal? MVA { get; set; }
		public decimal? AliquotaICMDiferido { get; set; }
		public int? CodEmpresas { get; set; }
		public int? CodICMMensagem { get; set; }
		public int? CodMensagensDocumentos { get; set; }
		/// <summary>
		/// Required, unlike the company and message keys, so each row belongs to exactly one
		/// product; the rates above are nullable, and null is distinct from zero.
		/// </summary>
		public int CodProdutos { get; set; }

		public virtual TAB_Empresas TAB_Empresas { get; set; }
		public virtual TAB_ICMMensagem TAB_ICMMensagem { get; set; }
		public virtual TAB_MensagensDocumentos TAB_MensagensDocumentos { get; set; }
		public virtual TAB_Produtos TAB_Produtos { get; set; }
	}
}
