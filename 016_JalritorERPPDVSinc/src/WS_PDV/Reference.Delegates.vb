' Declares the handler signatures for the completion events of a System.Web.Services client in the
' WS_PDV namespace, with one Public delegate per named operation. Each delegate pairs that name
' with its own CompletedEventArgs type, taking the raising object as sender and that type as e.
' Subscribers attach a method of the matching shape and read the outcome only from e, because
' every delegate is a Sub and returns nothing. The delegates hold no state and need no call order.
' Option Strict Off permits late binding and implicit narrowing conversions in this file, and
' Option Explicit On still requires every variable to be declared.
Option Strict Off
Option Explicit On

Imports System
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace WS_PDV
    
    ''' <summary>
    ''' Each delegate fixes e to one specific args type, so a handler attached through it receives
    ''' that type directly, with no cast. The args class named here must resolve within WS_PDV under
    ''' exactly this name, or this declaration does not build.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.7.3056.0")>  _
    Public Delegate Sub ExcluiPreVendaAutomaticaCompletedEventHandler(ByVal sender As Object, ByVal e As ExcluiPreVendaAutomaticaCompletedEventArgs)
    
    ''' <summary>
    ''' A delegate of this type can hold several handlers. They run in the order they were added,
    ''' and if one throws, the handlers after it are not called and the exception reaches whoever
    ''' invoked the delegate.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.7.3056.0")>  _
    Public Delegate Sub ExcluiTituloCompletedEventHandler(ByVal sender As Object, ByVal e As ExcluiTituloCompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.7.3056.0")>  _
    Public Delegate Sub GravaBancosCaixaCompletedEventHandler(ByVal sender As Object, ByVal e As GravaBancosCaixaCompletedEventArgs)
    
    ''' <summary>
    ''' Under Visual Basic relaxed delegate conversion, AddressOf can bind a handler that declares a
    ''' wider e type, such as System.EventArgs. It can also bind a handler with no parameters at
    ''' all, when it only needs to know that the call finished.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.7.3056.0")>  _
    Public Delegate Sub GravaCancelamentoCupomCompletedEventHandler(ByVal sender As Object, ByVal e As GravaCancelamentoCupomCompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.7.3056.0")>  _
    Public Delegate Sub GravaCancelamentoVendaCompletedEventHandler(ByVal sender As Object, ByVal e As GravaCancelamentoVendaCompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.7.3056.0")>  _
    Public Delegate Sub GravaCupomPDVCompletedEventHandler(ByVal sender As Object, ByVal e As GravaCupomPDVCompletedEventArgs)
    
    ''' <summary>
    ''' When subscribing with an inline Sub(s, e) lambda, the parameter types come from this
    ''' signature. To unsubscribe later, keep the delegate instance in a variable, because
    ''' RemoveHandler with a second, identical lambda creates a new instance that matches nothing in
    ''' the list.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.7.3056.0")>  _
    Public Delegate Sub GravaEventoCompletedEventHandler(ByVal sender As Object, ByVal e As GravaEventoCompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.7.3056.0")>  _
    Public Delegate Sub GravaFechamentoCaixaCompletedEventHandler(ByVal sender As Object, ByVal e As GravaFechamentoCaixaCompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.7.3056.0")>  _
    Public Delegate Sub GravaLogAtualizacaoCompletedEventHandler(ByVal sender As Object, ByVal e As GravaLogAtualizacaoCompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.7.3056.0")>  _
    Public Delegate Sub GravaPreVendaCompletedEventHandler(ByVal sender As Object, ByVal e As GravaPreVendaCompletedEventArgs)
    
    ''' <summary>
    ''' Even where two signatures here look alike, each delegate is its own type, so an instance of
    ''' one cannot be assigned to a variable of another. Pass the underlying method with AddressOf
    ''' instead of converting the instance.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.7.3056.0")>  _
    Public Delegate Sub GravaReducaoZCompletedEventHandler(ByVal sender As Object, ByVal e As GravaReducaoZCompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.7.3056.0")>  _
    Public Delegate Sub GravaSPEDECFCompletedEventHandler(ByVal sender As Object, ByVal e As GravaSPEDECFCompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.7.3056.0")>  _
    Public Delegate Sub GravaTituloCompletedEventHandler(ByVal sender As Object, ByVal e As GravaTituloCompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.7.3056.0")>  _
    Public Delegate Sub GravaTransportadorCompletedEventHandler(ByVal sender As Object, ByVal e As GravaTransportadorCompletedEventArgs)
    
    ''' <summary>
    ''' sender is typed Object, so a handler that needs the raising object must cast it. If the
    ''' handler's own file also has Option Strict Off, member access on sender is late-bound, and a
    ''' misspelled member fails only at run time.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.7.3056.0")>  _
    Public Delegate Sub PegaArquivoCompletedEventHandler(ByVal sender As Object, ByVal e As PegaArquivoCompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.7.3056.0")>  _
    Public Delegate Sub PegaCampoCompletedEventHandler(ByVal sender As Object, ByVal e As PegaCampoCompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.7.3056.0")>  _
    Public Delegate Sub PegaImagemProdutoCompletedEventHandler(ByVal sender As Object, ByVal e As PegaImagemProdutoCompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.7.3056.0")>  _
    Public Delegate Sub PegaSaldoBancoCompletedEventHandler(ByVal sender As Object, ByVal e As PegaSaldoBancoCompletedEventArgs)
    
    ''' <summary>
    ''' A method can also be wired with a Handles clause on a WithEvents field of the raising type.
    ''' Its parameter list must then fit this delegate under the same rules that apply to AddressOf.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.7.3056.0")>  _
    Public Delegate Sub PegaVencimentoFaturamentoCompletedEventHandler(ByVal sender As Object, ByVal e As PegaVencimentoFaturamentoCompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.7.3056.0")>  _
    Public Delegate Sub RelatorioHTMLCompletedEventHandler(ByVal sender As Object, ByVal e As RelatorioHTMLCompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.7.3056.0")>  _
    Public Delegate Sub RetornaAliquotasCompletedEventHandler(ByVal sender As Object, ByVal e As RetornaAliquotasCompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.7.3056.0")>  _
    Public Delegate Sub RetornaBancosCompletedEventHandler(ByVal sender As Object, ByVal e As RetornaBancosCompletedEventArgs)
    
    ''' <summary>
    ''' Public accessibility lets any project that references this assembly name the type and
    ''' subscribe. Narrowing it would break every outside handler declaration that refers to it.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.7.3056.0")>  _
    Public Delegate Sub RetornaBandeirasCartaoCompletedEventHandler(ByVal sender As Object, ByVal e As RetornaBandeirasCartaoCompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.7.3056.0")>  _
    Public Delegate Sub RetornaCentrosCustoCompletedEventHandler(ByVal sender As Object, ByVal e As RetornaCentrosCustoCompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.7.3056.0")>  _
    Public Delegate Sub RetornaCidadesCompletedEventHandler(ByVal sender As Object, ByVal e As RetornaCidadesCompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.7.3056.0")>  _
    Public Delegate Sub RetornaClienteAlternativoCompletedEventHandler(ByVal sender As Object, ByVal e As RetornaClienteAlternativoCompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.7.3056.0")>  _
    Public Delegate Sub RetornaClientesCompletedEventHandler(ByVal sender As Object, ByVal e As RetornaClientesCompletedEventArgs)
    
    ''' <summary>
    ''' Because the delegate is a Sub, no handler can pass a value back to the code that raised the
    ''' event. Any reply has to go through state the handler updates or through a new call.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.7.3056.0")>  _
    Public Delegate Sub RetornaDadosNotaCompletedEventHandler(ByVal sender As Object, ByVal e As RetornaDadosNotaCompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.7.3056.0")>  _
    Public Delegate Sub RetornaEmpresasCompletedEventHandler(ByVal sender As Object, ByVal e As RetornaEmpresasCompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.7.3056.0")>  _
    Public Delegate Sub RetornaLimiteCreditoCompletedEventHandler(ByVal sender As Object, ByVal e As RetornaLimiteCreditoCompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.7.3056.0")>  _
    Public Delegate Sub RetornaNaturezasCompletedEventHandler(ByVal sender As Object, ByVal e As RetornaNaturezasCompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.7.3056.0")>  _
    Public Delegate Sub RetornaPreVendaItensCompletedEventHandler(ByVal sender As Object, ByVal e As RetornaPreVendaItensCompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.7.3056.0")>  _
    Public Delegate Sub RetornaPreVendaTitulosCompletedEventHandler(ByVal sender As Object, ByVal e As RetornaPreVendaTitulosCompletedEventArgs)
    
    ''' <summary>
    ''' In a project with a root namespace, the full type name is that root followed by WS_PDV. Code
    ''' in another project must therefore qualify the type with both parts.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.7.3056.0")>  _
    Public Delegate Sub RetornaPreVendasPendentesCompletedEventHandler(ByVal sender As Object, ByVal e As RetornaPreVendasPendentesCompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.7.3056.0")>  _
    Public Delegate Sub RetornaProdutosCompletedEventHandler(ByVal sender As Object, ByVal e As RetornaProdutosCompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.7.3056.0")>  _
    Public Delegate Sub RetornaProdutosEstoqueGradeSQLCompletedEventHandler(ByVal sender As Object, ByVal e As RetornaProdutosEstoqueGradeSQLCompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.7.3056.0")>  _
    Public Delegate Sub RetornaProdutosGertecCompletedEventHandler(ByVal sender As Object, ByVal e As RetornaProdutosGertecCompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.7.3056.0")>  _
    Public Delegate Sub RetornaReducaoZCompletedEventHandler(ByVal sender As Object, ByVal e As RetornaReducaoZCompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.7.3056.0")>  _
    Public Delegate Sub RetornaRegrasPromocoesCompletedEventHandler(ByVal sender As Object, ByVal e As RetornaRegrasPromocoesCompletedEventArgs)
    
    ''' <summary>
    ''' GeneratedCodeAttribute only records the tool name and a version string as metadata and
    ''' changes no runtime behavior. Code-analysis tools read it to treat these members as tool
    ''' output and suppress style warnings on them.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.7.3056.0")>  _
    Public Delegate Sub RetornaSenhaFuncionarioCompletedEventHandler(ByVal sender As Object, ByVal e As RetornaSenhaFuncionarioCompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.7.3056.0")>  _
    Public Delegate Sub RetornaStatusClienteCompletedEventHandler(ByVal sender As Object, ByVal e As RetornaStatusClienteCompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.7.3056.0")>  _
    Public Delegate Sub RetornaVendedoresCompletedEventHandler(ByVal sender As Object, ByVal e As RetornaVendedoresCompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.7.3056.0")>  _
    Public Delegate Sub SetaStatusEmitidoCompletedEventHandler(ByVal sender As Object, ByVal e As SetaStatusEmitidoCompletedEventArgs)
    
    ''' <summary>
    ''' Calling Invoke(sender, e) on an instance runs its handlers synchronously on the current
    ''' thread. RaiseEvent in Visual Basic skips the call when the handler list is Nothing, so
    ''' raising an event with no subscribers does nothing.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.7.3056.0")>  _
    Public Delegate Sub TestaNaturezaPrazoCompletedEventHandler(ByVal sender As Object, ByVal e As TestaNaturezaPrazoCompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.7.3056.0")>  _
    Public Delegate Sub TransferenciaEntreBancosCompletedEventHandler(ByVal sender As Object, ByVal e As TransferenciaEntreBancosCompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.7.3056.0")>  _
    Public Delegate Sub UploadArquivoCompletedEventHandler(ByVal sender As Object, ByVal e As UploadArquivoCompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.7.3056.0")>  _
    Public Delegate Sub VerificaAtualizacoesCompletedEventHandler(ByVal sender As Object, ByVal e As VerificaAtualizacoesCompletedEventArgs)
    
    ''' <summary>
    ''' Handlers receive the same e instance in turn, so any change one handler makes to a mutable
    ''' member of e is visible to the handlers that run after it.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.7.3056.0")>  _
    Public Delegate Sub VerificaConexaoCompletedEventHandler(ByVal sender As Object, ByVal e As VerificaConexaoCompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.7.3056.0")>  _
    Public Delegate Sub VerificaDataHoraCompletedEventHandler(ByVal sender As Object, ByVal e As VerificaDataHoraCompletedEventArgs)
    
    ''' <summary>
    ''' Each entry follows the same pairing of a Name plus CompletedEventHandler with a Name plus
    ''' CompletedEventArgs. A new operation needs a delegate here and an args type whose name
    ''' matches exactly.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.7.3056.0")>  _
    Public Delegate Sub VerificaSenhaLiberacaoCompletedEventHandler(ByVal sender As Object, ByVal e As VerificaSenhaLiberacaoCompletedEventArgs)
    
End Namespace
