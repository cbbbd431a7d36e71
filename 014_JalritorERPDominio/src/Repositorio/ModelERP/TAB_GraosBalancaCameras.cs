// Entity class written from its map (TAB_GraosBalancaCamerasMap.cs) and its users.
using System;
using System.Collections.Generic;
using System.Data.Entity.Spatial;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
	public partial class TAB_GraosBalancaCameras
	{
		public TAB_GraosBalancaCameras()
		{
			this.TAB_RomaneiosImagens = new HashSet<TAB_RomaneiosImagens>();
		}

		public int Cod { get; set; }
		public int CodGraosBalanca { get; set; }

		public virtual TAB_GraosBalanca TAB_GraosBalanca { get; set; }
		public virtual ICollection<TAB_RomaneiosImagens> TAB_RomaneiosImagens { get; set; }
	}
}
