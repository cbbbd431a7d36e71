/*
 * Entity for a tax line tied to a note and optionally to a product, holding the rate, value, base
 * and an adjustment code. It offers the same Validar(tipo, db) entry point as the other EntidadeRN
 * types.
 */
using System;
using Jalritor.Util;
using Jalritor.ERP.Dominio.RegrasDeNegocio;
using System.Collections.Generic;
using System.Data.Entity.Spatial;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
	public partial class TAB_NotasImpostosProvenienteDocumentoFiscal : EntidadeRN
	{
		public int Cod { get; set; }
		public decimal? Aliquota { get; set; }
		public decimal? Valor { get; set; }
		public decimal? ValorBase { get; set; }
		public int? CodNotas { get; set; }
		public int? CodProdutos { get; set; }
		public int? CodUsuarios { get; set; }
		public string CodigoAjuste { get; set; }

		public virtual TAB_Notas TAB_Notas { get; set; }
		public virtual TAB_Produtos TAB_Produtos { get; set; }

		/// <summary>
		/// Runs the entity's validation for the operation before the caller saves it.
		/// </summary>
		public void Validar(TipoDeValidacao tipoDeValidacao, DataBaseEntities db)
		{
			// Store the operation and context before Validar() runs, since its checks read them.
			_tipoDeValidacao = tipoDeValidacao;
			_db = db;
			Validar();
		}
	}
}
