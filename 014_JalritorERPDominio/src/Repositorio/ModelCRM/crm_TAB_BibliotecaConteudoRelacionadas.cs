/*
 * Relates one library item to another at a given Ordem; crm_TAB_BibliotecaConteudo is the owner
 * through CodBibliotecaConteudo and crm_TAB_BibliotecaConteudo_Relacionada is the item related to
 * it.
 */
using System;
using Jalritor.Util;
using Jalritor.ERP.Dominio.RegrasDeNegocio;
using System.Collections.Generic;
using System.Data.Entity.Spatial;

namespace Jalritor.ERP.Dominio.Repositorio.ModelCRM
{
	public partial class crm_TAB_BibliotecaConteudoRelacionadas : EntidadeRN
	{
		public int Cod { get; set; }
		public int CodBibliotecaConteudo { get; set; }
		public int Ordem { get; set; }

		public virtual crm_TAB_BibliotecaConteudo crm_TAB_BibliotecaConteudo { get; set; }
		public virtual crm_TAB_BibliotecaConteudo crm_TAB_BibliotecaConteudo_Relacionada { get; set; }

		/// <summary>
		/// Runs the entity's validation for the operation before the caller saves it.
		/// </summary>
		public void Validar(TipoDeValidacao tipoDeValidacao, DataBaseEntities db)
		{
			// Both inherited fields are filled first, so the parameterless Validar that follows
			// runs with this call's context and operation kind.
			_tipoDeValidacao = tipoDeValidacao;
			_db = db;
			Validar();
		}
	}
}
