// Entity class written from its map (TAB_ConfiguradorGeralNCMFundoReformaRSMap.cs) and its users.
using System;
using System.Collections.Generic;
using System.Data.Entity.Spatial;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
	public partial class TAB_ConfiguradorGeralNCMFundoReformaRS
	{
		public int Cod { get; set; }
		public string NCM { get; set; }
	}
}
