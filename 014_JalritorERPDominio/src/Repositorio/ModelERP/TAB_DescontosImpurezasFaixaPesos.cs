/*
 * Weight band row holding PesoInicial, PesoFinal and PercentualDesconto, all required decimals,
 * under the TAB_DescontosImpurezas named by CodDescontoImpureza.
 */
using System;
using System.Collections.Generic;
using System.Data.Entity.Spatial;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
	public partial class TAB_DescontosImpurezasFaixaPesos
	{
		public int Cod { get; set; }
		public decimal PesoInicial { get; set; }
		public decimal PesoFinal { get; set; }
		public decimal PercentualDesconto { get; set; }
		public int CodDescontoImpureza { get; set; }

		public virtual TAB_DescontosImpurezas TAB_DescontosImpurezas { get; set; }
	}
}
