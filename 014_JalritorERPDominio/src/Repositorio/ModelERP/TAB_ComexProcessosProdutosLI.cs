/*
 * LI entry of an import-process product, holding only its key and the required product-line link.
 */
using System;
using System.Collections.Generic;
using System.Data.Entity.Spatial;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
	public partial class TAB_ComexProcessosProdutosLI
	{
		public int Cod { get; set; }
		public int CodComexProcessosProdutos { get; set; }

		public virtual TAB_ComexProcessosProdutos TAB_ComexProcessosProdutos { get; set; }
	}
}
