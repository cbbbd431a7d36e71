using System;
using Jalritor.Util;
using Jalritor.ERP.Dominio.RegrasDeNegocio;
using System.Collections.Generic;
using System.Data.Entity.Spatial;

namespace Jalritor.ERP.Dominio.Repositorio.ModelCRM
{
	public partial class crm_TAB_ProjetosRequisitos : EntidadeRN
	{
		public int Cod { get; set; }
		public int CodProjetos { get; set; }
		public string Descricao { get; set; }
		public Prioridades Prioridade { get; set; }
		public string Texto { get; set; }

		public virtual crm_TAB_Projetos crm_TAB_Projetos { get; set; }

		/// <summary>
		/// Priority of a project requirement, on the scale of the model's Prioridade (1 = lowest).
		/// </summary>
		public enum Prioridades
		{
			[System.ComponentModel.Description("Baixa")]
			Baixa = 1,

			[System.ComponentModel.Description("Média")]
			Media = 2,

			[System.ComponentModel.Description("Alta")]
			Alta = 3
		}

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
