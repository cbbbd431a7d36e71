/*
 * Entity Framework entity for one column of a data source table, linked through
 * CodTabelasFonteDados.
 */
using System;
using System.Collections.Generic;
using System.Data.Entity.Spatial;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
	public partial class TAB_TabelasFonteDadosColunas
	{
		public int Cod { get; set; }
		public int CodTabelasFonteDados { get; set; }

		public virtual TAB_TabelasFonteDados TAB_TabelasFonteDados { get; set; }
	}
}
