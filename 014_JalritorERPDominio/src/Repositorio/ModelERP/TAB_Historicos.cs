/*
 * Holds a history entry's key and the TAB_FinanceiroBancosCaixa rows that refer to it.
 */
using System;
using System.Collections.Generic;
using System.Data.Entity.Spatial;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
	public partial class TAB_Historicos
	{
		public TAB_Historicos()
		{
			// Starts empty, so a new entry has a non-null collection.
			this.TAB_FinanceiroBancosCaixa = new HashSet<TAB_FinanceiroBancosCaixa>();
		}

		public int Cod { get; set; }

		public virtual ICollection<TAB_FinanceiroBancosCaixa> TAB_FinanceiroBancosCaixa { get; set; }
	}
}
