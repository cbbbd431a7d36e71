/*
 * Holds a grain scale with its cameras, weight readings, user links and an optional moisture
 * meter.
 */
using System;
using System.Collections.Generic;
using System.Data.Entity.Spatial;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
	public partial class TAB_GraosBalanca
	{
		public TAB_GraosBalanca()
		{
			this.TAB_GraosBalancaCameras = new HashSet<TAB_GraosBalancaCameras>();
			this.TAB_GraosBalancaPesos = new HashSet<TAB_GraosBalancaPesos>();
			this.TAB_UsuariosGraosBalanca = new HashSet<TAB_UsuariosGraosBalanca>();
		}

		public int Cod { get; set; }
		/// <summary>
		/// Null leaves the scale without a meter; a set value stops that meter from being deleted,
		/// since the meter's ValidarAoExcluir queries this column.
		/// </summary>
		public int? CodGraosMedidorUmidade { get; set; }

		public virtual TAB_GraosMedidorUmidade TAB_GraosMedidorUmidade { get; set; }
		public virtual ICollection<TAB_GraosBalancaCameras> TAB_GraosBalancaCameras { get; set; }
		public virtual ICollection<TAB_GraosBalancaPesos> TAB_GraosBalancaPesos { get; set; }
		public virtual ICollection<TAB_UsuariosGraosBalanca> TAB_UsuariosGraosBalanca { get; set; }
	}
}
