/*
 * Entity for a file of an agronomic prescription; CodReceitaAgronomica is non-nullable, so every
 * file points to one prescription.
 */
using System;
using System.Collections.Generic;
using System.Data.Entity.Spatial;

namespace Jalritor.ERP.Dominio.Repositorio.ModelAgrotoxico
{
	public partial class agrotoxico_TAB_ReceitaAgronomicaArquivos
	{
		public int Cod { get; set; }
		public int CodReceitaAgronomica { get; set; }

		public virtual agrotoxico_TAB_ReceitaAgronomica agrotoxico_TAB_ReceitaAgronomica { get; set; }
	}
}
