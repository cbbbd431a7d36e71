/*
 * Collection note on one title, with a required key to that title and a required creating-user
 * key, each with its navigation.
 */
using System;
using System.Collections.Generic;
using System.Data.Entity.Spatial;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
	public partial class TAB_FinanceiroTitulosCobranca
	{
		public int Cod { get; set; }
		public int CodFinanceiroTitulos { get; set; }
		public int CodUsuariosCriacao { get; set; }

		public virtual TAB_FinanceiroTitulos TAB_FinanceiroTitulos { get; set; }
		public virtual TAB_Usuarios TAB_Usuarios { get; set; }
	}
}
