/*
 * Entity for an occurrence image row; here only its key Cod.
 */
using System;
using System.Collections.Generic;
using System.Data.Entity.Spatial;

namespace Jalritor.ERP.Dominio.Repositorio.ModelAgro
{
	public partial class agro_TAB_OcorrenciasImagens
	{
		public int Cod { get; set; }
	}
}
