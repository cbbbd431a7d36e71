// Entity class written from its map (crm_VIEW_ContatosResponsaveisMap.cs) and its users.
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
