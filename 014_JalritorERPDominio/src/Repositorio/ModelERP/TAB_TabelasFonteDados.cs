/*
 * Entity Framework entity for a data source table, with its user key, its column rows and its
 * permission rows. Both collections start empty.
 */
using System;
using System.Collections.Generic;
using System.Data.Entity.Spatial;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
	public partial class TAB_TabelasFonteDados
	{
		public TAB_TabelasFonteDados()
		{
			this.TAB_TabelasFonteDadosColunas = new HashSet<TAB_TabelasFonteDadosColunas>();
			this.TAB_TabelasFonteDadosPermissoes = new HashSet<TAB_TabelasFonteDadosPermissoes>();
		}

		public int Cod { get; set; }
		/// <summary>
		/// The table's own user key, separate from the per-row user keys in
		/// TAB_TabelasFonteDadosPermissoes.
		/// </summary>
		public int CodUsuarios { get; set; }

		public virtual TAB_Usuarios TAB_Usuarios { get; set; }
		public virtual ICollection<TAB_TabelasFonteDadosColunas> TAB_TabelasFonteDadosColunas { get; set; }
		public virtual ICollection<TAB_TabelasFonteDadosPermissoes> TAB_TabelasFonteDadosPermissoes { get; set; }
	}
}
