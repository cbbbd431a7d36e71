/*
 * Activity configuration entity tied to one activity status, with State and CampoTextoInteracao
 * strings; it derives from EntidadeRN so its Validar overload can run the shared validation.
 */
using System;
using Jalritor.Util;
using Jalritor.ERP.Dominio.RegrasDeNegocio;
using System.Collections.Generic;
using System.Data.Entity.Spatial;

namespace Jalritor.ERP.Dominio.Repositorio.ModelCRM
{
	public partial class crm_TAB_ConfiguracoesAtividades : EntidadeRN
	{
		public int Cod { get; set; }
		public int CodAtividadesStatus { get; set; }
		public string State { get; set; }
		public string CampoTextoInteracao { get; set; }

		public virtual crm_TAB_AtividadesStatus crm_TAB_AtividadesStatus { get; set; }

		/// <summary>
		/// Runs the entity's validation for the operation before the caller saves it.
		/// </summary>
		public void Validar(TipoDeValidacao tipoDeValidacao, DataBaseEntities db)
		{
			// The operation type and context are stored on the instance before the parameterless
			// Validar runs, so they are in place when that call starts.
			_tipoDeValidacao = tipoDeValidacao;
			_db = db;
			Validar();
		}
	}
}
