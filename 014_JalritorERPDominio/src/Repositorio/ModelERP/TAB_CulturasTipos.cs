/*
 * Crop type entity holding its key, with Descricao and Ativo added in its .Componentes half. It
 * also carries the collections of TAB_Culturas, TAB_DescontosImpurezas and TAB_EspeciesSementes
 * rows that point at it, each created empty.
 */
using System;
using System.Collections.Generic;
using System.Data.Entity.Spatial;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
	public partial class TAB_CulturasTipos
	{
		public TAB_CulturasTipos()
		{
			this.TAB_Culturas = new HashSet<TAB_Culturas>();
			this.TAB_DescontosImpurezas = new HashSet<TAB_DescontosImpurezas>();
			this.TAB_EspeciesSementes = new HashSet<TAB_EspeciesSementes>();
		}

		public int Cod { get; set; }

		public virtual ICollection<TAB_Culturas> TAB_Culturas { get; set; }
		public virtual ICollection<TAB_DescontosImpurezas> TAB_DescontosImpurezas { get; set; }
		public virtual ICollection<TAB_EspeciesSementes> TAB_EspeciesSementes { get; set; }
	}
}
