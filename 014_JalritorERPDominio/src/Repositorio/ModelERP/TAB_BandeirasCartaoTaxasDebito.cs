// Entity class written from its map (TAB_BandeirasCartaoTaxasDebitoMap.cs) and its users.
using System;
using System.Collections.Generic;
using System.Data.Entity.Spatial;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
	public partial class TAB_BandeirasCartaoTaxasDebito
	{
		public int Cod { get; set; }
	}
}
