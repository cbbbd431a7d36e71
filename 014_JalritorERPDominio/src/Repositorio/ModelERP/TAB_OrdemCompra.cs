/*
 * Purchase order entity. Its scalar columns (status, company, dates, cost center) live in a
 * sibling part, while this part holds the key and three child sets: external access, approver
 * statuses and items. The constructor starts each set empty.
 */
using System;
using System.Collections.Generic;
using System.Data.Entity.Spatial;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
	public partial class TAB_OrdemCompra
	{
		public TAB_OrdemCompra()
		{
			this.TAB_OrdemCompraAcessoExterno = new HashSet<TAB_OrdemCompraAcessoExterno>();
			this.TAB_OrdemCompraAprovadoresStatus = new HashSet<TAB_OrdemCompraAprovadoresStatus>();
			this.TAB_OrdemCompraItens = new HashSet<TAB_OrdemCompraItens>();
		}

		public int Cod { get; set; }

		public virtual ICollection<TAB_OrdemCompraAcessoExterno> TAB_OrdemCompraAcessoExterno { get; set; }
		public virtual ICollection<TAB_OrdemCompraAprovadoresStatus> TAB_OrdemCompraAprovadoresStatus { get; set; }
		public virtual ICollection<TAB_OrdemCompraItens> TAB_OrdemCompraItens { get; set; }
	}
}
