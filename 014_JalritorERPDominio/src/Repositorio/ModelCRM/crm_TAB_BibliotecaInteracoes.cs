/*
 * Interaction row tied to one content-library item through CodBibliotecaConteudo and the matching
 * virtual navigation.
 */
using System;
using System.Collections.Generic;
using System.Data.Entity.Spatial;

namespace Jalritor.ERP.Dominio.Repositorio.ModelCRM
{
	public partial class crm_TAB_BibliotecaInteracoes
	{
		public int Cod { get; set; }
		public int CodBibliotecaConteudo { get; set; }

		public virtual crm_TAB_BibliotecaConteudo crm_TAB_BibliotecaConteudo { get; set; }
	}
}
