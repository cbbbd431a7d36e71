/*
 * Links one note to a guide, with its own adjusted value and user; Validar runs EntidadeRN's
 * checks.
 */
using System;
using Jalritor.Util;
using Jalritor.ERP.Dominio.RegrasDeNegocio;
using System.Collections.Generic;
using System.Data.Entity.Spatial;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
	public partial class TAB_ICMGuiasDocumentos : EntidadeRN
	{
		/// <summary>
		/// Both keys are nullable, so a row may lack its guide or its note.
		/// </summary>
		public int? CodICMGuias { get; set; }
		public int? CodNotas { get; set; }
		public int Cod { get; set; }
		public int? CodUsuarios { get; set; }
		public decimal? ValorAjuste { get; set; }

		public virtual TAB_ICMGuias TAB_ICMGuias { get; set; }
		public virtual TAB_Notas TAB_Notas { get; set; }

		/// <summary>
		/// Runs the entity's validation for the operation before the caller saves it.
		/// </summary>
		public void Validar(TipoDeValidacao tipoDeValidacao, DataBaseEntities db)
		{
			// Stored first, so Validar() sees this call's operation.
			_tipoDeValidacao = tipoDeValidacao;
			_db = db;
			Validar();
		}
	}
}
