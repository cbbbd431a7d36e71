/*
 * Links a PIS/COFINS rule to a company. Validar forwards the operation kind and context to the
 * inherited validation.
 */
using System;
using Jalritor.Util;
using Jalritor.ERP.Dominio.RegrasDeNegocio;
using System.Collections.Generic;
using System.Data.Entity.Spatial;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
	public partial class TAB_RegrasPisCofinsEmpresas : EntidadeRN
	{
		public int Cod { get; set; }
		/// <summary>
		/// Nullable while the rule key is not, so every row names its rule but may leave the
		/// company empty.
		/// </summary>
		public int? CodEmpresas { get; set; }
		public int CodRegrasPisCofins { get; set; }

		public virtual TAB_Empresas TAB_Empresas { get; set; }
		public virtual TAB_RegrasPisCofins TAB_RegrasPisCofins { get; set; }

		/// <summary>
		/// Runs the entity's validation for the operation before the caller saves it.
		/// </summary>
		public void Validar(TipoDeValidacao tipoDeValidacao, DataBaseEntities db)
		{
			// Set before the call because the inherited Validar reads them.
			_tipoDeValidacao = tipoDeValidacao;
			_db = db;
			Validar();
		}
	}
}
