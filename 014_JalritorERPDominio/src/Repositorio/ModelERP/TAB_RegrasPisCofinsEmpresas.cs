// Entity class written from its map (TAB_RegrasPisCofinsEmpresasMap.cs) and its users.
using System;
using System.Collections.Generic;
using System.Data.Entity.Spatial;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
	public partial class TAB_RegrasPisCofinsEmpresas
	{
		public int Cod { get; set; }
		public int? CodEmpresas { get; set; }
		public int CodRegrasPisCofins { get; set; }

		public virtual TAB_Empresas TAB_Empresas { get; set; }
		public virtual TAB_RegrasPisCofins TAB_RegrasPisCofins { get; set; }
	}
}
