/*
 * Entity for a seed classification process: start and end readings, total weight, production and
 * total breakage.
 */
using System;
using System.Collections.Generic;
using System.Data.Entity.Spatial;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
	public partial class TAB_ProcessoClassificacaoSementes
	{
		public int Cod { get; set; }
		public decimal? LeituraInicial { get; set; }
		public decimal? LeituraFinal { get; set; }
		public decimal? PesoTotal { get; set; }
		public decimal? Producao { get; set; }
		public decimal? QuebraTotal { get; set; }
		/// <summary>
		/// All five keys are non-nullable, so a process row always names a company, customer,
		/// registration, packaging and product; new instances hold 0 until set.
		/// </summary>
		public int CodEmpresas { get; set; }
		public int CodClientes { get; set; }
		public int CodClientesInscricoes { get; set; }
		public int CodEmbalagens { get; set; }
		public int CodProdutos { get; set; }

		public virtual TAB_Clientes TAB_Clientes { get; set; }
		public virtual TAB_ClientesInscricoes TAB_ClientesInscricoes { get; set; }
		public virtual TAB_Embalagens TAB_Embalagens { get; set; }
		public virtual TAB_Empresas TAB_Empresas { get; set; }
		public virtual TAB_Produtos TAB_Produtos { get; set; }
	}
}
