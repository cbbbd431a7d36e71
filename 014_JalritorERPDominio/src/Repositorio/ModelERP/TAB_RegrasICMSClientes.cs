// Entity class written from its map (TAB_RegrasICMSClientesMap.cs) and its users.
using System;
using System.Collections.Generic;
using System.Data.Entity.Spatial;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
	public partial class TAB_RegrasICMSClientes
	{
		public int Cod { get; set; }
		public int CodClientes { get; set; }
		public int CodRegrasICMS { get; set; }

		public virtual TAB_Clientes TAB_Clientes { get; set; }
		public virtual TAB_RegrasICMS TAB_RegrasICMS { get; set; }
	}
}
