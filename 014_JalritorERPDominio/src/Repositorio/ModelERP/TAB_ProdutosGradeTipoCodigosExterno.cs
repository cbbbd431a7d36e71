/*
 * An external code for one grid cell. The key to the cell is required, and the code itself is held
 * in another part of the class.
 */
using System;
using System.Collections.Generic;
using System.Data.Entity.Spatial;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
	public partial class TAB_ProdutosGradeTipoCodigosExterno
	{
		public int CodProdutosGradeTipo { get; set; }
		public int Cod { get; set; }

		public virtual TAB_ProdutosGradeTipo TAB_ProdutosGradeTipo { get; set; }
	}
}
