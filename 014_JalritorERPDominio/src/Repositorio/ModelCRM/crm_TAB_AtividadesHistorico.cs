using System;
using Jalritor.Util;
using Jalritor.ERP.Dominio.RegrasDeNegocio;
using System.Collections.Generic;
using System.Data.Entity.Spatial;

namespace Jalritor.ERP.Dominio.Repositorio.ModelCRM
{
	public partial class crm_TAB_AtividadesHistorico : EntidadeRN
	{
		public int Cod { get; set; }
		public int CodAtividades { get; set; }
		public string Titulo { get; set; }
		public string Descricao { get; set; }
		public string DescricaoInterna { get; set; }
		public string Analise { get; set; }
		public string Solucao { get; set; }
		public DateTime Data { get; set; }
		public int CodUsuarios { get; set; }

		public virtual crm_TAB_Atividades crm_TAB_Atividades { get; set; }

		/// <summary>
		/// Runs the entity's validation for the operation before the caller saves it.
		/// </summary>
		public void Validar(TipoDeValidacao tipoDeValidacao, DataBaseEntities db)
		{
			_tipoDeValidacao = tipoDeValidacao;
			_db = db;
			Validar();
		}

		protected override void ValidarAoIncluir()
		{
			#region Campos Automáticos

			// Set on insert: the latest entry by Data is the one the next entry compares with.
			Data = DateTime.Now;

			#endregion
		}
	}
}
