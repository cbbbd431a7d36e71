/*
 * Cheque key, nullable amount and attached files; the files collection starts empty, so
 * attachments can be added to a new cheque.
 */
using System;
using System.Collections.Generic;
using System.Data.Entity.Spatial;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
	public partial class TAB_Cheques
	{
		public TAB_Cheques()
		{
			this.TAB_ChequesArquivos = new HashSet<TAB_ChequesArquivos>();
		}

		public int Cod { get; set; }
		public decimal? Valor { get; set; }

		public virtual ICollection<TAB_ChequesArquivos> TAB_ChequesArquivos { get; set; }
	}
}
