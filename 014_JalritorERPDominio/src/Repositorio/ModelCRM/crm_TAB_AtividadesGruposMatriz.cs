/*
 * A matrix belonging to one activity group, with a description and two collections of criteria,
 * one for entry and one for exit; it validates through EntidadeRN like the other editable entities
 * here.
 */
using System;
using Jalritor.Util;
using Jalritor.ERP.Dominio.RegrasDeNegocio;
using System.Collections.Generic;
using System.Data.Entity.Spatial;

namespace Jalritor.ERP.Dominio.Repositorio.ModelCRM
{
	public partial class crm_TAB_AtividadesGruposMatriz : EntidadeRN
	{
		/// <summary>
		/// Both criteria collections start empty, so criteria can be added to a new matrix at once.
		/// </summary>
		public crm_TAB_AtividadesGruposMatriz()
		{
			this.crm_TAB_AtividadesGruposMatrizCriteriosEntrada = new HashSet<crm_TAB_AtividadesGruposMatrizCriteriosEntrada>();
			this.crm_TAB_AtividadesGruposMatrizCriteriosSaida = new HashSet<crm_TAB_AtividadesGruposMatrizCriteriosSaida>();
		}

		public int Cod { get; set; }
		public int CodAtividadesGrupos { get; set; }
		public string Descricao { get; set; }

		public virtual crm_TAB_AtividadesGrupos crm_TAB_AtividadesGrupos { get; set; }
		public virtual ICollection<crm_TAB_AtividadesGruposMatrizCriteriosEntrada> crm_TAB_AtividadesGruposMatrizCriteriosEntrada { get; set; }
		public virtual ICollection<crm_TAB_AtividadesGruposMatrizCriteriosSaida> crm_TAB_AtividadesGruposMatrizCriteriosSaida { get; set; }

		/// <summary>
		/// Runs the entity's validation for the operation before the caller saves it.
		/// </summary>
		public void Validar(TipoDeValidacao tipoDeValidacao, DataBaseEntities db)
		{
			// The context is stored before validating so the inherited Validar runs against this
			// call's DataBaseEntities and operation kind.
			_tipoDeValidacao = tipoDeValidacao;
			_db = db;
			Validar();
		}
	}
}
