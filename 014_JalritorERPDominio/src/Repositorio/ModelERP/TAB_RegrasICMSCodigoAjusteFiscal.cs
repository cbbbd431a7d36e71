// Entity class written from its map (Dominio.ModelERP.partial.RegrasTabelasPreco.cs) and its users.
using System;
using System.Collections.Generic;
using System.Data.Entity.Spatial;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
	public partial class TAB_RegrasICMSCodigoAjusteFiscal
	{
		public int Cod { get; set; }
		public int CodRegrasICMS { get; set; }

		public virtual TAB_RegrasICMS TAB_RegrasICMS { get; set; }
	}
}
