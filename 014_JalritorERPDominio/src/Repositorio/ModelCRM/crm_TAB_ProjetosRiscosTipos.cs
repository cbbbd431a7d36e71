/*
 * Risk type entry with a description, a colour string and an integer level, listing the project
 * risks that use it in a set the constructor starts empty.
 */
using System;
using Jalritor.Util;
using Jalritor.ERP.Dominio.RegrasDeNegocio;
using System.Collections.Generic;
using System.Data.Entity.Spatial;

namespace Jalritor.ERP.Dominio.Repositorio.ModelCRM
{
	public partial class crm_TAB_ProjetosRiscosTipos : EntidadeRN
	{
		public crm_TAB_ProjetosRiscosTipos()
		{
			this.crm_TAB_ProjetosRiscos = new HashSet<crm_TAB_ProjetosRiscos>();
		}

		public int Cod { get; set; }
		public string Descricao { get; set; }
		public string Cor { get; set; }
		/// <summary>
		/// Nivel is a plain int, so a level that is never set is saved as 0.
		/// </summary>
		public int Nivel { get; set; }

		public virtual ICollection<crm_TAB_ProjetosRiscos> crm_TAB_ProjetosRiscos { get; set; }

		/// <summary>
		/// Runs the entity's validation for the operation before the caller saves it.
		/// </summary>
		public void Validar(TipoDeValidacao tipoDeValidacao, DataBaseEntities db)
		{
			// Both values are stored before the parameterless Validar is called.
			_tipoDeValidacao = tipoDeValidacao;
			_db = db;
			Validar();
		}
	}
}
