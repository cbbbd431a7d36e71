/*
 * Key and the aggregation code, level and value indicator text of a DRE item. Descricao and
 * IEntidade come from the Componentes partial.
 */
using System;
using System.Collections.Generic;
using System.Data.Entity.Spatial;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
	public partial class TAB_ContabilidadeDreItens
	{
		public int Cod { get; set; }
		public string CodAGL { get; set; }
		public string NivelAGL { get; set; }
		public string IndVL { get; set; }
	}
}
