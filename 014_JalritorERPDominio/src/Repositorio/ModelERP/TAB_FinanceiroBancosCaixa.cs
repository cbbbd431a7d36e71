/*
 * Bank and cash entry entity: its value, the payment intermediary transfer fee, and optional
 * chart-of-accounts, bank and history keys with their navigations. Four child sets hang from it:
 * expenses, attached files, cost centre splits and statement reconciliations, all started empty by
 * the constructor so a new entry takes children without null checks.
 */
using System;
using System.Collections.Generic;
using System.Data.Entity.Spatial;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
	public partial class TAB_FinanceiroBancosCaixa
	{
		public TAB_FinanceiroBancosCaixa()
		{
			this.TAB_DespesasVexpenses = new HashSet<TAB_DespesasVexpenses>();
			this.TAB_FinanceiroBancosCaixaArquivos = new HashSet<TAB_FinanceiroBancosCaixaArquivos>();
			this.TAB_FinanceiroBancosCaixaCentrosCusto = new HashSet<TAB_FinanceiroBancosCaixaCentrosCusto>();
			// TAB_FinanceiroBancosCaixaExtratos holds a set of the same
			// TAB_FinanceiroBancosCaixaExtratosConciliacao type, so these rows connect cash
			// entries with statement lines.
			this.TAB_FinanceiroBancosCaixaExtratosConciliacao = new HashSet<TAB_FinanceiroBancosCaixaExtratosConciliacao>();
		}

		public int Cod { get; set; }
		public decimal? Valor { get; set; }
		public decimal? IntermediadorPagamentoTaxaTransferencia { get; set; }
		public int? CodPlanoContas { get; set; }
		public int? CodBancos { get; set; }
		public int? CodHistoricos { get; set; }

		public virtual TAB_Bancos TAB_Bancos { get; set; }
		public virtual TAB_ContabilidadePlanoContas TAB_ContabilidadePlanoContas { get; set; }
		public virtual TAB_Historicos TAB_Historicos { get; set; }
		public virtual ICollection<TAB_DespesasVexpenses> TAB_DespesasVexpenses { get; set; }
		public virtual ICollection<TAB_FinanceiroBancosCaixaArquivos> TAB_FinanceiroBancosCaixaArquivos { get; set; }
		public virtual ICollection<TAB_FinanceiroBancosCaixaCentrosCusto> TAB_FinanceiroBancosCaixaCentrosCusto { get; set; }
		public virtual ICollection<TAB_FinanceiroBancosCaixaExtratosConciliacao> TAB_FinanceiroBancosCaixaExtratosConciliacao { get; set; }
	}
}
