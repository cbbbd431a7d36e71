/*
 * Holds one document entry of a TAB_ICMApuracaoAjustes adjustment: the document's number, key,
 * series, model, item, participant, issue date and adjusted value.
 */
using System;
using Jalritor.Util;
using Jalritor.ERP.Dominio.RegrasDeNegocio;
using System.Collections.Generic;
using System.Data.Entity.Spatial;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
	public partial class TAB_ICMApuracaoAjustesDocumentos : EntidadeRN
	{
		public int Cod { get; set; }
		public decimal? ValorAjuste { get; set; }
		/// <summary>
		/// Non-nullable, so every document belongs to one adjustment.
		/// </summary>
		public int CodICMApuracaoAjuste { get; set; }
		public string NumeroDocumento { get; set; }
		public string ChaveDocumento { get; set; }
		public string CodigoItem { get; set; }
		public string CodigoModelo { get; set; }
		public string Serie { get; set; }
		public string CodigoParticipante { get; set; }
		public DateTime? DataEmissao { get; set; }

		public virtual TAB_ICMApuracaoAjustes TAB_ICMApuracaoAjustes { get; set; }

		/// <summary>
		/// Runs the entity's validation for the operation before the caller saves it.
		/// </summary>
		public void Validar(TipoDeValidacao tipoDeValidacao, DataBaseEntities db)
		{
			// A later call overwrites both fields before Validar() runs.
			_tipoDeValidacao = tipoDeValidacao;
			_db = db;
			Validar();
		}
	}
}
