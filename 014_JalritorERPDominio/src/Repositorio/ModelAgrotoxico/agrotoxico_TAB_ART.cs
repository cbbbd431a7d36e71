// Entity class written from its map (agrotoxico_TAB_ARTMap.cs) and its users.
using System;
using System.Collections.Generic;
using System.Data.Entity.Spatial;

namespace Jalritor.ERP.Dominio.Repositorio.ModelAgrotoxico
{
	public partial class agrotoxico_TAB_ART
	{
		public int Cod { get; set; }
	}
}
