/*
 * Configures an activity card: a description, an optional activity type, the flags
 * ListarAtividadesSomenteClienteSelecionado and ListarAtividadesSomenteItemSelecionado, and an
 * integer OrigemInformacao; validation goes through EntidadeRN.
 */
using System;
using Jalritor.Util;
using Jalritor.ERP.Dominio.RegrasDeNegocio;
using System.Collections.Generic;
using System.Data.Entity.Spatial;

namespace Jalritor.ERP.Dominio.Repositorio.ModelCRM
{
	public partial class crm_TAB_AtividadesCards : EntidadeRN
	{
		public int Cod { get; set; }
		public int? CodAtividadesTipos { get; set; }
		public string Descricao { get; set; }
		public bool ListarAtividadesSomenteClienteSelecionado { get; set; }
		public bool ListarAtividadesSomenteItemSelecionado { get; set; }
		public int OrigemInformacao { get; set; }

		public virtual crm_TAB_AtividadesTipos TAB_AtividadesTipos { get; set; }

		/// <summary>
		/// Runs the entity's validation for the operation before the caller saves it.
		/// </summary>
		public void Validar(TipoDeValidacao tipoDeValidacao, DataBaseEntities db)
		{
			// Both assignments must precede Validar(), which takes no arguments and works from
			// these inherited fields.
			_tipoDeValidacao = tipoDeValidacao;
			_db = db;
			Validar();
		}
	}
}
