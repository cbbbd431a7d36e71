/*
 * Entity for an ART control row, declaring only its key Cod.
 */
using System;
using System.Collections.Generic;
using System.Data.Entity.Spatial;

namespace Jalritor.ERP.Dominio.Repositorio.ModelAgrotoxico
{
	public partial class agrotoxico_TAB_ART_Controle
	{
		public int Cod { get; set; }
	}
}
