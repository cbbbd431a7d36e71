/*
 * Core columns of a bank or cash account, with an optional owning company and the navigation
 * collections of the many tables that reference the account, from certificates and webhooks to
 * cash register closings, payment returns, order payment forms and service orders. Other columns
 * come from the other partial parts of TAB_Bancos. The constructor prepares every collection, so
 * the entity can be used before EF loads anything.
 */
using System;
using System.Collections.Generic;
using System.Data.Entity.Spatial;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
	public partial class TAB_Bancos
	{
		/// <summary>
		/// Each of the eighteen collection navigations starts as an empty HashSet, so a new account
		/// can take child rows at once and code iterating any of them never meets null.
		/// </summary>
		public TAB_Bancos()
		{
			this.TAB_BancosCertificados = new HashSet<TAB_BancosCertificados>();
			this.TAB_BancosEmpresas = new HashSet<TAB_BancosEmpresas>();
			this.TAB_BancosWebhooks = new HashSet<TAB_BancosWebhooks>();
			this.TAB_Contratos = new HashSet<TAB_Contratos>();
			this.TAB_EcommerceFormasPagamento = new HashSet<TAB_EcommerceFormasPagamento>();
			this.TAB_FinanceiroAdiantamentosFormasPagamento = new HashSet<TAB_FinanceiroAdiantamentosFormasPagamento>();
			this.TAB_FinanceiroBancosCaixa = new HashSet<TAB_FinanceiroBancosCaixa>();
			this.TAB_FinanceiroBancosCaixaCego = new HashSet<TAB_FinanceiroBancosCaixaCego>();
			this.TAB_FinanceiroBancosCaixaExtratosConfigIgnorarLancamentosAutomaticos = new HashSet<TAB_FinanceiroBancosCaixaExtratosConfigIgnorarLancamentosAutomaticos>();
			this.TAB_FinanceiroBancosCaixaFechamento = new HashSet<TAB_FinanceiroBancosCaixaFechamento>();
			this.TAB_FinanceiroIntegracoesBancosArquivos = new HashSet<TAB_FinanceiroIntegracoesBancosArquivos>();
			this.TAB_FinanceiroOcorrencias = new HashSet<TAB_FinanceiroOcorrencias>();
			this.TAB_FinanceiroTitulosCobrancasRetornos = new HashSet<TAB_FinanceiroTitulosCobrancasRetornos>();
			this.TAB_FinanceiroTitulosPagamentosRetornos = new HashSet<TAB_FinanceiroTitulosPagamentosRetornos>();
			this.TAB_OrdensServicosNew = new HashSet<TAB_OrdensServicosNew>();
			this.TAB_PedidosFormasPagamento = new HashSet<TAB_PedidosFormasPagamento>();
			this.TAB_RotinasAutomaticasIntegracaoRemessasRetornosBancos = new HashSet<TAB_RotinasAutomaticasIntegracaoRemessasRetornosBancos>();
			this.TAB_UsuariosBancos = new HashSet<TAB_UsuariosBancos>();
		}

		/// <summary>
		/// Penalty and default-interest settings for payments through an intermediary; nullable, so
		/// an account that uses no intermediary can leave them unset.
		/// </summary>
		public decimal? IntermediadorPagamentoMulta { get; set; }
		public decimal? IntermediadorPagamentoJurosMora { get; set; }
		/// <summary>
		/// Daily default interest and penalty charged on collections; nullable like the
		/// intermediary pair above, so code reading them has to treat null as not configured.
		/// </summary>
		public decimal? CobrancaValorJurosMoraDia { get; set; }
		public decimal? CobrancaMulta { get; set; }
		/// <summary>
		/// Optional company key behind the TAB_Empresas navigation; null leaves that navigation
		/// empty, and the TAB_BancosEmpresas rows relate the account to companies separately.
		/// </summary>
		public int? CodEmpresas { get; set; }
		/// <summary>
		/// Optional key named for settling returns; this part declares no navigation property for
		/// it, so only the raw key is available.
		/// </summary>
		public int? CodBancosLiquidacaoRetornos { get; set; }
		public int Cod { get; set; }
		/// <summary>
		/// Non-nullable, so a new account starts with it false until it is set.
		/// </summary>
		public bool ControlarFechamentoCaixa { get; set; }
		public string Descricao { get; set; }

		public virtual TAB_Empresas TAB_Empresas { get; set; }
		public virtual ICollection<TAB_BancosCertificados> TAB_BancosCertificados { get; set; }
		public virtual ICollection<TAB_BancosEmpresas> TAB_BancosEmpresas { get; set; }
		public virtual ICollection<TAB_BancosWebhooks> TAB_BancosWebhooks { get; set; }
		public virtual ICollection<TAB_Contratos> TAB_Contratos { get; set; }
		public virtual ICollection<TAB_EcommerceFormasPagamento> TAB_EcommerceFormasPagamento { get; set; }
		public virtual ICollection<TAB_FinanceiroAdiantamentosFormasPagamento> TAB_FinanceiroAdiantamentosFormasPagamento { get; set; }
		public virtual ICollection<TAB_FinanceiroBancosCaixa> TAB_FinanceiroBancosCaixa { get; set; }
		public virtual ICollection<TAB_FinanceiroBancosCaixaCego> TAB_FinanceiroBancosCaixaCego { get; set; }
		public virtual ICollection<TAB_FinanceiroBancosCaixaExtratosConfigIgnorarLancamentosAutomaticos> TAB_FinanceiroBancosCaixaExtratosConfigIgnorarLancamentosAutomaticos { get; set; }
		public virtual ICollection<TAB_FinanceiroBancosCaixaFechamento> TAB_FinanceiroBancosCaixaFechamento { get; set; }
		public virtual ICollection<TAB_FinanceiroIntegracoesBancosArquivos> TAB_FinanceiroIntegracoesBancosArquivos { get; set; }
		public virtual ICollection<TAB_FinanceiroOcorrencias> TAB_FinanceiroOcorrencias { get; set; }
		public virtual ICollection<TAB_FinanceiroTitulosCobrancasRetornos> TAB_FinanceiroTitulosCobrancasRetornos { get; set; }
		public virtual ICollection<TAB_FinanceiroTitulosPagamentosRetornos> TAB_FinanceiroTitulosPagamentosRetornos { get; set; }
		public virtual ICollection<TAB_OrdensServicosNew> TAB_OrdensServicosNew { get; set; }
		public virtual ICollection<TAB_PedidosFormasPagamento> TAB_PedidosFormasPagamento { get; set; }
		public virtual ICollection<TAB_RotinasAutomaticasIntegracaoRemessasRetornosBancos> TAB_RotinasAutomaticasIntegracaoRemessasRetornosBancos { get; set; }
		public virtual ICollection<TAB_UsuariosBancos> TAB_UsuariosBancos { get; set; }
	}
}
