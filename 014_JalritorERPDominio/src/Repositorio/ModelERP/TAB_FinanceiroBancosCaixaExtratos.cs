/*
 * Bank statement line entity with a nullable value and its reconciliation rows, the same row type
 * cash entries hold; the constructor starts that set empty.
 */
using System;
using System.Collections.Generic;
using System.Data.Entity.Spatial;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
	public partial class TAB_FinanceiroBancosCaixaExtratos
	{
		public TAB_FinanceiroBancosCaixaExtratos()
		{
			this.TAB_FinanceiroBancosCaixaExtratosConciliacao = new HashSet<TAB_FinanceiroBancosCaixaExtratosConciliacao>();
		}

		public int Cod { get; set; }
		public decimal? Valor { get; set; }

		public virtual ICollection<TAB_FinanceiroBancosCaixaExtratosConciliacao> TAB_FinanceiroBancosCaixaExtratosConciliacao { get; set; }
	}
}
