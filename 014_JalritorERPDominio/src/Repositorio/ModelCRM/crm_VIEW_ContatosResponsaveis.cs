/*
 * Entity class with a single integer property, Cod.
 */
using System;
using System.Collections.Generic;
using System.Data.Entity.Spatial;

namespace Jalritor.ERP.Dominio.Repositorio.ModelCRM
{
	public partial class crm_VIEW_ContatosResponsaveis
	{
		public int Cod { get; set; }
	}
}
