/*
 * Entity recording a manifestation on a note identified by its NFeID string rather than a foreign
 * key. It also holds the user, the date and an optional TipoDeManifestacao.
 */
using System;
using System.Collections.Generic;
using System.Data.Entity.Spatial;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
	public partial class TAB_NotasManifestacaoDestinatario
	{
		public int Cod { get; set; }
		public int CodUsuarios { get; set; }
		public string NFeID { get; set; }
		public DateTime Data { get; set; }
		public TipoDeManifestacao? TipoManifestacao { get; set; }

		public virtual TAB_Usuarios TAB_Usuarios { get; set; }
	}
}
