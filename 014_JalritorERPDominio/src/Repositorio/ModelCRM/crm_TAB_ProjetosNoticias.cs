/*
 * News entry on a project from a contact: it holds the project and contact codes, a description,
 * text and a creation date, and derives from EntidadeRN so its Validar overload can run the shared
 * validation.
 */
using System;
using Jalritor.Util;
using Jalritor.ERP.Dominio.RegrasDeNegocio;
using System.Collections.Generic;
using System.Data.Entity.Spatial;

namespace Jalritor.ERP.Dominio.Repositorio.ModelCRM
{
	public partial class crm_TAB_ProjetosNoticias : EntidadeRN
	{
		public int Cod { get; set; }
		public int CodProjetos { get; set; }
		public int CodContatos { get; set; }
		public string Descricao { get; set; }
		public string Texto { get; set; }
		public DateTime DataCriacao { get; set; }

		public virtual crm_TAB_Projetos crm_TAB_Projetos { get; set; }
		/// <summary>
		/// Names CodContatos as this navigation's foreign key, so EF does not infer a different
		/// column from the property name.
		/// </summary>
		[System.ComponentModel.DataAnnotations.Schema.ForeignKey("CodContatos")]
		public virtual Jalritor.ERP.Dominio.Repositorio.ModelERP.TAB_Contatos TAB_Contatos { get; set; }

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
