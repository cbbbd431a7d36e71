/*
 * Label barcode configurator: an optional price type and the label layout configurations that
 * point to it; the Api part adds the digit ranges used to read a barcode.
 */
using System;
using System.Collections.Generic;
using System.Data.Entity.Spatial;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
	public partial class TAB_ConfiguradorCodigoBarrasEtiquetas
	{
		public TAB_ConfiguradorCodigoBarrasEtiquetas()
		{
			this.TAB_EtiquetasLayoutsConfiguracoes = new HashSet<TAB_EtiquetasLayoutsConfiguracoes>();
		}

		public int Cod { get; set; }
		public int? CodProdutosPrecosTipos { get; set; }

		public virtual TAB_ProdutosPrecosTipos TAB_ProdutosPrecosTipos { get; set; }
		public virtual ICollection<TAB_EtiquetasLayoutsConfiguracoes> TAB_EtiquetasLayoutsConfiguracoes { get; set; }
	}
}
