/*
 * Document of an import process: a key and the required process it belongs to.
 */
using System;
using System.Collections.Generic;
using System.Data.Entity.Spatial;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
	public partial class TAB_ComexProcessosDocumentos
	{
		public int Cod { get; set; }
		public int CodComexProcessos { get; set; }

		public virtual TAB_ComexProcessos TAB_ComexProcessos { get; set; }
	}
}
