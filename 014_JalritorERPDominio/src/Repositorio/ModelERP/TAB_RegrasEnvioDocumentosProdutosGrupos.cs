/*
 * Links a document-sending rule to a product group. Both foreign keys are nullable, so a row may
 * lack either side. Validar runs the inherited checks and accepts an omitted context.
 */
using System;
using Jalritor.ERP.Dominio.RegrasDeNegocio;
using Jalritor.Util;
using System.Collections.Generic;
using System.Data.Entity.Spatial;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
	public partial class TAB_RegrasEnvioDocumentosProdutosGrupos : EntidadeRN
	{
		/// <summary>
		/// Declares Cod as the entity key explicitly through the data-annotation attribute, rather
		/// than leaving it to the naming convention.
		/// </summary>
		[System.ComponentModel.DataAnnotations.Key]
		public int Cod { get; set; }
		public int? CodProdutosGrupos { get; set; }
		public int? CodRegrasEnvioDocumentos { get; set; }

		public virtual TAB_ProdutosGrupos TAB_ProdutosGrupos { get; set; }
		public virtual TAB_RegrasEnvioDocumentos TAB_RegrasEnvioDocumentos { get; set; }

		/// <summary>
		/// Runs the entity's validation for the operation before the caller saves it.
		/// </summary>
		public void Validar(TipoDeValidacao tipoDeValidacao, DataBaseEntities db = null)
		{
			// When the caller omits db, _db is set to null before the inherited Validar runs.
			_tipoDeValidacao = tipoDeValidacao;
			_db = db;
			Validar();
		}
	}
}
