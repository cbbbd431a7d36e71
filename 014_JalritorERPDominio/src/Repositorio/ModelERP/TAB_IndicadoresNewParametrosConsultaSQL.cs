/*
 * Entity row holding an EnderecoLink and its column position OrdemColuna, optionally tied to an
 * indicator and to a user.
 */
using System;
using System.Collections.Generic;
using System.Data.Entity.Spatial;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
	public partial class TAB_IndicadoresNewParametrosConsultaSQL
	{
		public int Cod { get; set; }
		public string EnderecoLink { get; set; }
		public int? CodIndicadoresNew { get; set; }
		public int? CodUsuarios { get; set; }
		/// <summary>
		/// OrdemColuna is required, while both owner keys above are nullable, so a row may belong
		/// to neither.
		/// </summary>
		public int OrdemColuna { get; set; }

		public virtual TAB_IndicadoresNew TAB_IndicadoresNew { get; set; }
		public virtual TAB_Usuarios TAB_Usuarios { get; set; }
	}
}
