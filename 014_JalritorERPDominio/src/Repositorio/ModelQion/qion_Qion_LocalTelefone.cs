// Entity class written from its map (qion_Qion_LocalTelefoneMap.cs) and its users.
using System;
using System.Collections.Generic;
using System.Data.Entity.Spatial;

namespace Jalritor.ERP.Dominio.Repositorio.ModelQion
{
	public partial class qion_Qion_LocalTelefone
	{
		public string IdLocalTelefone { get; set; }
	}
}
