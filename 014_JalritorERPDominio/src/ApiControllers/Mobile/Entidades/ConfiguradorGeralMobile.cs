/*
 * Carries the general ERP configuration to the mobile app as one flat object of settings: on/off
 * flags, numeric codes, amounts, minute intervals and a few lists. It has no behaviour of its own
 * beyond one derived, read-only property that folds three promotion-rule flags into one. There is
 * no constructor, so values come only from assignment or deserialization. Unset bools read false,
 * numbers read 0, and nullable values, strings and lists read null. Property names become the JSON
 * keys under default serialization, so renaming a property changes what the app receives.
 */
using System.Collections.Generic;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Util;

namespace Jalritor.ERP.Dominio.ApiControllers.Mobile.Entidades
{
    /// <summary>
    /// Plain settings container with no checks on ranges or combinations, so a consumer must not
    /// assume, for example, that PercentualDescontoMaximo lies between 0 and 100 or that the
    /// Bloquear and Permite flags agree with each other.
    /// </summary>
    public class ConfiguradorGeralMobile
    {

        public bool BloquearAlteracaoCondicoesPagamentoMobile { get; set; }
        public bool BloquearAlteracaoNaturezaOperacaoMobile { get; set; }
        public bool BloquearAlteracaoFormasPagamentoMobile { get; set; }
        public bool BloquearAlteracaoFreteMobile { get; set; }
        public bool BloquearEstoqueDisponivelMobile { get; set; }
        public bool BloquearEstoqueNegativoMobile { get; set; }
        public bool BloquearAlteracaoPrecoMobile { get; set; }
        public bool BloquearEstoqueDisponivel { get; set; }
        public bool BloquearTabelaPrecoMinimo { get; set; }
        /// <summary>
        /// A byte, not a bool, so it holds a numeric setting with more than two possible values
        /// rather than a simple switch; the same holds for NaoConcederDescontoGeralItensPromocao
        /// further down.
        /// </summary>
        public byte BloquearVendaClienteDevedor { get; set; }
        public bool BloquearVendaSemPrecoTabelaMinima { get; set; }
        public bool BloquearVendaSemPrecoTabela { get; set; }
        /// <summary>
        /// Unlike the numeric Cod fields, this code is a string, so it defaults to null, not 0.
        /// </summary>
        public string CodClienteJalritor { get; set; }
        /// <summary>
        /// Nullable: null means no employee is set, which is distinct from 0, so readers must check
        /// HasValue before using the value.
        /// </summary>
        public int? CodFuncionario { get; set; }
        public int? CodFuncionarioAuxiliar { get; set; }
        public string CodIntegracaoEstoque { get; set; }
        /// <summary>
        /// These two price-table codes are plain ints and read 0 when unset, while
        /// CodProdutosPrecosTiposPadrao just below is nullable and reads null.
        /// </summary>
        public int CodProdutosPrecosTiposBaseFlex { get; set; }
        public int CodProdutosPrecosTiposMinimo { get; set; }
        public int? CodProdutosPrecosTiposPadrao { get; set; }
        public int CodUsuario { get; set; }
        /// <summary>
        /// Null until assigned; an empty list and a null list serialize differently, as [] and
        /// null, so readers must handle both.
        /// </summary>
        public List<TAB_ConfiguradorGeralDescontoMaximoPrazoMedio> DescontoMaximoPrazoMedio { get; set; }
        /// <summary>
        /// The key keeps the spelling Atrazo while TipoDiasToleranciaAtrasoTitulos uses Atraso;
        /// renaming either changes its JSON key.
        /// </summary>
        public int DiasToleranciaAtrazoTitulos { get; set; }
        public int? EmpresaAtiva { get; set; }
        public int IntervaloRastreamento { get; set; }
        /// <summary>
        /// Both this value and the next one are counts of minutes held as plain ints; 0 is a
        /// possible value and nothing here gives it a special meaning.
        /// </summary>
        public int MinutosEnvioAutomaticoMobile { get; set; }
        public int MinutosSincronizacaoAutomaticaMobile { get; set; }
        public decimal PercentualDescontoMaximo { get; set; }
        public bool SolicitarPercentualDescontoMaximoProdutoTabelaPreco { get; set; }
        public bool PermiteRastreamento { get; set; }
        public bool PermiteVisualizarRegistrosFuncionarios { get; set; }
        public bool PermitirApenasUmaTabelaPrecoPedidoMobile { get; set; }
        public bool SolicitarCheckInVisita { get; set; }
        public bool OcultarEstoqueMobile { get; set; }
        /// <summary>
        /// Despite the Solicitar prefix this is an int rather than a bool, so it carries a numeric
        /// option, not just on or off.
        /// </summary>
        public int SolicitarDescontoValorMobile { get; set; }
        public bool UsarControleAgrotoxicos { get; set; }
        public decimal ValorFretePadraoPedidos { get; set; }
        public decimal ValorPedidoMinimoMobile { get; set; }
        public int? CodPedidosStatusMobile { get; set; }
        public bool PermiteCadastrarAreaCliente { get; set; }
        public bool ObrigarClienteEmail { get; set; }
        public bool ObrigarClienteTelefone { get; set; }
        public bool ObrigarDataNascimento { get; set; }
        public bool ExibePontosFidelidade { get; set; }
        public bool MostrarTodasCulturasProdutos { get; set; }
        public bool UsarControlePrecoPorCliente { get; set; }
        public int DistanciaMaximaCheckinVisita { get; set; }
        public bool PermiteAlterarLocalizacaoCliente { get; set; }
        /// <summary>
        /// The property and its type share the name MostrarCondicoesPagamentoMobile, which C#
        /// allows; inside this class the name means the property except where a type is expected.
        /// </summary>
        public MostrarCondicoesPagamentoMobile MostrarCondicoesPagamentoMobile { get; set; }
        public bool SolicitarFormaCheque { get; set; }
        public bool BloquearContasPagar { get; set; }
        public bool BloquearContasReceber { get; set; }
        public int CodClienteConsumidorFinal { get; set; }
        public int TipoVendaPDVMobile { get; set; }
        public bool ObrigarSincronizacaoDiariaMobile { get; set; }
        public bool ImprimirPedidoAoGravar { get; set; }
        public bool ImprimirNomeFantasiaClientePedido { get; set; }
        public string MensagemPedido { get; set; }
        public bool ImprimirEmailCliente { get; set; }
        public bool ImprimirCategoriaClientes { get; set; }
        public int VersaoERP { get; set; }
        public bool UtilizarControleVendedorAuxiliar { get; set; }
        public bool PermitirInclusaoProdutosRepetidosMobile { get; set; }
        public bool BloquearVendaQuantidadeDiferenteEmbalagem { get; set; }
        public string VersaoDoAppNoERP { get; set; }
        public string EnderecoTEFPDVMobile { get; set; }
        public bool ExibirSaldoFlexPedidoMobile { get; set; }
        public bool ExibirDataUltimoPedido { get; set; }
        public bool ExibirDadosSementesPedido { get; set; }
        public bool SomarCentavosPrimeiraParcelaFormaAPrazo { get; set; }
        public bool SolicitarObservacaoAdicional { get; set; }
        /// <summary>
        /// An int, while the two related settings after it are bools, so this one selects among
        /// numeric options.
        /// </summary>
        public int ControlarLimiteCredito { get; set; }
        public bool ControlarLimiteCreditoCanal { get; set; }
        public bool ControlarLimiteCreditoGrupoEconomico { get; set; }
        public bool ConsiderarPedidosLimiteCredito { get; set; }
        public bool TestaLiberacaoVendaPreVenda { get; set; }
        public bool CadastrarInscricoesClientes { get; set; }
        public int TipoDiasToleranciaAtrasoTitulos { get; set; }
        public bool ValidarValorPedidoMinimo { get; set; }
        public bool ValidarVencimentoFormasPagamentoDataVencimentoGlobal { get; set; }
        public bool MostrarEstoqueProprioMobile { get; set; }
        public bool PermiteEmitirPedidosAbaixoPrecoMinimo { get; set; }
        public bool SolicitarDataEntrega { get; set; }
        public bool SolicitarDataEntregaGlobal { get; set; }
        public bool CalcularImpostosPDVMobile { get; set; }
        public bool BuscarClientesTodosVendedores { get; set; }
        /// <summary>
        /// Nullable enum: null means no default freight modality is set. TipoFretePedidos further
        /// down is a separate bool and does not change this value.
        /// </summary>
        public ModalidadeDeFrete? TipoFrete { get; set; }
        /// <summary>
        /// Switches on the default address whose parts follow: city code, street, district, postal
        /// code, complement and number, each set on its own.
        /// </summary>
        public bool UtilizarEnderecoPadraoCadastroCliente { get; set; }
        public int CodCidadesEnderecoPadrao { get; set; }
        public string EnderecoPadrao { get; set; }
        public string BairroEnderecoPadrao { get; set; }
        public string CEPEnderecoPadrao { get; set; }
        public string ComplementoEnderecoPadrao { get; set; }
        public string NumeroEnderecoPadrao { get; set; }
        /// <summary>
        /// Nullable: null leaves the number of days unset, which is distinct from 0.
        /// </summary>
        public int? DiasParaAnaliseVendasMobile { get; set; }
        public bool UsarControleGradePreVenda { get; set; }
        public bool UsarControleGradePedidos { get; set; }
        public bool UsarControleLotes { get; set; }
        public int FormasParcelamento { get; set; }
        public int CodTabelaPrecosPadraoNovoPedidoPDVMobile { get; set; }
        public bool ImprimirNCMProdutoMobile { get; set; }
        public bool ImprimirCodigoBarraProdutoMobile { get; set; }
        public bool MostrarDescontoMaximoProduto { get; set; }
        public bool SempreUtilizarTabelaPrecoPadraoSelecaoProdutosMobile { get; set; }
        public bool UsarControleSafrasPedidos { get; set; }
        /// <summary>
        /// Spelled Mostar, not Mostrar; the property name is the JSON key, so keep it as written.
        /// </summary>
        public bool MostarCodigosBarrasPedidoMobile { get; set; }
        public bool BloquearAlteracaoTipoFreteMobile { get; set; }
        public bool GerarVencimentoParcelasEmDiasUteis { get; set; }
        public bool FaturarPedidosPeloValorLiquido { get; set; }
        public bool SolicitarDescontoFinanceiroPedidosMobile { get; set; }
        public bool ImprimirPedidosPeloValorLiquido { get; set; }
        public bool ImprimirPesoProdutoMobile { get; set; }
        public bool ImprimirCubagemProdutoMobile { get; set; }
        public int CodClientesAtividadeFiscal { get; set; }
        public int CodTelefonesTiposPadrao { get; set; }
        public bool CalcularImpostosPedidosMobile { get; set; }
        public bool SolicitarNumeroControleVolumes { get; set; }
        public bool SolicitarClienteVolumes { get; set; }
        public bool UsarControleReferencias { get; set; }
        public bool UsarContagemProdutosManual { get; set; }
        public string MascaraReferencia { get; set; }
        public int TipoPesquisaPeloCodigodeBarras { get; set; }
        public bool MostrarObservacaoNFProduto { get; set; }
        public bool CarregarObservacaoNFProduto { get; set; }
        public bool MostrarQuantidadeTotalItensConsultaPedidos { get; set; }
        public bool SolicitarVolumeEspecieTransportadorMobile { get; set; }
        public string EspecieVolumesPadrao { get; set; }
        public byte NaoConcederDescontoGeralItensPromocao { get; set; }
        public bool PossuiConfiguracaoEnvioMensagem { get; set; }
        public bool NaoValidarPrecoMinimoDescontoMaximoMobile { get; set; }
        public bool TipoFretePedidos { get; set; }
        public bool PermiteAssinarCanhotoDuplicata { get; set; }
        public bool SolicitarAssinaturaCanhoto { get; set; }
        public bool SolicitarAssinaturaDuplicata { get; set; }
        public bool SolicitarAssinaturaReceituario { get; set; }
        public bool SomentePermitirTabelaPrecosPadraoCliente { get; set; }
        public bool SolicitarDataVencimentoPedidos { get; set; }
        /// <summary>
        /// Two independent lists of the same element type; filling one does not fill the other, and
        /// either may be null.
        /// </summary>
        public List<ConfiguradorFrete> PedidosConfiguradorFrete { get; set; }
        public List<ConfiguradorFrete> ConfiguradorFrete { get; set; }
        /// <summary>
        /// Derived and read-only: true when any of UtilizarRegrasPromocoesNFePDV,
        /// UtilizarRegrasPromocoesPedidosMobile or UtilizarRegrasPromocoesPreVenda is true, so only
        /// PreVenda true gives true and all three false gives false. With no setter it is written
        /// out on serialization but cannot be set directly; change the three underlying flags
        /// instead.
        /// </summary>
        [System.Obsolete("Campo obsoleto. Utilizado apenas para manter a compatibilidade com as versões mais antigas do APP onde existia apenas uma unica configuração geral para as regras de promoção.")]
        public bool UtilizarRegrasPromocoesPedidosPreVendaOSAPP { get => UtilizarRegrasPromocoesNFePDV || UtilizarRegrasPromocoesPedidosMobile || UtilizarRegrasPromocoesPreVenda; }
        public bool UtilizarRegrasPromocoesNFePDV { get; set; }
        public bool UtilizarRegrasPromocoesPedidosMobile { get; set; }
        public bool UtilizarRegrasPromocoesPreVenda { get; set; }
        public bool MostrarValorUnitarioEmbalagemMobile { get; set; }
        /// <summary>
        /// Three separate flags, one per dimension (width, height, length); any combination may be
        /// set.
        /// </summary>
        public bool CalcularQuantidadeMedidasLargura { get; set; }
        public bool CalcularQuantidadeMedidasAltura { get; set; }
        public bool CalcularQuantidadeMedidasComprimento { get; set; }
        public bool SolicitarNumeroAplicacoesReceituario { get; set; }
        public bool MostrarDescricaoInscricaoClientes { get; set; }
        public bool ManterProdutoSelecionadoAposAdicionarContagem { get; set; }
        public bool UsarControleRegrasAtribuicao { get; set; }
    }
}
