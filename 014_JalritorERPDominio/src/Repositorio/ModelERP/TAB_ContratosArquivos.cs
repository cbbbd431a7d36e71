/*
 * File record of a contract: its key and the required CodContratos with the TAB_Contratos
 * navigation.
 */
using System;
using System.Collections.Generic;
using System.Data.Entity.Spatial;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
	public partial class TAB_ContratosArquivos
	{
		public int Cod { get; set; }
		public int CodContratos { get; set; }

		public virtual TAB_Contratos TAB_Contratos { get; set; }
	}
}
