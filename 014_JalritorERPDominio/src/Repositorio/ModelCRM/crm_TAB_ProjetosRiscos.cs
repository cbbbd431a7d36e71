/*
 * Risk recorded on a project and classified by a risk type through CodProjetosRiscosTipos, with a
 * RiscoSuperado flag; its Validar overload hands the operation and context to the EntidadeRN
 * validation.
 */
using System;
using Jalritor.Util;
using Jalritor.ERP.Dominio.RegrasDeNegocio;
using System.Collections.Generic;
using System.Data.Entity.Spatial;

namespace Jalritor.ERP.Dominio.Repositorio.ModelCRM
{
	public partial class crm_TAB_ProjetosRiscos : EntidadeRN
	{
		public int Cod { get; set; }
		public int CodProjetos { get; set; }
		public int CodProjetosRiscosTipos { get; set; }
		public string Descricao { get; set; }
		/// <summary>
		/// Plain bool, so a new risk starts as false until it is set.
		/// </summary>
		public bool RiscoSuperado { get; set; }

		public virtual crm_TAB_Projetos crm_TAB_Projetos { get; set; }
		public virtual crm_TAB_ProjetosRiscosTipos crm_TAB_ProjetosRiscosTipos { get; set; }

		/// <summary>
		/// Runs the entity's validation for the operation before the caller saves it.
		/// </summary>
		public void Validar(TipoDeValidacao tipoDeValidacao, DataBaseEntities db)
		{
			_tipoDeValidacao = tipoDeValidacao;
			_db = db;
			Validar();
		}
	}
}
