/*
 * Financial title entity: its amounts (value, paid value, rate, card fee, seller commissions,
 * discounts) and optional keys to company, customer, note, card brand, situation, transport
 * documents, advance payment form and Comex process rows, each with a virtual navigation. Nine
 * child sets hold its payments, occurrences, files, cost centre splits, collection notes,
 * collection and payment returns, expenses and e-commerce rows. The class also declares Validar
 * and the bank, card and payment columns used by the financial rules.
 */
using System;
using System.Collections.Generic;
using System.Data.Entity.Spatial;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
	public partial class TAB_FinanceiroTitulos
	{
		/// <summary>
		/// Every child set starts empty, so a new title can take children without null checks
		/// before it is saved.
		/// </summary>
		public TAB_FinanceiroTitulos()
		{
			this.TAB_DespesasVexpenses = new HashSet<TAB_DespesasVexpenses>();
			this.TAB_FinanceiroOcorrencias = new HashSet<TAB_FinanceiroOcorrencias>();
			this.TAB_FinanceiroTitulosArquivos = new HashSet<TAB_FinanceiroTitulosArquivos>();
			this.TAB_FinanceiroTitulosCentrosCusto = new HashSet<TAB_FinanceiroTitulosCentrosCusto>();
			this.TAB_FinanceiroTitulosCobranca = new HashSet<TAB_FinanceiroTitulosCobranca>();
			this.TAB_FinanceiroTitulosCobrancasRetornos = new HashSet<TAB_FinanceiroTitulosCobrancasRetornos>();
			this.TAB_FinanceiroTitulosECommerce = new HashSet<TAB_FinanceiroTitulosECommerce>();
			this.TAB_FinanceiroTitulosPagamentos = new HashSet<TAB_FinanceiroTitulosPagamentos>();
			this.TAB_FinanceiroTitulosPagamentosRetornos = new HashSet<TAB_FinanceiroTitulosPagamentosRetornos>();
		}

		public int Cod { get; set; }
		public decimal? ComissaoVendedor { get; set; }
		public decimal? ComissaoVendedorAuxiliar { get; set; }
		/// <summary>
		/// DescontoPontualidade sits beside a percentage and a value form of the same discount; all
		/// three are nullable and this class keeps nothing consistent between them.
		/// </summary>
		public decimal? DescontoAntecipacao { get; set; }
		public decimal? DescontoPontualidade { get; set; }
		public decimal? DescontoPontualidadePercentual { get; set; }
		public decimal? DescontoPontualidadeValor { get; set; }
		/// <summary>
		/// Taxa and ValorTaxaCartao are separate nullable decimals, and TaxaBancaria is a third
		/// one; none is derived from another here.
		/// </summary>
		public decimal? Taxa { get; set; }
		public decimal? Valor { get; set; }
		public decimal? ValorTaxaCartao { get; set; }
		/// <summary>
		/// ValorPago is stored apart from Valor; this class does not sum the rows of
		/// TAB_FinanceiroTitulosPagamentos into it.
		/// </summary>
		public decimal? ValorPago { get; set; }
		public int? CodComexProcessosFinanceiroDespesas { get; set; }
		public int? CodEmpresas { get; set; }
		public int? CodConhecimentosTransporteOS { get; set; }
		public int? CodBandeirasCartao { get; set; }
		public int? CodFinanceiroAdiantamentosFormasPagamento { get; set; }
		public int? CodClientes { get; set; }
		public int? CodConhecimentosTransporte { get; set; }
		/// <summary>
		/// Nullable, so a title may have no situation; the TAB_FinanceiroTitulosSituacao row in
		/// turn lists its titles in TAB_FinanceiroTitulos.
		/// </summary>
		public int? CodFinanceiroTitulosSituacao { get; set; }
		public int? CodComexProcessosFinanceiroPagamentosRecebimentos { get; set; }
		public int? CodNotas { get; set; }
		public int? CodComexProcessos { get; set; }

		public virtual TAB_BandeirasCartao TAB_BandeirasCartao { get; set; }
		public virtual TAB_Clientes TAB_Clientes { get; set; }
		public virtual TAB_ComexProcessos TAB_ComexProcessos { get; set; }
		public virtual TAB_ComexProcessosFinanceiroDespesas TAB_ComexProcessosFinanceiroDespesas { get; set; }
		public virtual TAB_ComexProcessosFinanceiroPagamentosRecebimentos TAB_ComexProcessosFinanceiroPagamentosRecebimentos { get; set; }
		public virtual TAB_ConhecimentosTransporte TAB_ConhecimentosTransporte { get; set; }
		public virtual TAB_ConhecimentosTransporteOS TAB_ConhecimentosTransporteOS { get; set; }
		public virtual TAB_Empresas TAB_Empresas { get; set; }
		/// <summary>
		/// Navigation for CodFinanceiroAdiantamentosFormasPagamento; the separate
		/// CodFinanceiroAdiantamentos key has no navigation of its own.
		/// </summary>
		public virtual TAB_FinanceiroAdiantamentosFormasPagamento TAB_FinanceiroAdiantamentosFormasPagamento { get; set; }
		public virtual TAB_FinanceiroTitulosSituacao TAB_FinanceiroTitulosSituacao { get; set; }
		public virtual TAB_Notas TAB_Notas { get; set; }
		public virtual ICollection<TAB_DespesasVexpenses> TAB_DespesasVexpenses { get; set; }
		public virtual ICollection<TAB_FinanceiroOcorrencias> TAB_FinanceiroOcorrencias { get; set; }
		public virtual ICollection<TAB_FinanceiroTitulosArquivos> TAB_FinanceiroTitulosArquivos { get; set; }
		public virtual ICollection<TAB_FinanceiroTitulosCentrosCusto> TAB_FinanceiroTitulosCentrosCusto { get; set; }
		public virtual ICollection<TAB_FinanceiroTitulosCobranca> TAB_FinanceiroTitulosCobranca { get; set; }
		/// <summary>
		/// Both return types point back through a nullable CodFinanceiroTitulos, so a collection or
		/// payment return can be stored before it is matched to a title.
		/// </summary>
		public virtual ICollection<TAB_FinanceiroTitulosCobrancasRetornos> TAB_FinanceiroTitulosCobrancasRetornos { get; set; }
		public virtual ICollection<TAB_FinanceiroTitulosECommerce> TAB_FinanceiroTitulosECommerce { get; set; }
		public virtual ICollection<TAB_FinanceiroTitulosPagamentos> TAB_FinanceiroTitulosPagamentos { get; set; }
		public virtual ICollection<TAB_FinanceiroTitulosPagamentosRetornos> TAB_FinanceiroTitulosPagamentosRetornos { get; set; }
	}
}
