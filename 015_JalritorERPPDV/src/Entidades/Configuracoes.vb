' Holds one terminal's settings as a flat object of auto-implemented properties: default codes,
' on/off switches for sales, pre-sales and printing, SAT and TEF data, and the entries grouped
' under the API, Cadastro Cliente, Banco Dados SQL, Layout PDV and Balança headings. Only UsaSat
' has logic, which reads ModeloSat. Nothing validates or links the values, and an unset property
' keeps its type default (0, False or Nothing). Since the properties do not depend on one another,
' the order of assignment does not matter.
Imports Jalritor.NF_e

Namespace Entidades
Public Class Configuracoes

    ''' <summary>
    ''' Cod fields are plain Integers, so they read 0 until assigned, and nothing here checks their
    ''' range.
    ''' </summary>
    Public Property CodEmpresas As Integer
    Public Property CodTerminal As Integer
    Public Property Senha As String
    Public Property Versao As String
    Public Property AtualizarBanco As Boolean
    Public Property MensagemCupom As String
    Public Property MensagemPDV As String
    ''' <summary>
    ''' PreVenda is an Integer while its neighbours are Boolean, so it can hold more than two
    ''' states. InclusaoProdutoVenda is free text.
    ''' </summary>
    Public Property PreVenda As Integer
    Public Property InclusaoProdutoVenda As String
    Public Property TelaInteira As Boolean
    Public Property SolicitarLoginCancelarPreVenda As Boolean
    Public Property SolicitarLoginCancelarItemVenda As Boolean
    Public Property UsarPesquisaReferencia As Boolean
    Public Property UsarControleEntrega As Boolean
    Public Property UsarControleConferencia As Boolean
    Public Property UsarNumeroAtendimento As Boolean
    Public Property SolicitarDescontoAcrescimoItem As Boolean
    Public Property ValidarDescontoMaximoPrecoMinimoAdicionarProdutoVenda As Boolean
    Public Property SolicitarValorFrete As Boolean
    Public Property SolicitarBancoFinalizarVenda As Boolean
    Public Property SolicitarObservacoesProduto As Boolean
    Public Property SolicitarVendedorAuxiliar As Boolean
    Public Property PermiteAlteracaoPrecos As Boolean
    Public Property MostrarImagensProdutos As Boolean
    Public Property MostrarReferencia As Boolean
    Public Property MostrarMarca As Boolean
    Public Property MostrarEstoqueDisponivel As Boolean
    Public Property MostrarProdutosSemEstoque As Boolean
    Public Property BloquearVendaEstoqueNegativo As Boolean
    Public Property BloquearExclusaoPreVenda As Boolean
    Public Property BloquearCancelamentoCupom As Boolean
    Public Property ImprimirPreVenda As Boolean
    Public Property ImprimirComprovanteVenda As Boolean
    Public Property ImprimirOrdemEntrega As Boolean
    Public Property ImprimirListagemConferencia As Boolean
    Public Property ImprimirMarcacaoProdutoValorMenorTabelaPreco As Boolean
    Public Property MonitorarPapelImpressora As Boolean
    ''' <summary>
    ''' This is ModeloImpressora_NFCE from Jalritor.NF_e, a separate type from
    ''' Enumerados.ModeloImpressora.
    ''' </summary>
    Public Property ModeloImpressora As ModeloImpressora_NFCE
    Public Property ObrigarPreVendaFaturamento As Boolean
    Public Property OcultarEstoque As Boolean
    Public Property AbriGavetaFinalizaVeda As Boolean
    Public Property AbrirEntregaMercFinalizarVenda As Boolean
    Public Property ImpressoraNFCe As String
    Public Property SolicitarTabelaPreco As Boolean
    Public Property AgruparProdutosIguais As Boolean
    Public Property LerProdutoCodigoGeradoBalanca As Boolean
    Public Property SolicitarEnvioCpfSefaz As Boolean
    Public Property SolicitarCpfCnpjConsumidorFinalVenda As Boolean
    Public Property BloquearExclusaoItensPreVenda As Boolean
    ''' <summary>
    ''' Computed from ModeloSat: True for any non-empty text and False for "". VB string comparison
    ''' treats Nothing as "", so an unset ModeloSat also gives False. The setter discards its value,
    ''' so assigning UsaSat changes nothing; set ModeloSat instead.
    ''' </summary>
    Public Property UsaSat As Boolean
        Get
            Return ModeloSat <> ""
        End Get
        Set(value As Boolean)
        End Set
    End Property
    Public Property ModeloSat As String
    Public Property CodigoAtivacaoSat As String
    Public Property AssinaturaAc As String
    Public Property VersaoLeiauteSat As String
    Public Property CodClientesConsumidorFinal As Integer
    Public Property CodVendedorPadrao As Integer
    Public Property CodNaturezaOperacaoPadrao As Integer
    Public Property CodNaturezaOperacaoPadrao2 As Integer
    Public Property Serie As String
    Public Property Serie2 As String
    Public Property CodBancosPadrao As Integer
    Public Property DescontoPadraoGeral As Decimal
    Public Property QuantidadePadrao As Integer
    Public Property CodTabelaPreco As Integer
    Public Property CodTabelaPreco2 As Integer
    Public Property CodTabelaPreco3 As Integer
    Public Property CodOrdensServicosStatus As Integer
    Public Property CasasDecimaisTotalItem As Integer
    Public Property NumeroViasNFCe As Integer
    Public Property NumeroViasCompVenda As Integer
    ''' <summary>
    ''' Percentages are unbounded Decimals, and nothing here fixes whether 10 or 0.10 stands for ten
    ''' percent.
    ''' </summary>
    Public Property PercentualDescontoMaximoDinheiro As Decimal
    Public Property PercentualDescontoFormaPagamentoDinheiro As Decimal
    Public Property PercentualDescontoFormaPagamentoCheque As Decimal
    Public Property CondicaoPadrao As Integer
    Public Property LimiteCredito As Integer
    Public Property NaoBloquearVendaClienteTitulosAtrasados As Boolean
    Public Property SolicitarSenhaLiberacaoPreco As Boolean
    Public Property UltimoUsuarioLogin As String
    Public Property CodUsuarioLogado As Integer
    Public Property CodBancosCaixaAberto As Integer

    Public Property token As String
    Public Property CalcularImpostos As Boolean
    Public Property MostrarDescontoPromocaoItem As Boolean
    ''' <summary>
    ''' Stored as Integer rather than Enumerados.TipoRede, so values other than 0 and 1 are
    ''' accepted. Cast to the enum to compare by member name.
    ''' </summary>
    Public Property Rede As Integer
    ' API
    Public Property URLWebService As String
    ' Cadastro Cliente
    Public Property NavegadorHTML As String
    Public Property LinkCadastroCliente As String
    ' Banco Dados SQL
    Public Property ServidorSQL As String
    Public Property BaseDados As String
    Public Property UsuarioSQL As String
    Public Property SenhaSQL As String
    Public Property TempoSincronizacaoRecebimento As Integer
    Public Property TempoSincronizacaoEnvio As Integer
    ' Layout PDV
    Public Property Cor1 As String
    Public Property Cor2 As String
    Public Property Cor3 As String
    Public Property Cor4 As String
    Public Property Cor5 As String
    Public Property Logomarca As String
    Public Property Fundo As String
    ' Balança
    Public Property BalancaPrefixo1 As String
    Public Property BalancaPrefixo2 As String
    Public Property BalancaPrefixo3 As String
    Public Property BalancaCodigoProduto1 As String
    Public Property BalancaCodigoProduto2 As String
    Public Property BalancaCodigoProduto3 As String
    Public Property BalancaPreco1 As String
    Public Property BalancaPreco2 As String
    Public Property BalancaPreco3 As String
    Public Property BalancaCaminhoArquivo As String
    ''' <summary>
    ''' A String, not the Enumerados.ModeloBalanca enum, so any text fits. Matching it to an enum
    ''' member needs that member's name or Description.
    ''' </summary>
    Public Property ModeloBalanca As String
    Public Property BalancaPorta As String
    ''' <summary>
    ''' Serial-port parameters are plain Integers and Booleans, and their numeric meanings are not
    ''' defined in this class.
    ''' </summary>
    Public Property TaxaTransmissaoBalanca As Integer
    Public Property BitsDadosBalanca As Integer
    Public Property BitsParadaBalanca As Integer
    Public Property ParidadeBalanca As Integer
    Public Property FluxoBalanca As Integer
    Public Property TempoLimiteLeituraBalanca As Integer
    Public Property TempoLimiteEscritaBalanca As Integer
    Public Property HabilitarDTRBalanca As Boolean
    Public Property CodificacaoASCIIBalanca As Boolean

    Public Property GeraCarne As Boolean
    Public Property DescricaoEmpresa As String
    Public Property CarneMensagem As String
    Public Property CarneTaxaJuros As Decimal
    Public Property LayoutCarne As Integer

    Public Property UtilizaTef As Boolean
    Public Property IPServidorTef As String
    ''' <summary>
    ''' TipoAmbienteTef is Boolean, so only two environments can be chosen. TipoTEF is an Integer
    ''' with no matching enum here.
    ''' </summary>
    Public Property TipoAmbienteTef As Boolean
    Public Property TipoTEF As Integer
    Public Property DiretorioTEF As String
    Public Property InformacoesSubAdquirenciaTEF As String

End Class
End Namespace
