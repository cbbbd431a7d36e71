/*
 * Maps the automatic-routine settings for one company. These are three token strings, a send time
 * kept as text and a set of linked operation natures. Validar runs the base validation for the
 * given operation kind, and its database context may be omitted.
 */
using System;
using Jalritor.ERP.Dominio.RegrasDeNegocio;
using Jalritor.Util;
using System.Collections.Generic;
using System.Data.Entity.Spatial;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
	public partial class TAB_RotinasAutomaticasGiver : EntidadeRN
	{
		public TAB_RotinasAutomaticasGiver()
		{
			// Starts the set of linked operation natures empty, so a new configuration can take
			// entries without a null check.
			this.TAB_RotinasAutomaticasGiverNaturezasOperacoes = new HashSet<TAB_RotinasAutomaticasGiverNaturezasOperacoes>();
		}

		public int Cod { get; set; }
		public string AccessToken { get; set; }
		public string CPFToken { get; set; }
		public string OAuthToken { get; set; }
		public string HorarioEnvio { get; set; }
		public int CodEmpresas { get; set; }

		public virtual TAB_Empresas TAB_Empresas { get; set; }
		public virtual ICollection<TAB_RotinasAutomaticasGiverNaturezasOperacoes> TAB_RotinasAutomaticasGiverNaturezasOperacoes { get; set; }

		/// <summary>
		/// Runs the entity's validation for the operation before the caller saves it.
		/// </summary>
		public void Validar(TipoDeValidacao tipoDeValidacao, DataBaseEntities db = null)
		{
			// db defaults to null; _db is then null for the inherited checks.
			_tipoDeValidacao = tipoDeValidacao;
			_db = db;
			Validar();
		}
	}
}
