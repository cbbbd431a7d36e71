/*
 * Join row pairing one cost centre with one company through two required keys and their
 * navigations.
 */
using System;
using System.Collections.Generic;
using System.Data.Entity.Spatial;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
	public partial class TAB_CentrosCustoEmpresas
	{
		public int Cod { get; set; }
		public int CodEmpresas { get; set; }
		public int CodCentrosCusto { get; set; }

		public virtual TAB_CentrosCusto TAB_CentrosCusto { get; set; }
		public virtual TAB_Empresas TAB_Empresas { get; set; }
	}
}
