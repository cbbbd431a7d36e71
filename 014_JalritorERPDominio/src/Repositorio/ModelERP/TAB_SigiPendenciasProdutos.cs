/*
 * Entity Framework entity for one product row of a Sigi pending item, linked through
 * CodSigiPendencias.
 */
using System;
using System.Collections.Generic;
using System.Data.Entity.Spatial;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
	public partial class TAB_SigiPendenciasProdutos
	{
		public int Cod { get; set; }
		public int CodSigiPendencias { get; set; }

		public virtual TAB_SigiPendencias TAB_SigiPendencias { get; set; }
	}
}
