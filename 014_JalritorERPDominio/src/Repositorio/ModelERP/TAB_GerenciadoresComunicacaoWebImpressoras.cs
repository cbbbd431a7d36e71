/*
 * Links one printer to one web communication manager; both keys are non-nullable, so every row
 * names a printer and a manager.
 */
using System;
using System.Collections.Generic;
using System.Data.Entity.Spatial;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
	public partial class TAB_GerenciadoresComunicacaoWebImpressoras
	{
		public int Cod { get; set; }
		public int CodImpressoras { get; set; }
		public int CodGerenciadoresComunicacaoWeb { get; set; }

		public virtual TAB_GerenciadoresComunicacaoWeb TAB_GerenciadoresComunicacaoWeb { get; set; }
		public virtual TAB_Impressoras TAB_Impressoras { get; set; }
	}
}
