/*
 * Entity Framework entity for one fiscal note row. It holds weights, totals, retained taxes with
 * their bases, required keys to company, customer and nature of operation, and optional keys to
 * addresses, transporter, contract, users, ECF and e-commerce. Below those come the reference
 * navigations and the sets of child rows that point back at the note. The constructor gives every
 * set an empty HashSet, so code can attach children to a new note before it is saved. Sibling
 * parts of this partial class add issue time, expenses, direction and mail notice state.
 */
using System;
using System.Collections.Generic;
using System.Data.Entity.Spatial;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
	public partial class TAB_Notas
	{
		/// <summary>
		/// Each set starts empty rather than null, so Add and foreach on a note built in memory do
		/// not throw on a missing set.
		/// </summary>
		public TAB_Notas()
		{
			this.TAB_ClientesPontosFidelidade = new HashSet<TAB_ClientesPontosFidelidade>();
			this.TAB_ContratosDetalhesFaturamentoVenda = new HashSet<TAB_ContratosDetalhesFaturamentoVenda>();
			this.TAB_ContratosGraosCPRBaixas = new HashSet<TAB_ContratosGraosCPRBaixas>();
			this.TAB_FinanceiroTitulos = new HashSet<TAB_FinanceiroTitulos>();
			this.TAB_ICMGuiasDocumentos = new HashSet<TAB_ICMGuiasDocumentos>();
			this.TAB_Kardex = new HashSet<TAB_Kardex>();
			this.TAB_NotasArquivos = new HashSet<TAB_NotasArquivos>();
			this.TAB_NotasAssinaturas = new HashSet<TAB_NotasAssinaturas>();
			this.TAB_NotasCentrosCusto = new HashSet<TAB_NotasCentrosCusto>();
			this.TAB_NotasFormasPagamento = new HashSet<TAB_NotasFormasPagamento>();
			this.TAB_NotasImpostosProvenienteDocumentoFiscal = new HashSet<TAB_NotasImpostosProvenienteDocumentoFiscal>();
			this.TAB_NotasItens = new HashSet<TAB_NotasItens>();
			// Two sets of the same child type, told apart only by their suffixes. EF's conventions
			// cannot pair two relationships of one type, so each needs its own explicit mapping.
			this.TAB_NotasItensRateioFreteCTe_CTE = new HashSet<TAB_NotasItensRateioFreteCTe>();
			this.TAB_NotasItensRateioFreteCTe_Referenciada = new HashSet<TAB_NotasItensRateioFreteCTe>();
			this.TAB_NotasItensRessarcimentoICMSST = new HashSet<TAB_NotasItensRessarcimentoICMSST>();
			// TAB_NotasReferenciadas has two keys into TAB_Notas, CodNotas and CodNotaOrigem, with
			// navigations TAB_Notas and TAB_Notas_Origem. A note can therefore sit on either side
			// of a reference, and these two sets are the inverse ends of those links.
			this.TAB_NotasReferenciadas = new HashSet<TAB_NotasReferenciadas>();
			this.TAB_NotasReferenciadasOrigem = new HashSet<TAB_NotasReferenciadas>();
			this.TAB_ProdutosValorComercialMovimentacao = new HashSet<TAB_ProdutosValorComercialMovimentacao>();
			this.TAB_ProdutosVendaCompraFutura = new HashSet<TAB_ProdutosVendaCompraFutura>();
			this.TAB_SIGEPObjetos = new HashSet<TAB_SIGEPObjetos>();
			this.agrotoxico_TAB_NotasIntegracoes = new HashSet<Jalritor.ERP.Dominio.Repositorio.ModelAgrotoxico.agrotoxico_TAB_NotasIntegracoes>();
		}

		/// <summary>
		/// Key that child rows store in their CodNotas columns, as TAB_NotasCentrosCusto and
		/// TAB_NotasReferenciadas do.
		/// </summary>
		public int Cod { get; set; }
		/// <summary>
		/// Weights and money are nullable decimals. Lifted arithmetic makes any sum with a null
		/// side null: for example, 100 + ValorFrete is null when ValorFrete is null. Totals
		/// therefore need ?? 0 on each term.
		/// </summary>
		public decimal? PesoBruto { get; set; }
		public decimal? PesoLiquido { get; set; }
		public decimal? ValorDesconto { get; set; }
		public decimal? ValorAcrescimo { get; set; }
		public decimal? ValorFrete { get; set; }
		public decimal? ValorContabil { get; set; }
		public decimal? ValorTotalProduto { get; set; }
		public decimal? ValorTotalServico { get; set; }
		public decimal? ValorFunrural { get; set; }
		public decimal? ValorINSS { get; set; }
		public decimal? ValorSenar { get; set; }
		public decimal? ValorRoyalties { get; set; }
		public decimal? BaseCalculoINSS { get; set; }
		public decimal? DescontoPontosFidelidade { get; set; }
		/// <summary>
		/// Each retained tax sits next to its base, such as ValorCSLL with BaseCalculoCSLL. Nothing
		/// here derives one from the other, so writers keep the pair consistent.
		/// </summary>
		public decimal? BaseCalculoCSLL { get; set; }
		public decimal? ValorCSLL { get; set; }
		public decimal? BaseCalculoIRRF { get; set; }
		public decimal? ValorIRF { get; set; }
		public decimal? BaseCalculoCOFINSRetencao { get; set; }
		public decimal? ValorCOFINSRetencao { get; set; }
		public decimal? BaseCalculoPISRetencao { get; set; }
		public decimal? ValorPISRetencao { get; set; }
		/// <summary>
		/// Nullable keys mark optional links. CodEmpresas, CodClientes and CodNaturezaOperacao are
		/// plain ints and always hold a value, which is 0 if never set.
		/// </summary>
		public int? CodClientesEnderecos { get; set; }
		public int? CodClientesEnderecosRetirada { get; set; }
		public int CodEmpresas { get; set; }
		public int? CodECommerce { get; set; }
		public int CodClientes { get; set; }
		public int? CodTransportadores { get; set; }
		public int? CodUsuariosCriacao { get; set; }
		public int? CodUsuariosCancelamento { get; set; }
		public int CodNaturezaOperacao { get; set; }
		public int? CodContratos { get; set; }
		public int? CodComexProcessos { get; set; }
		public int? CodMotivoCancelamento { get; set; }
		public int? CodECF { get; set; }
		public DateTime? DataControleSincronizacao { get; set; }
		public long NumeroNota { get; set; }
		public DateTime DataEmissao { get; set; }
		/// <summary>
		/// Status and own-issue flag are plain strings, and this type places no limit on their
		/// values.
		/// </summary>
		public string Situacao { get; set; }
		public string EmissaoPropria { get; set; }
		public string NFeID { get; set; }

		/// <summary>
		/// Navigations are virtual so EF6 can override them in proxy subclasses and load them
		/// lazily when proxy creation is on.
		/// </summary>
		public virtual TAB_Clientes TAB_Clientes { get; set; }
		public virtual TAB_ClientesEnderecos TAB_ClientesEnderecos { get; set; }
		public virtual TAB_ClientesEnderecos TAB_ClientesEnderecos_Retirada { get; set; }
		/// <summary>
		/// The transporter is typed as TAB_Clientes, so transporters are customer rows. Along with
		/// the second address and the two user navigations, these same-type pairs need explicit
		/// mapping.
		/// </summary>
		public virtual TAB_Clientes TAB_Clientes_Transportador { get; set; }
		public virtual TAB_ComexProcessos TAB_ComexProcessos { get; set; }
		public virtual TAB_Contratos TAB_Contratos { get; set; }
		/// <summary>
		/// ECF comes from the PAF model namespace and the integrations set from the agrochemical
		/// one.
		/// </summary>
		public virtual Jalritor.ERP.Dominio.Repositorio.ModelPAF.paf_TAB_ECF TAB_ECF { get; set; }
		public virtual TAB_ECommerce TAB_ECommerce { get; set; }
		public virtual TAB_Empresas TAB_Empresas { get; set; }
		public virtual TAB_Motivos TAB_Motivos { get; set; }
		public virtual TAB_NaturezaOperacao TAB_NaturezaOperacao { get; set; }
		public virtual TAB_Usuarios TAB_Usuarios { get; set; }
		public virtual TAB_Usuarios TAB_Usuarios_Cancelamento { get; set; }
		public virtual ICollection<TAB_ClientesPontosFidelidade> TAB_ClientesPontosFidelidade { get; set; }
		public virtual ICollection<TAB_ContratosDetalhesFaturamentoVenda> TAB_ContratosDetalhesFaturamentoVenda { get; set; }
		public virtual ICollection<TAB_ContratosGraosCPRBaixas> TAB_ContratosGraosCPRBaixas { get; set; }
		public virtual ICollection<TAB_FinanceiroTitulos> TAB_FinanceiroTitulos { get; set; }
		public virtual ICollection<TAB_ICMGuiasDocumentos> TAB_ICMGuiasDocumentos { get; set; }
		public virtual ICollection<TAB_Kardex> TAB_Kardex { get; set; }
		public virtual ICollection<TAB_NotasArquivos> TAB_NotasArquivos { get; set; }
		public virtual ICollection<TAB_NotasAssinaturas> TAB_NotasAssinaturas { get; set; }
		public virtual ICollection<TAB_NotasCentrosCusto> TAB_NotasCentrosCusto { get; set; }
		public virtual ICollection<TAB_NotasFormasPagamento> TAB_NotasFormasPagamento { get; set; }
		public virtual ICollection<TAB_NotasImpostosProvenienteDocumentoFiscal> TAB_NotasImpostosProvenienteDocumentoFiscal { get; set; }
		public virtual ICollection<TAB_NotasItens> TAB_NotasItens { get; set; }
		public virtual ICollection<TAB_NotasItensRateioFreteCTe> TAB_NotasItensRateioFreteCTe_CTE { get; set; }
		public virtual ICollection<TAB_NotasItensRateioFreteCTe> TAB_NotasItensRateioFreteCTe_Referenciada { get; set; }
		public virtual ICollection<TAB_NotasItensRessarcimentoICMSST> TAB_NotasItensRessarcimentoICMSST { get; set; }
		public virtual ICollection<TAB_NotasReferenciadas> TAB_NotasReferenciadas { get; set; }
		public virtual ICollection<TAB_NotasReferenciadas> TAB_NotasReferenciadasOrigem { get; set; }
		public virtual ICollection<TAB_ProdutosValorComercialMovimentacao> TAB_ProdutosValorComercialMovimentacao { get; set; }
		public virtual ICollection<TAB_ProdutosVendaCompraFutura> TAB_ProdutosVendaCompraFutura { get; set; }
		public virtual ICollection<TAB_SIGEPObjetos> TAB_SIGEPObjetos { get; set; }
		public virtual ICollection<Jalritor.ERP.Dominio.Repositorio.ModelAgrotoxico.agrotoxico_TAB_NotasIntegracoes> agrotoxico_TAB_NotasIntegracoes { get; set; }
	}
}
