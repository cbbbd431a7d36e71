/*
 * Holds a printer's key, an optional company and its links to web communication managers.
 */
using System;
using System.Collections.Generic;
using System.Data.Entity.Spatial;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
	public partial class TAB_Impressoras
	{
		public TAB_Impressoras()
		{
			this.TAB_GerenciadoresComunicacaoWebImpressoras = new HashSet<TAB_GerenciadoresComunicacaoWebImpressoras>();
		}

		public int Cod { get; set; }
		/// <summary>
		/// Nullable, so a printer need not belong to a company.
		/// </summary>
		public int? CodEmpresas { get; set; }

		public virtual TAB_Empresas TAB_Empresas { get; set; }
		public virtual ICollection<TAB_GerenciadoresComunicacaoWebImpressoras> TAB_GerenciadoresComunicacaoWebImpressoras { get; set; }
	}
}
