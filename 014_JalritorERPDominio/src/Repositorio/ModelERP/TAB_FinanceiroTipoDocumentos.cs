/*
 * Financial document type entity with three child sets started empty: TAB_ComexDespesas rows and
 * two sets of advance configurations, one for each of that entity's keys pointing here, the
 * document type and the payment-form document type.
 */
using System;
using System.Collections.Generic;
using System.Data.Entity.Spatial;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
	public partial class TAB_FinanceiroTipoDocumentos
	{
		public TAB_FinanceiroTipoDocumentos()
		{
			this.TAB_ComexDespesas = new HashSet<TAB_ComexDespesas>();
			this.TAB_FinanceiroAdiantamentosConfiguracoes = new HashSet<TAB_FinanceiroAdiantamentosConfiguracoes>();
			this.TAB_FinanceiroAdiantamentosConfiguracoesFormaPagamento = new HashSet<TAB_FinanceiroAdiantamentosConfiguracoes>();
		}

		public int Cod { get; set; }

		public virtual ICollection<TAB_ComexDespesas> TAB_ComexDespesas { get; set; }
		public virtual ICollection<TAB_FinanceiroAdiantamentosConfiguracoes> TAB_FinanceiroAdiantamentosConfiguracoes { get; set; }
		public virtual ICollection<TAB_FinanceiroAdiantamentosConfiguracoes> TAB_FinanceiroAdiantamentosConfiguracoesFormaPagamento { get; set; }
	}
}
