Option Strict Off
Option Explicit On

Imports System
Imports System.ComponentModel
Imports System.Diagnostics
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace WS_AlvoLin
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9032.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Web.Services.WebServiceBindingAttribute(Name:="WS_AlvoLinSoap", [Namespace]:="http://tempuri.org/")>  _
    Partial Public Class WS_AlvoLin
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
        
        ''' <summary>
        ''' Declares the state of a SOAP client proxy for the WS_AlvoLinSoap binding. It inherits
        ''' SoapHttpClientProtocol, which supplies the HTTP transport, target URL, timeout and
        ''' credential handling. On top of that it adds a private Authentication value, a series of
        ''' private SendOrPostCallback fields and a series of public Completed events, each carrying
        ''' one operation name. No field here has an initialiser, so each object field starts as
        ''' Nothing and the Boolean starts as False.
        ''' </summary>
        Private authenticationValueField As Authentication
        
        ''' <summary>
        ''' The type is System.Threading.SendOrPostCallback, a delegate that takes a single Object
        ''' state argument and returns nothing, which is the shape SynchronizationContext.Post and
        ''' Send accept. With no initialiser the field holds Nothing until something assigns it, and
        ''' invoking it while it is Nothing throws a NullReferenceException.
        ''' </summary>
        Private RetornaSenhaFuncionarioOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Like every callback field in this list it is Private, so only code of this class can
        ''' read or assign it. The fields are independent of one another, so assigning this one
        ''' leaves every other operation's callback unchanged.
        ''' </summary>
        Private RetornaParcelasCartaoOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' This is a different field from RetornaClientesOperationCompleted further down. The names
        ''' differ, so they hold two separate values, and code that sets one must not expect the
        ''' other to follow.
        ''' </summary>
        Private CarregaClientesOperationCompleted As System.Threading.SendOrPostCallback
        
        Private CarregaFuncionariosOperationCompleted As System.Threading.SendOrPostCallback
        
        Private CarregaUsuariosFuncionariosOperationCompleted As System.Threading.SendOrPostCallback
        
        Private CarregaUsuariosCondicoesOperationCompleted As System.Threading.SendOrPostCallback
        
        Private CarregaClientesFuncionariosOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' CarregaNaturezas and RetornaNaturezas, declared later, are separate identifiers with
        ''' separate storage, as are CarregaCondicoes and RetornaCondicoes. A change aimed at one of
        ''' each pair has to be made to that exact name.
        ''' </summary>
        Private CarregaNaturezasOperationCompleted As System.Threading.SendOrPostCallback
        
        Private CarregaCondicoesOperationCompleted As System.Threading.SendOrPostCallback
        
        Private CarregaBandeirasCartaoOperationCompleted As System.Threading.SendOrPostCallback
        
        Private CarregaBandeirasCartaoParcelasOperationCompleted As System.Threading.SendOrPostCallback
        
        Private CarregaBancosOperationCompleted As System.Threading.SendOrPostCallback
        
        Private CarregaBancosEmpresasOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' RetornaEstoque here and CarregaEstoque a few fields below are distinct callbacks. Mixing
        ''' them up compiles without complaint, because both have the same delegate type.
        ''' </summary>
        Private RetornaEstoqueOperationCompleted As System.Threading.SendOrPostCallback
        
        Private CarregaProdutosOperationCompleted As System.Threading.SendOrPostCallback
        
        Private CarregaProdutosOrigemEmpresaOperationCompleted As System.Threading.SendOrPostCallback
        
        Private CarregaCodigoBarraOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' All these callback fields share one delegate type, so the compiler cannot catch a wrong
        ''' field being assigned or invoked. Only the name tells CarregaEstoque apart from
        ''' RetornaEstoque or RetornaProdutosEstoqueGrade.
        ''' </summary>
        Private CarregaEstoqueOperationCompleted As System.Threading.SendOrPostCallback
        
        Private CarregaPrecosOperationCompleted As System.Threading.SendOrPostCallback
        
        Private CarregaProdutosGradeTipoOperationCompleted As System.Threading.SendOrPostCallback
        
        Private CarregaRegrasPromocoesOperationCompleted As System.Threading.SendOrPostCallback
        
        Private CarregaGruposProdutosOperationCompleted As System.Threading.SendOrPostCallback
        
        Private CarregaProdutosLotesDetalhesOperationCompleted As System.Threading.SendOrPostCallback
        
        Private CarregaRegrasICMSOperationCompleted As System.Threading.SendOrPostCallback
        
        Private CarregaRegrasICMSEmpresasOperationCompleted As System.Threading.SendOrPostCallback
        
        Private CarregaRegrasICMSNaturezaOperacaoOperationCompleted As System.Threading.SendOrPostCallback
        
        Private CarregaRegrasICMSNCMOperationCompleted As System.Threading.SendOrPostCallback
        
        Private VerificaConexaoOperationCompleted As System.Threading.SendOrPostCallback
        
        Private VerificaDataHoraOperationCompleted As System.Threading.SendOrPostCallback
        
        Private GravaCupomNFCeOperationCompleted As System.Threading.SendOrPostCallback
        
        Private RetornaNFCePendentesOperationCompleted As System.Threading.SendOrPostCallback
        
        Private TransmiteNFCePendenteOperationCompleted As System.Threading.SendOrPostCallback
        
        Private RetornaFormasPagamentoNFCeOperationCompleted As System.Threading.SendOrPostCallback
        
        Private CancelaTefFormasPagamentoNFCeOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' CancelarNFCe and the CancelarNFCeSinc field on the next declaration are two independent
        ''' callbacks. Assigning one does not populate the other.
        ''' </summary>
        Private CancelarNFCeOperationCompleted As System.Threading.SendOrPostCallback
        
        Private CancelarNFCeSincOperationCompleted As System.Threading.SendOrPostCallback
        
        Private RetornaNFCeConsultaOperationCompleted As System.Threading.SendOrPostCallback
        
        Private RetornaUltimaNotaClienteOperationCompleted As System.Threading.SendOrPostCallback
        
        Private RetornaDadosNFOperationCompleted As System.Threading.SendOrPostCallback
        
        Private RetornaDadosNFItensOperationCompleted As System.Threading.SendOrPostCallback
        
        Private RetornaDadosNFPagamentosOperationCompleted As System.Threading.SendOrPostCallback
        
        Private ReemprimirNFCeOperationCompleted As System.Threading.SendOrPostCallback
        
        Private VerificaAtualizacoesOperationCompleted As System.Threading.SendOrPostCallback
        
        Private GravaLogAtualizacaoOperationCompleted As System.Threading.SendOrPostCallback
        
        Private GravaSinvVendaOperationCompleted As System.Threading.SendOrPostCallback
        
        Private GravaSincVendaCanceladaOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' The underscore is an ordinary identifier character in Visual Basic, so
        ''' GravaSincCaixaFechamento_Abertura is a single name. It has no link to the _Fechamento
        ''' field that follows beyond the shared prefix.
        ''' </summary>
        Private GravaSincCaixaFechamento_AberturaOperationCompleted As System.Threading.SendOrPostCallback
        
        Private GravaSincCaixaFechamento_FechamentoOperationCompleted As System.Threading.SendOrPostCallback
        
        Private GravaSincCaixaFechamentoLancamentoOperationCompleted As System.Threading.SendOrPostCallback
        
        Private GravaSincCaixaCegoOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' AbrirCaixaSinc is separate from the AbrirCaixa field further down, and SuprimentoSinc,
        ''' SangriaSinc and FecharCaixaSinc likewise each have a separately named counterpart
        ''' without the suffix.
        ''' </summary>
        Private AbrirCaixaSincOperationCompleted As System.Threading.SendOrPostCallback
        
        Private SuprimentoSincOperationCompleted As System.Threading.SendOrPostCallback
        
        Private SangriaSincOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' GravarLancamentoCaixaCegoSinc and the later GravarLancamentoCaixaCego differ only by the
        ''' suffix. They are still two fields, each starting as Nothing on its own.
        ''' </summary>
        Private GravarLancamentoCaixaCegoSincOperationCompleted As System.Threading.SendOrPostCallback
        
        Private FecharCaixaSincOperationCompleted As System.Threading.SendOrPostCallback
        
        Private GravaCancelamentoVendaOperationCompleted As System.Threading.SendOrPostCallback
        
        Private RetornaSerieOperationCompleted As System.Threading.SendOrPostCallback
        
        Private GravaPreVendaOperationCompleted As System.Threading.SendOrPostCallback
        
        Private GravaPedidoOperationCompleted As System.Threading.SendOrPostCallback
        
        Private GravaProducaoOperationCompleted As System.Threading.SendOrPostCallback
        
        Private RetornaGruposOperationCompleted As System.Threading.SendOrPostCallback
        
        Private BuscaCodigodeBarrasOperationCompleted As System.Threading.SendOrPostCallback
        
        Private RetornaProdutosKitOperationCompleted As System.Threading.SendOrPostCallback
        
        Private RetornaProdutosOperationCompleted As System.Threading.SendOrPostCallback
        
        Private RetornaProdutosLotesOperationCompleted As System.Threading.SendOrPostCallback
        
        Private RetornaProdutosGertecOperationCompleted As System.Threading.SendOrPostCallback
        
        Private SetaStatusEmitidoOperationCompleted As System.Threading.SendOrPostCallback
        
        Private PegaImagemProdutoOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' The SQL-suffixed RetornaProdutosEstoqueGrade field and the plain one on the next
        ''' declaration are unrelated storage slots despite the shared stem.
        ''' </summary>
        Private RetornaProdutosEstoqueGradeSQLOperationCompleted As System.Threading.SendOrPostCallback
        
        Private RetornaProdutosEstoqueGradeOperationCompleted As System.Threading.SendOrPostCallback
        
        Private ConsultaSQLDatasetOperationCompleted As System.Threading.SendOrPostCallback
        
        Private PegaCampoOperationCompleted As System.Threading.SendOrPostCallback
        
        Private GravaFechamentoCaixaOperationCompleted As System.Threading.SendOrPostCallback
        
        Private RetornaPreVendasPendentesOperationCompleted As System.Threading.SendOrPostCallback
        
        Private RetornaPreVendaItensOperationCompleted As System.Threading.SendOrPostCallback
        
        Private RetornaItensVendaOperationCompleted As System.Threading.SendOrPostCallback
        
        Private RetornaPreVendaTitulosOperationCompleted As System.Threading.SendOrPostCallback
        
        Private DadosClienteOperationCompleted As System.Threading.SendOrPostCallback
        
        Private RetornaStatusClienteOperationCompleted As System.Threading.SendOrPostCallback
        
        Private RetornaLimiteCreditoOperationCompleted As System.Threading.SendOrPostCallback
        
        Private RetornaSaldoDevedorOperationCompleted As System.Threading.SendOrPostCallback
        
        Private VerificaSenhaLiberacaoOperationCompleted As System.Threading.SendOrPostCallback
        
        Private RetornaNaturezasOperationCompleted As System.Threading.SendOrPostCallback
        
        Private RetornaCondicoesOperationCompleted As System.Threading.SendOrPostCallback
        
        Private RetornaClientesOperationCompleted As System.Threading.SendOrPostCallback
        
        Private GravaEFDICMS1300OperationCompleted As System.Threading.SendOrPostCallback
        
        Private VerificaPermissoesUsuarioOperationCompleted As System.Threading.SendOrPostCallback
        
        Private RetornaCaixaAbertoOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' AbrirCaixa here pairs by name with AbrirCaixaSinc declared earlier. Neither is derived
        ''' from the other, so each must be assigned before it can be invoked.
        ''' </summary>
        Private AbrirCaixaOperationCompleted As System.Threading.SendOrPostCallback
        
        Private SuprimentoOperationCompleted As System.Threading.SendOrPostCallback
        
        Private SangriaOperationCompleted As System.Threading.SendOrPostCallback
        
        Private FecharCaixaOperationCompleted As System.Threading.SendOrPostCallback
        
        Private ImprimirFechamentoCaixaOperationCompleted As System.Threading.SendOrPostCallback
        
        Private ImprimirComprovanteValePresenteOperationCompleted As System.Threading.SendOrPostCallback
        
        Private ImprimirReciboRetiradaOperationCompleted As System.Threading.SendOrPostCallback
        
        Private ImprimirTicketTrocaOperationCompleted As System.Threading.SendOrPostCallback
        
        Private ImprimirNFeOperationCompleted As System.Threading.SendOrPostCallback
        
        Private ImprimirListagemConferenciaOperationCompleted As System.Threading.SendOrPostCallback
        
        Private RetornaLayoutPreVendaOperationCompleted As System.Threading.SendOrPostCallback
        
        Private RetornaPromocoesAtivasOperationCompleted As System.Threading.SendOrPostCallback
        
        Private RetornaNumeroDocumentoOperationCompleted As System.Threading.SendOrPostCallback
        
        Private RetornaPrecoTabelaOperationCompleted As System.Threading.SendOrPostCallback
        
        Private TestaVendaProdutoOperationCompleted As System.Threading.SendOrPostCallback
        
        Private PegaPrecoMinimoProdutoOperationCompleted As System.Threading.SendOrPostCallback
        
        Private CarregaDadosPosicaoClienteOperationCompleted As System.Threading.SendOrPostCallback
        
        Private GeraTabelaWebOperationCompleted As System.Threading.SendOrPostCallback
        
        Private VerificaFormaPagamentoPixOperationCompleted As System.Threading.SendOrPostCallback
        
        Private RealizaDevolucaoPixOperationCompleted As System.Threading.SendOrPostCallback
        
        Private AtualizarDadosCFeOperationCompleted As System.Threading.SendOrPostCallback
        
        Private QuerySQLAtualizaSituacaoTitulosHSVPOperationCompleted As System.Threading.SendOrPostCallback
        
        Private GravarLancamentoCaixaCegoOperationCompleted As System.Threading.SendOrPostCallback
        
        Private RetornaCaixaCegoOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' The name contains the letter ç, which Visual Basic accepts in identifiers. Any code that
        ''' reads or assigns this field must use that same character, because spelling it with a
        ''' plain c forms a different, undeclared name.
        ''' </summary>
        Private PesquisaCaixaLançamentoOperationCompleted As System.Threading.SendOrPostCallback
        
        Private RetornaRegrasPromocoesOperationCompleted As System.Threading.SendOrPostCallback
        
        Private RetornaValidadeCertificadoOperationCompleted As System.Threading.SendOrPostCallback
        
        Private VerificaLicencaOperationCompleted As System.Threading.SendOrPostCallback
        
        Private GravaItensPreVendaOperationCompleted As System.Threading.SendOrPostCallback
        
        Private RetornaCodValePresenteOperationCompleted As System.Threading.SendOrPostCallback
        
        Private VerificaValePresenteOperationCompleted As System.Threading.SendOrPostCallback
        
        Private VerificaEmpresaBancoOperationCompleted As System.Threading.SendOrPostCallback
        
        Private ValidaValorValePresenteOperationCompleted As System.Threading.SendOrPostCallback
        
        Private RetornaValorValePresenteOperationCompleted As System.Threading.SendOrPostCallback
        
        Private VerificarModuloAtivoOperationCompleted As System.Threading.SendOrPostCallback
        
        Private RetornaCertificadoDigitalOperationCompleted As System.Threading.SendOrPostCallback
        
        Private GerarAssinaturaACOperationCompleted As System.Threading.SendOrPostCallback
        
        Private RetornoSaldoItemPromocaoOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' CarregaCertificadoDigital and RetornaCertificadoDigital, declared above, are separate
        ''' fields. The same holds for CarregaRegrasPromocoes versus RetornaRegrasPromocoes.
        ''' </summary>
        Private CarregaCertificadoDigitalOperationCompleted As System.Threading.SendOrPostCallback
        
        Private CarregaEmpresaOperationCompleted As System.Threading.SendOrPostCallback
        
        Private CarregaNaturezaOperacaoEmpresasOperationCompleted As System.Threading.SendOrPostCallback
        
        Private CarregaDispositivosPOSGerenciadorOperationCompleted As System.Threading.SendOrPostCallback
        
        Private CarregaConfiguradorGeralOperationCompleted As System.Threading.SendOrPostCallback
        
        Private CarregaCidadesOperationCompleted As System.Threading.SendOrPostCallback
        
        Private CarregaUsuariosOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' This is the final SendOrPostCallback field. Like the others it is Nothing until
        ''' assigned, and the declaration order of these fields has no effect on behaviour.
        ''' </summary>
        Private CarregaUsuariosGruposOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' The field is Private with no initialiser, so it reads False until code of this class
        ''' assigns True. It is a separate field from the UseDefaultCredentials property inherited
        ''' from the base class.
        ''' </summary>
        Private useDefaultCredentialsSetExplicitly As Boolean
        
        ''' <summary>
        ''' The event is declared with a named delegate type, so every handler attached by
        ''' AddHandler or a Handles clause must be compatible with that delegate's signature. Visual
        ''' Basic creates a hidden RetornaSenhaFuncionarioCompletedEvent backing field together with
        ''' add and remove accessors for it.
        ''' </summary>
        Public Event RetornaSenhaFuncionarioCompleted As RetornaSenhaFuncionarioCompletedEventHandler
        
        ''' <summary>
        ''' RaiseEvent on an event with no attached handlers does nothing. Raising any of these
        ''' Completed events with nobody subscribed therefore neither fails nor has any effect.
        ''' </summary>
        Public Event RetornaParcelasCartaoCompleted As RetornaParcelasCartaoCompletedEventHandler
        
        ''' <summary>
        ''' Only code inside this class can raise its events. Outside code can only attach and
        ''' detach handlers, so callers can react to a CarregaClientes completion but never signal
        ''' one themselves.
        ''' </summary>
        Public Event CarregaClientesCompleted As CarregaClientesCompletedEventHandler
        
        ''' <summary>
        ''' Attached handlers run one after another, in the order they were attached, on the thread
        ''' that executes RaiseEvent. If one handler throws, the handlers after it do not run and
        ''' the exception propagates back to the code that raised the event.
        ''' </summary>
        Public Event CarregaFuncionariosCompleted As CarregaFuncionariosCompletedEventHandler
        
        ''' <summary>
        ''' Attaching the same handler twice makes it run twice for each raise. A single
        ''' RemoveHandler removes only one of those attachments.
        ''' </summary>
        Public Event CarregaUsuariosFuncionariosCompleted As CarregaUsuariosFuncionariosCompletedEventHandler
        
        ''' <summary>
        ''' The event keeps a reference to each attached handler's target object. A subscriber such
        ''' as a form therefore stays reachable for as long as this proxy instance does, unless its
        ''' handler is removed.
        ''' </summary>
        Public Event CarregaUsuariosCondicoesCompleted As CarregaUsuariosCondicoesCompletedEventHandler
        
        ''' <summary>
        ''' To use a Handles clause for this event, the subscriber must declare its proxy variable
        ''' WithEvents with this class as the type. Otherwise AddHandler must be used.
        ''' </summary>
        Public Event CarregaClientesFuncionariosCompleted As CarregaClientesFuncionariosCompletedEventHandler
        
        ''' <summary>
        ''' CarregaNaturezasCompleted and RetornaNaturezasCompleted are distinct events. A handler
        ''' attached to one is never called when the other is raised.
        ''' </summary>
        Public Event CarregaNaturezasCompleted As CarregaNaturezasCompletedEventHandler
        
        Public Event CarregaCondicoesCompleted As CarregaCondicoesCompletedEventHandler
        
        Public Event CarregaBandeirasCartaoCompleted As CarregaBandeirasCartaoCompletedEventHandler
        
        Public Event CarregaBandeirasCartaoParcelasCompleted As CarregaBandeirasCartaoParcelasCompletedEventHandler
        
        Public Event CarregaBancosCompleted As CarregaBancosCompletedEventHandler
        
        Public Event CarregaBancosEmpresasCompleted As CarregaBancosEmpresasCompletedEventHandler
        
        ''' <summary>
        ''' RetornaEstoqueCompleted and CarregaEstoqueCompleted do not share subscribers. Code
        ''' waiting for stock data must attach to the specific event whose name it needs.
        ''' </summary>
        Public Event RetornaEstoqueCompleted As RetornaEstoqueCompletedEventHandler
        
        Public Event CarregaProdutosCompleted As CarregaProdutosCompletedEventHandler
        
        Public Event CarregaProdutosOrigemEmpresaCompleted As CarregaProdutosOrigemEmpresaCompletedEventHandler
        
        Public Event CarregaCodigoBarraCompleted As CarregaCodigoBarraCompletedEventHandler
        
        Public Event CarregaEstoqueCompleted As CarregaEstoqueCompletedEventHandler
        
        Public Event CarregaPrecosCompleted As CarregaPrecosCompletedEventHandler
        
        Public Event CarregaProdutosGradeTipoCompleted As CarregaProdutosGradeTipoCompletedEventHandler
        
        Public Event CarregaRegrasPromocoesCompleted As CarregaRegrasPromocoesCompletedEventHandler
        
        Public Event CarregaGruposProdutosCompleted As CarregaGruposProdutosCompletedEventHandler
        
        Public Event CarregaProdutosLotesDetalhesCompleted As CarregaProdutosLotesDetalhesCompletedEventHandler
        
        Public Event CarregaRegrasICMSCompleted As CarregaRegrasICMSCompletedEventHandler
        
        Public Event CarregaRegrasICMSEmpresasCompleted As CarregaRegrasICMSEmpresasCompletedEventHandler
        
        Public Event CarregaRegrasICMSNaturezaOperacaoCompleted As CarregaRegrasICMSNaturezaOperacaoCompletedEventHandler
        
        Public Event CarregaRegrasICMSNCMCompleted As CarregaRegrasICMSNCMCompletedEventHandler
        
        ''' <summary>
        ''' Visual Basic's relaxed delegate conversion lets a handler for this event omit every
        ''' parameter. This fits code that only needs to know the call ended and does not need to
        ''' read the result.
        ''' </summary>
        Public Event VerificaConexaoCompleted As VerificaConexaoCompletedEventHandler
        
        Public Event VerificaDataHoraCompleted As VerificaDataHoraCompletedEventHandler
        
        Public Event GravaCupomNFCeCompleted As GravaCupomNFCeCompletedEventHandler
        
        Public Event RetornaNFCePendentesCompleted As RetornaNFCePendentesCompletedEventHandler
        
        Public Event TransmiteNFCePendenteCompleted As TransmiteNFCePendenteCompletedEventHandler
        
        Public Event RetornaFormasPagamentoNFCeCompleted As RetornaFormasPagamentoNFCeCompletedEventHandler
        
        Public Event CancelaTefFormasPagamentoNFCeCompleted As CancelaTefFormasPagamentoNFCeCompletedEventHandler
        
        ''' <summary>
        ''' CancelarNFCeCompleted and the CancelarNFCeSincCompleted event below are raised
        ''' independently. A subscriber to one is not notified when the other fires.
        ''' </summary>
        Public Event CancelarNFCeCompleted As CancelarNFCeCompletedEventHandler
        
        Public Event CancelarNFCeSincCompleted As CancelarNFCeSincCompletedEventHandler
        
        Public Event RetornaNFCeConsultaCompleted As RetornaNFCeConsultaCompletedEventHandler
        
        Public Event RetornaUltimaNotaClienteCompleted As RetornaUltimaNotaClienteCompletedEventHandler
        
        Public Event RetornaDadosNFCompleted As RetornaDadosNFCompletedEventHandler
        
        Public Event RetornaDadosNFItensCompleted As RetornaDadosNFItensCompletedEventHandler
        
        Public Event RetornaDadosNFPagamentosCompleted As RetornaDadosNFPagamentosCompletedEventHandler
        
        Public Event ReemprimirNFCeCompleted As ReemprimirNFCeCompletedEventHandler
        
        Public Event VerificaAtualizacoesCompleted As VerificaAtualizacoesCompletedEventHandler
        
        Public Event GravaLogAtualizacaoCompleted As GravaLogAtualizacaoCompletedEventHandler
        
        Public Event GravaSinvVendaCompleted As GravaSinvVendaCompletedEventHandler
        
        Public Event GravaSincVendaCanceladaCompleted As GravaSincVendaCanceladaCompletedEventHandler
        
        ''' <summary>
        ''' The underscore inside this event name is part of the identifier. In a Handles clause it
        ''' is written after the variable and a dot, exactly as declared, and the handler method's
        ''' own name does not affect the binding.
        ''' </summary>
        Public Event GravaSincCaixaFechamento_AberturaCompleted As GravaSincCaixaFechamento_AberturaCompletedEventHandler
        
        Public Event GravaSincCaixaFechamento_FechamentoCompleted As GravaSincCaixaFechamento_FechamentoCompletedEventHandler
        
        Public Event GravaSincCaixaFechamentoLancamentoCompleted As GravaSincCaixaFechamentoLancamentoCompletedEventHandler
        
        Public Event GravaSincCaixaCegoCompleted As GravaSincCaixaCegoCompletedEventHandler
        
        ''' <summary>
        ''' AbrirCaixaSincCompleted and AbrirCaixaCompleted, declared later, are two events. A form
        ''' that handles only one will not hear completions reported through the other.
        ''' </summary>
        Public Event AbrirCaixaSincCompleted As AbrirCaixaSincCompletedEventHandler
        
        Public Event SuprimentoSincCompleted As SuprimentoSincCompletedEventHandler
        
        Public Event SangriaSincCompleted As SangriaSincCompletedEventHandler
        
        ''' <summary>
        ''' The Sinc and non-Sinc GravarLancamentoCaixaCego events each keep their own handler list.
        ''' Attaching to both is required to observe both.
        ''' </summary>
        Public Event GravarLancamentoCaixaCegoSincCompleted As GravarLancamentoCaixaCegoSincCompletedEventHandler
        
        Public Event FecharCaixaSincCompleted As FecharCaixaSincCompletedEventHandler
        
        Public Event GravaCancelamentoVendaCompleted As GravaCancelamentoVendaCompletedEventHandler
        
        Public Event RetornaSerieCompleted As RetornaSerieCompletedEventHandler
        
        Public Event GravaPreVendaCompleted As GravaPreVendaCompletedEventHandler
        
        Public Event GravaPedidoCompleted As GravaPedidoCompletedEventHandler
        
        Public Event GravaProducaoCompleted As GravaProducaoCompletedEventHandler
        
        Public Event RetornaGruposCompleted As RetornaGruposCompletedEventHandler
        
        Public Event BuscaCodigodeBarrasCompleted As BuscaCodigodeBarrasCompletedEventHandler
        
        Public Event RetornaProdutosKitCompleted As RetornaProdutosKitCompletedEventHandler
        
        Public Event RetornaProdutosCompleted As RetornaProdutosCompletedEventHandler
        
        Public Event RetornaProdutosLotesCompleted As RetornaProdutosLotesCompletedEventHandler
        
        Public Event RetornaProdutosGertecCompleted As RetornaProdutosGertecCompletedEventHandler
        
        Public Event SetaStatusEmitidoCompleted As SetaStatusEmitidoCompletedEventHandler
        
        Public Event PegaImagemProdutoCompleted As PegaImagemProdutoCompletedEventHandler
        
        ''' <summary>
        ''' RetornaProdutosEstoqueGradeSQLCompleted and RetornaProdutosEstoqueGradeCompleted on the
        ''' next declaration are separate events with separate delegate types.
        ''' </summary>
        Public Event RetornaProdutosEstoqueGradeSQLCompleted As RetornaProdutosEstoqueGradeSQLCompletedEventHandler
        
        Public Event RetornaProdutosEstoqueGradeCompleted As RetornaProdutosEstoqueGradeCompletedEventHandler
        
        Public Event ConsultaSQLDatasetCompleted As ConsultaSQLDatasetCompletedEventHandler
        
        Public Event PegaCampoCompleted As PegaCampoCompletedEventHandler
        
        Public Event GravaFechamentoCaixaCompleted As GravaFechamentoCaixaCompletedEventHandler
        
        Public Event RetornaPreVendasPendentesCompleted As RetornaPreVendasPendentesCompletedEventHandler
        
        Public Event RetornaPreVendaItensCompleted As RetornaPreVendaItensCompletedEventHandler
        
        Public Event RetornaItensVendaCompleted As RetornaItensVendaCompletedEventHandler
        
        Public Event RetornaPreVendaTitulosCompleted As RetornaPreVendaTitulosCompletedEventHandler
        
        Public Event DadosClienteCompleted As DadosClienteCompletedEventHandler
        
        Public Event RetornaStatusClienteCompleted As RetornaStatusClienteCompletedEventHandler
        
        Public Event RetornaLimiteCreditoCompleted As RetornaLimiteCreditoCompletedEventHandler
        
        Public Event RetornaSaldoDevedorCompleted As RetornaSaldoDevedorCompletedEventHandler
        
        Public Event VerificaSenhaLiberacaoCompleted As VerificaSenhaLiberacaoCompletedEventHandler
        
        Public Event RetornaNaturezasCompleted As RetornaNaturezasCompletedEventHandler
        
        Public Event RetornaCondicoesCompleted As RetornaCondicoesCompletedEventHandler
        
        Public Event RetornaClientesCompleted As RetornaClientesCompletedEventHandler
        
        Public Event GravaEFDICMS1300Completed As GravaEFDICMS1300CompletedEventHandler
        
        Public Event VerificaPermissoesUsuarioCompleted As VerificaPermissoesUsuarioCompletedEventHandler
        
        Public Event RetornaCaixaAbertoCompleted As RetornaCaixaAbertoCompletedEventHandler
        
        ''' <summary>
        ''' Here the same name pattern appears as the earlier Sinc-suffixed events, but
        ''' AbrirCaixaCompleted, SuprimentoCompleted, SangriaCompleted and FecharCaixaCompleted each
        ''' have their own delegate type and handler list.
        ''' </summary>
        Public Event AbrirCaixaCompleted As AbrirCaixaCompletedEventHandler
        
        Public Event SuprimentoCompleted As SuprimentoCompletedEventHandler
        
        Public Event SangriaCompleted As SangriaCompletedEventHandler
        
        Public Event FecharCaixaCompleted As FecharCaixaCompletedEventHandler
        
        Public Event ImprimirFechamentoCaixaCompleted As ImprimirFechamentoCaixaCompletedEventHandler
        
        Public Event ImprimirComprovanteValePresenteCompleted As ImprimirComprovanteValePresenteCompletedEventHandler
        
        Public Event ImprimirReciboRetiradaCompleted As ImprimirReciboRetiradaCompletedEventHandler
        
        Public Event ImprimirTicketTrocaCompleted As ImprimirTicketTrocaCompletedEventHandler
        
        Public Event ImprimirNFeCompleted As ImprimirNFeCompletedEventHandler
        
        Public Event ImprimirListagemConferenciaCompleted As ImprimirListagemConferenciaCompletedEventHandler
        
        Public Event RetornaLayoutPreVendaCompleted As RetornaLayoutPreVendaCompletedEventHandler
        
        Public Event RetornaPromocoesAtivasCompleted As RetornaPromocoesAtivasCompletedEventHandler
        
        Public Event RetornaNumeroDocumentoCompleted As RetornaNumeroDocumentoCompletedEventHandler
        
        Public Event RetornaPrecoTabelaCompleted As RetornaPrecoTabelaCompletedEventHandler
        
        Public Event TestaVendaProdutoCompleted As TestaVendaProdutoCompletedEventHandler
        
        Public Event PegaPrecoMinimoProdutoCompleted As PegaPrecoMinimoProdutoCompletedEventHandler
        
        Public Event CarregaDadosPosicaoClienteCompleted As CarregaDadosPosicaoClienteCompletedEventHandler
        
        Public Event GeraTabelaWebCompleted As GeraTabelaWebCompletedEventHandler
        
        Public Event VerificaFormaPagamentoPixCompleted As VerificaFormaPagamentoPixCompletedEventHandler
        
        Public Event RealizaDevolucaoPixCompleted As RealizaDevolucaoPixCompletedEventHandler
        
        Public Event AtualizarDadosCFeCompleted As AtualizarDadosCFeCompletedEventHandler
        
        Public Event QuerySQLAtualizaSituacaoTitulosHSVPCompleted As QuerySQLAtualizaSituacaoTitulosHSVPCompletedEventHandler
        
        Public Event GravarLancamentoCaixaCegoCompleted As GravarLancamentoCaixaCegoCompletedEventHandler
        
        Public Event RetornaCaixaCegoCompleted As RetornaCaixaCegoCompletedEventHandler
        
        ''' <summary>
        ''' The ç in this event name and in its delegate type name must be typed exactly in
        ''' AddHandler, Handles and RemoveHandler statements. A plain c refers to a name that is not
        ''' declared here.
        ''' </summary>
        Public Event PesquisaCaixaLançamentoCompleted As PesquisaCaixaLançamentoCompletedEventHandler
        
        ''' <summary>
        ''' RetornaRegrasPromocoesCompleted is separate from CarregaRegrasPromocoesCompleted,
        ''' declared earlier. The two are raised and subscribed to independently.
        ''' </summary>
        Public Event RetornaRegrasPromocoesCompleted As RetornaRegrasPromocoesCompletedEventHandler
        
        Public Event RetornaValidadeCertificadoCompleted As RetornaValidadeCertificadoCompletedEventHandler
        
        Public Event VerificaLicencaCompleted As VerificaLicencaCompletedEventHandler
        
        Public Event GravaItensPreVendaCompleted As GravaItensPreVendaCompletedEventHandler
        
        Public Event RetornaCodValePresenteCompleted As RetornaCodValePresenteCompletedEventHandler
        
        Public Event VerificaValePresenteCompleted As VerificaValePresenteCompletedEventHandler
        
        Public Event VerificaEmpresaBancoCompleted As VerificaEmpresaBancoCompletedEventHandler
        
        Public Event ValidaValorValePresenteCompleted As ValidaValorValePresenteCompletedEventHandler
        
        Public Event RetornaValorValePresenteCompleted As RetornaValorValePresenteCompletedEventHandler
        
        Public Event VerificarModuloAtivoCompleted As VerificarModuloAtivoCompletedEventHandler
        
        ''' <summary>
        ''' RetornaCertificadoDigitalCompleted and CarregaCertificadoDigitalCompleted, declared a
        ''' few lines below, are different events. Handlers must be attached to the one that matches
        ''' the call being awaited.
        ''' </summary>
        Public Event RetornaCertificadoDigitalCompleted As RetornaCertificadoDigitalCompletedEventHandler
        
        Public Event GerarAssinaturaACCompleted As GerarAssinaturaACCompletedEventHandler
        
        Public Event RetornoSaldoItemPromocaoCompleted As RetornoSaldoItemPromocaoCompletedEventHandler
        
        Public Event CarregaCertificadoDigitalCompleted As CarregaCertificadoDigitalCompletedEventHandler
        
        Public Event CarregaEmpresaCompleted As CarregaEmpresaCompletedEventHandler
        
        Public Event CarregaNaturezaOperacaoEmpresasCompleted As CarregaNaturezaOperacaoEmpresasCompletedEventHandler
        
        Public Event CarregaDispositivosPOSGerenciadorCompleted As CarregaDispositivosPOSGerenciadorCompletedEventHandler
        
        Public Event CarregaConfiguradorGeralCompleted As CarregaConfiguradorGeralCompletedEventHandler
        
        Public Event CarregaCidadesCompleted As CarregaCidadesCompletedEventHandler
        
        Public Event CarregaUsuariosCompleted As CarregaUsuariosCompletedEventHandler
        
        Public Event CarregaUsuariosGruposCompleted As CarregaUsuariosGruposCompletedEventHandler
        
        ''' <summary>
        ''' This event is declared the same way as those above. Its handler type must be a Sub
        ''' delegate, because Visual Basic rejects an event whose delegate type returns a value.
        ''' </summary>
        Public Event CarregaUsuariosPermissoesCompleted As CarregaUsuariosPermissoesCompletedEventHandler
        
        Public Event CarregaUsuariosBancosCompleted As CarregaUsuariosBancosCompletedEventHandler
        
        Public Event CarregaNaturezaOperacaoUsuariosCompleted As CarregaNaturezaOperacaoUsuariosCompletedEventHandler
        
        ''' <summary>
        ''' The event is Public and not Shared, so each proxy instance keeps its own handler list.
        ''' Subscribing on one instance does not deliver completions raised by another instance.
        ''' </summary>
        Public Event RetornaVendedoresCompleted As RetornaVendedoresCompletedEventHandler
        
        ''' <summary>
        ''' Like every event in the class, it starts with no handlers. Raising it before any
        ''' AddHandler call reaches no code, so subscribers must attach before the completion they
        ''' want to observe is raised.
        ''' </summary>
        Public Event RetornaCreditosAdiantamentosCompleted As RetornaCreditosAdiantamentosCompletedEventHandler
        
    End Class
    
End Namespace
