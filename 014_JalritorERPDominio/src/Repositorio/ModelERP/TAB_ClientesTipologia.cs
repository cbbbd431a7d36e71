// Entity class written from its map (TAB_ClientesTipologiaMap.cs) and its users.
using System;
using System.Collections.Generic;
using System.Data.Entity.Spatial;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
	public class TAB_ClientesTipologia
	{
		public int Cod { get; set; }
	}
}
