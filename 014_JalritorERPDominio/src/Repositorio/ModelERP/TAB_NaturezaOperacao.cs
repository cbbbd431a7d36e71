/*
 * Holds one record of operation-nature settings as a flat set of auto-properties, plus twenty-one
 * navigation collections that link it to records of other types. The constructor is the only logic
 * here. It gives every collection an empty HashSet, so a newly created instance can be enumerated
 * or added to without a null check. The scalar properties have no validation and no defaults
 * beyond C#'s own, so most flags and codes start as null and the few non-nullable ones start as 0
 * or false. The class is declared partial, so other parts with the same name and namespace merge
 * into this type.
 */
using System;
using System.Collections.Generic;
using Jalritor.Util;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    public partial class TAB_NaturezaOperacao
    {
        /// <summary>
        /// Fills each of the twenty-one navigation properties with a new, empty HashSet, so adding
        /// to or counting related records on a new instance does not throw a null reference. The
        /// setters stay public, so a caller can still replace a collection or set it to null
        /// afterwards, and this guarantee only holds for instances built through this constructor.
        /// </summary>
        public TAB_NaturezaOperacao()
        {
            // HashSet ignores an Add of an item it already holds, judged by the element type's
            // Equals and GetHashCode. Those are reference equality unless the type overrides them,
            // so adding the same object twice leaves Count at 1.
            TAB_ComexProcessos = new HashSet<TAB_ComexProcessos>();
            TAB_Contratos = new HashSet<TAB_Contratos>();
            // TAB_ContratosFaturamentoVenda gets its own set even though it holds the same element
            // type as TAB_Contratos. A contract placed in one set does not appear in the other, so
            // the two are separate relations, not two views of one list.
            TAB_ContratosFaturamentoVenda = new HashSet<TAB_Contratos>();
            TAB_ECommerces = new HashSet<TAB_ECommerce>();
            TAB_EmpresasNaturezaOperacao = new HashSet<TAB_EmpresasNaturezaOperacao>();
            TAB_NaturezaOperacaoGraos = new HashSet<TAB_NaturezaOperacaoGraos>();
            TAB_Notas = new HashSet<TAB_Notas>();
            TAB_OrdensServicosNew = new HashSet<TAB_OrdensServicosNew>();
            TAB_PedidosConfiguradorCopia = new HashSet<TAB_PedidosConfiguradorCopia>();
            TAB_RegrasComissoes = new HashSet<TAB_RegrasComissoes>();
            TAB_RegrasEnvioDocumentosNaturezas = new HashSet<TAB_RegrasEnvioDocumentosNaturezas>();
            TAB_RegrasICMSNaturezaOperacao = new HashSet<TAB_RegrasICMSNaturezaOperacao>();
            TAB_RegrasPisCofinsNaturezaOperacao = new HashSet<TAB_RegrasPisCofinsNaturezaOperacao>();
            TAB_RegrasPisCofinsRetencao = new HashSet<TAB_RegrasPisCofinsRetencao>();
            TAB_Romaneios = new HashSet<TAB_Romaneios>();
            TAB_RotinasAutomaticasEnvioMensagensNaturezasOperacoes = new HashSet<TAB_RotinasAutomaticasEnvioMensagensNaturezasOperacoes>();
            TAB_RotinasAutomaticasGiverNaturezasOperacoes = new HashSet<TAB_RotinasAutomaticasGiverNaturezasOperacoes>();
            TAB_RotinasAutomaticasLancamentoCte = new HashSet<TAB_RotinasAutomaticasLancamentoCte>();
            TAB_UsuariosNaturezaOperacao = new HashSet<TAB_UsuariosNaturezaOperacao>();
            TAB_NaturezaOperacaoGeradorRelatorios = new HashSet<TAB_NaturezaOperacaoGeradorRelatorios>();
            TAB_ECommerceNaturezaOperacao = new HashSet<TAB_ECommerceNaturezaOperacao>();
        }

        /// <summary>
        /// Cod is a non-nullable int, so a new instance reports 0 here until it is assigned, never
        /// null.
        /// </summary>
        public int Cod { get; set; }
        /// <summary>
        /// Most flags in this class are bool?, so each has three states: true, false, and null when
        /// never set. A test such as AtualizaLivrosFiscais == true treats null as false, while
        /// reading .Value on a null flag throws InvalidOperationException.
        /// </summary>
        public bool? AtualizaLivrosFiscais { get; set; }
        public bool? AquisicaoServicos { get; set; }
        /// <summary>
        /// This is a byte?, not a bool?, so it can hold 0 to 255 or null. Reading it as a yes/no
        /// would merge every nonzero value.
        /// </summary>
        public byte? AtualizaFlex { get; set; }
        public bool? AtualizarCustoReposicaoCadastroProduto { get; set; }
        public bool? AtualizarValorComercial { get; set; }
        /// <summary>
        /// Unlike its neighbours, this byte is non-nullable, so a new instance holds 0 and cannot
        /// express "not set".
        /// </summary>
        public byte OrigemValorComercial { get; set; }
        public bool? AtualizaSomenteICM { get; set; }
        public string BaseCalculoCreditoPisCofins { get; set; }
        public bool? Bonificacao { get; set; }
        public bool? CalcularFundoReformaRS { get; set; }
        public bool? CarregarCustoNotaOrigemValorUnitario { get; set; }
        public bool? CompraPneusSofit { get; set; }
        public bool? CalcularFUNDERSUL { get; set; }
        public bool? CalcularFUNDEMS { get; set; }
        public bool? CalcularCDO { get; set; }
        public int? CodBancos { get; set; }
        public int? CodPlanoContas { get; set; }
        /// <summary>
        /// This is typed int? although it sits among flags, so it must be compared as a number.
        /// Comparing it with a bool does not compile.
        /// </summary>
        public int? ConsiderarIPI { get; set; }
        public bool? ConsiderarMercadoriasBonificadasCusto { get; set; }
        public bool? ConsiderarIcmsSTRetidoCusto { get; set; }
        public bool? ConsumoProprio { get; set; }
        public bool? CompraMercadorias { get; set; }
        public bool? CompraEntregaFutura { get; set; }
        public int? CodProdutosPrecosTiposMinimo { get; set; }
        public string CodTipoCreditoPisCofins { get; set; }
        public string CodigoContribuicaoSocial { get; set; }
        public string CSTIPI { get; set; }
        public string CodigoEnquadramentoIPI { get; set; }
        public bool? CalcularDiferencialAliquota { get; set; }
        public int? CodContratosModelos { get; set; }
        /// <summary>
        /// Only the numeric code is stored here. No navigation property in this class points to the
        /// record it names, and null means no code was given.
        /// </summary>
        public int? CodNaturezaOperacaoBuscaNFComporOutrasDeducoes { get; set; }
        public int? CodNaturezaOperacaoTransferencia { get; set; }
        public int? ComissaoRepresentante { get; set; }
        public string Descricao { get; set; }
        public bool? Inativo { get; set; }
        public bool? InativoRelatorios { get; set; }
        /// <summary>
        /// The six CFOP values and the CSOSN and CST fields below are strings. Leading zeros and
        /// any formatting are kept exactly as stored, and this class checks no length or numeric
        /// range.
        /// </summary>
        public string CFOPDentro { get; set; }
        public string CFOPDentroServicos { get; set; }
        public string CFOPDentroST { get; set; }
        public string CFOPFora { get; set; }
        public string CFOPForaServicos { get; set; }
        public string CFOPForaST { get; set; }
        public string CSOSNDentro { get; set; }
        public string CSOSNFora { get; set; }
        public string CSTDentro { get; set; }
        public string CSTFora { get; set; }
        public string CSTPis { get; set; }
        public string CSTCofins { get; set; }
        public bool? Cofins { get; set; }
        public bool? Custo { get; set; }
        /// <summary>
        /// Nothing in this class sets this timestamp, so a new instance has null until a caller
        /// assigns it.
        /// </summary>
        public DateTime? DataUltimaAlteracao { get; set; }
        public bool? DescontarFETHAB { get; set; }
        public bool? DescontarIMAFIR { get; set; }
        public bool? DescontarIAGRO { get; set; }
        public bool? DescontarFUNDEINFRA { get; set; }
        public bool? DevolucaoNotaOrigem { get; set; }
        public bool? DevolucaoRemessaEntregaFutura { get; set; }
        public bool? DevolucaoCompraVendaEntregaFutura { get; set; }
        /// <summary>
        /// Decimal values here are stored as given, with no scale or range check. Whether 5 means
        /// five percent or a factor of 0.05 is up to the code that reads them.
        /// </summary>
        public decimal? DescontoPontualidade { get; set; }
        public bool? EmiteGNRE { get; set; }
        public bool? EmiteNFSe { get; set; }
        public bool? EmiteNota { get; set; }
        public bool? EmiteRelatoriosPersonalizados { get; set; }
        public bool? EmiteCTe { get; set; }
        /// <summary>
        /// This is a plain bool, so a new instance holds false rather than null. Along with
        /// OrigemValorComercial and ConsiderarValorDifAliquotaComAntecipacao, it is one of only
        /// three non-nullable options besides Cod.
        /// </summary>
        public bool EnviarSMS { get; set; }
        public bool? EnviarEmailOrdemEntrega { get; set; }
        public bool? EmiteNFCERecebimento { get; set; }
        public bool? EnviarMovimentoIntegracoesEstaduaisAgrotoxicos { get; set; }
        public byte? FinalidadeNFe { get; set; }
        /// <summary>
        /// The eight FormaPagamento options are separate byte? values. This class does not check
        /// that they agree with each other or that any of them is set.
        /// </summary>
        public byte? FormaPagamentoDinheiro { get; set; }
        public byte? FormaPagamentoAPrazo { get; set; }
        public byte? FormaPagamentoBoleto { get; set; }
        public byte? FormaPagamentoCartao { get; set; }
        public byte? FormaPagamentoCheque { get; set; }
        public byte? FormaPagamentoCredito { get; set; }
        public byte? FormaPagamentoDevolucao { get; set; }
        public byte? FormaPagamentoValePresente { get; set; }
        public bool? GeraDiferencialAliquota { get; set; }
        public bool? GravarCustoReposicaoCustoMedio { get; set; }
        public bool? AtualizarCustosDevolucaoCompra { get; set; }
        public bool? GerarRegistroR4010 { get; set; }
        public bool? HabilitarAssinaturaEletronica { get; set; }
        public bool? ImportarProdutosSemFazerVinculoNotaOrigem { get; set; }
        public bool? IntegrarMobile { get; set; }
        public bool? IntegraSofit { get; set; }
        public byte? IncluirIPIBaseICMS { get; set; }
        public bool? IntegrarCyberlog { get; set; }
        public bool? ListarRelatorioFiscalSaidasMS { get; set; }
        public string Mensagem { get; set; }
        public bool? NaoEmitirReceituario { get; set; }
        public bool? NaoEnviarEmail { get; set; }
        public bool? NaoGravarCustosNF { get; set; }
        public string NaturezaReceitaPisCofins { get; set; }
        public bool? NaoControlarPrecoMinimo { get; set; }
        public bool? NaoBloquearVendaQuantidadeDiferenteEmbalagem { get; set; }
        public bool? NaoCalculaIPI { get; set; }
        public bool? NaoCalculaFCP { get; set; }
        public bool? NaoValidarLimiteCredito { get; set; }
        public bool? NFSeCalcularISSQN { get; set; }
        public bool? NFSeReterISSQN { get; set; }
        public bool? NFSeReterPisCofins { get; set; }
        public bool? NFSeReterCSLL { get; set; }
        public bool? NFSeReterIRRF { get; set; }
        public bool? NFSeReterINSS { get; set; }
        public bool? NFSeNaoConsiderarDeducoesBaseCalculoINSS { get; set; }
        public bool? NFSeNaoConsiderarDeducoesBaseCalculoISSQN { get; set; }
        public bool? NFSeNaoConsiderarDeducoesBaseCalculoIRRF { get; set; }
        public bool? NFSeNaoConsiderarDeducoesBaseCalculoCSLL { get; set; }
        public bool? Pis { get; set; }
        public bool? PrestacaoServicos { get; set; }
        public decimal? PercentualFundoReformaRS { get; set; }
        public decimal? PercentualDeducao { get; set; }
        public bool? PermiteAdicionarProdutoSemValorNF { get; set; }
        public bool? RemessaCompraFutura { get; set; }
        public bool? RemessaEntregaFutura { get; set; }
        public string Serie { get; set; }
        public bool? SolicitarNotaOrigem { get; set; }
        public bool? SolicitarClienteDestinoFinanceiro { get; set; }
        /// <summary>
        /// These are fifteen numbered string properties rather than a collection. Code that walks
        /// them must name each one or use reflection, and adding a sixteenth means adding a new
        /// property.
        /// </summary>
        public string TipoEstoque1 { get; set; }
        public string TipoEstoque2 { get; set; }
        public string TipoEstoque3 { get; set; }
        public string TipoEstoque4 { get; set; }
        public string TipoEstoque5 { get; set; }
        public string TipoEstoque6 { get; set; }
        public string TipoEstoque7 { get; set; }
        public string TipoEstoque8 { get; set; }
        public string TipoEstoque9 { get; set; }
        public string TipoEstoque10 { get; set; }
        public string TipoEstoque11 { get; set; }
        public string TipoEstoque12 { get; set; }
        public string TipoEstoque13 { get; set; }
        public string TipoEstoque14 { get; set; }
        public string TipoEstoque15 { get; set; }
        /// <summary>
        /// As a nullable enum, null is distinct from every ModalidadeDeFrete member, including one
        /// whose value is 0. A cast can still store an integer that matches no defined member.
        /// </summary>
        public ModalidadeDeFrete? TipoFrete { get; set; }
        public bool? Tipo { get; set; }
        public bool? Transferencia { get; set; }
        public bool? UtilizarProdutoTransferencia { get; set; }
        public bool? UtilizarControleEntregaNF { get; set; }
        /// <summary>
        /// CodCentrosCusto and CodSubCentrosCusto are independent nullable codes. Nothing here
        /// requires one when the other is set.
        /// </summary>
        public int? CodCentrosCusto { get; set; }
        public int? CodSubCentrosCusto { get; set; }
        public int? IndicadorPresenca { get; set; }
        public bool? Funrural { get; set; }
        public bool? Senar { get; set; }
        public bool? SolicitaNfp { get; set; }
        public decimal? DescontoPadrao { get; set; }
        public decimal? AcrescimoPadrao { get; set; }
        public string TipoOperacaoVeiculos { get; set; }
        public bool? GerarValePresente { get; set; }
        public bool? VendaMercadorias { get; set; }
        public bool? VendaEntregaFutura { get; set; }
        public bool? EmiteDuplicata { get; set; }
        /// <summary>
        /// Like EnviarSMS, this is non-nullable, so it defaults to false on a new instance.
        /// </summary>
        public bool ConsiderarValorDifAliquotaComAntecipacao { get; set; }
        public int? CodTipoDocumentoCP { get; set; }
        /// <summary>
        /// This is kept as raw text. This class neither parses nor evaluates the formula, so a
        /// malformed value is stored without complaint.
        /// </summary>
        public string FormulaValorComercial { get; set; }
        /// <summary>
        /// The navigation collections are declared virtual, so a derived type can override their
        /// accessors. They are typed as ICollection, so a caller may assign any collection
        /// implementation, not just the HashSet the constructor supplies.
        /// </summary>
        public virtual ICollection<TAB_ComexProcessos> TAB_ComexProcessos { get; set; }
        public virtual ICollection<TAB_Contratos> TAB_Contratos { get; set; }
        public virtual ICollection<TAB_Contratos> TAB_ContratosFaturamentoVenda { get; set; }
        /// <summary>
        /// TAB_ECommerces and TAB_ECommerceNaturezaOperacao have different element types. They are
        /// separate relations even though their names are close.
        /// </summary>
        public virtual ICollection<TAB_ECommerce> TAB_ECommerces { get; set; }
        public virtual ICollection<TAB_EmpresasNaturezaOperacao> TAB_EmpresasNaturezaOperacao { get; set; }
        public virtual ICollection<TAB_NaturezaOperacaoGraos> TAB_NaturezaOperacaoGraos { get; set; }
        public virtual ICollection<TAB_Notas> TAB_Notas { get; set; }
        public virtual ICollection<TAB_OrdensServicosNew> TAB_OrdensServicosNew { get; set; }
        public virtual ICollection<TAB_PedidosConfiguradorCopia> TAB_PedidosConfiguradorCopia { get; set; }
        public virtual ICollection<TAB_RegrasComissoes> TAB_RegrasComissoes { get; set; }
        public virtual ICollection<TAB_RegrasEnvioDocumentosNaturezas> TAB_RegrasEnvioDocumentosNaturezas { get; set; }
        public virtual ICollection<TAB_RegrasICMSNaturezaOperacao> TAB_RegrasICMSNaturezaOperacao { get; set; }
        public virtual ICollection<TAB_RegrasPisCofinsNaturezaOperacao> TAB_RegrasPisCofinsNaturezaOperacao { get; set; }
        public virtual ICollection<TAB_RegrasPisCofinsRetencao> TAB_RegrasPisCofinsRetencao { get; set; }
        public virtual ICollection<TAB_Romaneios> TAB_Romaneios { get; set; }
        public virtual ICollection<TAB_RotinasAutomaticasEnvioMensagensNaturezasOperacoes> TAB_RotinasAutomaticasEnvioMensagensNaturezasOperacoes { get; set; }
        public virtual ICollection<TAB_RotinasAutomaticasGiverNaturezasOperacoes> TAB_RotinasAutomaticasGiverNaturezasOperacoes { get; set; }
        public virtual ICollection<TAB_RotinasAutomaticasLancamentoCte> TAB_RotinasAutomaticasLancamentoCte { get; set; }
        public virtual ICollection<TAB_UsuariosNaturezaOperacao> TAB_UsuariosNaturezaOperacao { get; set; }
        public virtual ICollection<TAB_NaturezaOperacaoGeradorRelatorios> TAB_NaturezaOperacaoGeradorRelatorios { get; set; }
        /// <summary>
        /// This is the last of the twenty-one collections. The constructor also initialises it, so
        /// it is non-null on a new instance like the others.
        /// </summary>
        public virtual ICollection<TAB_ECommerceNaturezaOperacao> TAB_ECommerceNaturezaOperacao { get; set; }
    }
}
