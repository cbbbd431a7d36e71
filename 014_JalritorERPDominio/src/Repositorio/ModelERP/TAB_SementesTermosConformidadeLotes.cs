/*
 * Entity Framework entity that links one lot to its seed conformity term through
 * CodSementesTermosConformidade.
 */
using System;
using System.Collections.Generic;
using System.Data.Entity.Spatial;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
	public partial class TAB_SementesTermosConformidadeLotes
	{
		public int Cod { get; set; }
		public int CodSementesTermosConformidade { get; set; }

		public virtual TAB_SementesTermosConformidade TAB_SementesTermosConformidade { get; set; }
	}
}
