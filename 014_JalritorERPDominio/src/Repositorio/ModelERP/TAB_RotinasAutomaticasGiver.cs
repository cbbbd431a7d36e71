// Entity class written from its map (TAB_RotinasAutomaticas.Map.cs) and its users.
using System;
using System.Collections.Generic;
using System.Data.Entity.Spatial;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
	public partial class TAB_RotinasAutomaticasGiver
	{
		public TAB_RotinasAutomaticasGiver()
		{
			this.TAB_RotinasAutomaticasGiverNaturezasOperacoes = new HashSet<TAB_RotinasAutomaticasGiverNaturezasOperacoes>();
		}

		public int Cod { get; set; }
		public int CodEmpresas { get; set; }

		public virtual TAB_Empresas TAB_Empresas { get; set; }
		public virtual ICollection<TAB_RotinasAutomaticasGiverNaturezasOperacoes> TAB_RotinasAutomaticasGiverNaturezasOperacoes { get; set; }
	}
}
