' A client proxy for a remote point-of-sale SOAP service. Each operation has a blocking method
' that calls Invoke and casts the first returned element, and Async overloads that call
' InvokeAsync and later raise a matching Completed event. On the async path, the Async overload
' caches a callback delegate in a field, InvokeAsync sends the request, and a private
' On…OperationCompleted handler copies the base InvokeCompletedEventArgs into an event-args class
' for that operation. Each event-args class keeps the raw results array and exposes Result, which
' first rethrows any error or cancellation and only then casts element zero. clsArquivo carries
' file bytes as base64 inside the XML payload.
Imports System.ComponentModel
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace WS_PDV
    
    Partial Public Class WS_PDV
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
        
        ''' <summary>
        ''' Starts GravaSPEDECF without blocking and returns at once; the outcome arrives only
        ''' through GravaSPEDECFCompleted. userState travels with the call into the completed event
        ''' args, where handlers can match it to this request, and CancelAsync can use it to target
        ''' this call.
        ''' </summary>
        Public Overloads Sub GravaSPEDECFAsync(ByVal CodEmpresas As Integer, ByVal Data As String, ByVal dsReg As System.Data.DataSet, ByVal userState As Object)
            ' The callback delegate is built on first use and kept in the field, so later calls
            ' reuse the same instance instead of allocating one per call.
            If (Me.GravaSPEDECFOperationCompleted Is Nothing) Then
                Me.GravaSPEDECFOperationCompleted = AddressOf Me.OnGravaSPEDECFOperationCompleted
            End If
            ' The Object array is positional and must follow the service method's parameter order
            ' (CodEmpresas, Data, dsReg). The DataSet is serialized as XML into the request body.
            Me.InvokeAsync("GravaSPEDECF", New Object() {CodEmpresas, Data, dsReg}, Me.GravaSPEDECFOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Runs when InvokeAsync finishes, whether it succeeded, failed or was cancelled. It turns
        ''' the generic completion data into the typed GravaSPEDECFCompletedEventArgs.
        ''' </summary>
        Private Sub OnGravaSPEDECFOperationCompleted(ByVal arg As Object)
            ' GravaSPEDECFCompletedEvent is the hidden backing field of the GravaSPEDECFCompleted
            ' event. When no handler is attached, no event args are built and the outcome,
            ' including any error, is dropped.
            If (Not (Me.GravaSPEDECFCompletedEvent) Is Nothing) Then
                ' InvokeAsync hands this callback an InvokeCompletedEventArgs boxed as Object, so
                ' the cast matches what the base class supplies. Results can be Nothing when Error
                ' is set or the call was cancelled.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The exception is not thrown here. It rides in the event args, so a handler can
                ' check Error and Cancelled first, and reading Result rethrows it.
                RaiseEvent GravaSPEDECFCompleted(Me, New GravaSPEDECFCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' The attribute sets the SOAPAction and a wrapped, literal layout. The request body is one
        ''' element named after the operation with one child per parameter, and the response element
        ''' is unpacked into the results array that Invoke returns.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GravaLogAtualizacao", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GravaLogAtualizacao(ByVal CodEmpresas As Integer, ByVal Terminal As Integer, ByVal Log As String) As String
            ' Blocks the calling thread until the response arrives. A SOAP fault from the service
            ' surfaces as a SoapException, and transport failures surface as a WebException, so
            ' callers on a UI thread will freeze for the whole round trip.
            Dim results() As Object = Me.Invoke("GravaLogAtualizacao", New Object() {CodEmpresas, Terminal, Log})
            ' Element zero holds the return value. A Nothing element stays Nothing after the cast
            ' to String, so callers must allow for a missing reply text.
            Return CType(results(0),String)
        End Function
        
        ''' <summary>
        ''' Convenience overload that passes Nothing as userState. Handlers then receive Nothing in
        ''' UserState and cannot tell concurrent log writes apart by it.
        ''' </summary>
        Public Overloads Sub GravaLogAtualizacaoAsync(ByVal CodEmpresas As Integer, ByVal Terminal As Integer, ByVal Log As String)
            Me.GravaLogAtualizacaoAsync(CodEmpresas, Terminal, Log, Nothing)
        End Sub
        
        ''' <summary>
        ''' Same lazy delegate caching as the other Async overloads. Only the operation name and the
        ''' three parameters differ.
        ''' </summary>
        Public Overloads Sub GravaLogAtualizacaoAsync(ByVal CodEmpresas As Integer, ByVal Terminal As Integer, ByVal Log As String, ByVal userState As Object)
            If (Me.GravaLogAtualizacaoOperationCompleted Is Nothing) Then
                Me.GravaLogAtualizacaoOperationCompleted = AddressOf Me.OnGravaLogAtualizacaoOperationCompleted
            End If
            ' Parameter order matters. Swapping CodEmpresas and Terminal compiles fine, since both
            ' are Integer, but sends the values into the wrong service parameters; for example,
            ' company 3 and terminal 7 would arrive as company 7 and terminal 3.
            Me.InvokeAsync("GravaLogAtualizacao", New Object() {CodEmpresas, Terminal, Log}, Me.GravaLogAtualizacaoOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Completion handler for GravaLogAtualizacao. It follows the same check, cast and raise
        ''' sequence as the other operations.
        ''' </summary>
        Private Sub OnGravaLogAtualizacaoOperationCompleted(ByVal arg As Object)
            ' When no handler is attached, a failed asynchronous log write goes unnoticed.
            If (Not (Me.GravaLogAtualizacaoCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GravaLogAtualizacaoCompleted(Me, New GravaLogAtualizacaoCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Four-parameter wrapped call. The Versao, Protocolo and URLSolicitacao strings are sent
        ''' as given, without local validation, and Nothing values go out as absent elements.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/VerificaAtualizacoes", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function VerificaAtualizacoes(ByVal Versao As String, ByVal Protocolo As String, ByVal URLSolicitacao As String, ByVal CodEmpresas As Integer) As String
            ' The array order must match the declaration order of Versao, Protocolo,
            ' URLSolicitacao and CodEmpresas, because the parameters are mapped by position.
            Dim results() As Object = Me.Invoke("VerificaAtualizacoes", New Object() {Versao, Protocolo, URLSolicitacao, CodEmpresas})
            ' The reply is returned as a plain string. Any meaning inside it is decided by the
            ' service, not by this proxy.
            Return CType(results(0),String)
        End Function
        
        ''' <summary>
        ''' Passes Nothing as userState. This is the usual choice when only one update check runs at
        ''' a time.
        ''' </summary>
        Public Overloads Sub VerificaAtualizacoesAsync(ByVal Versao As String, ByVal Protocolo As String, ByVal URLSolicitacao As String, ByVal CodEmpresas As Integer)
            Me.VerificaAtualizacoesAsync(Versao, Protocolo, URLSolicitacao, CodEmpresas, Nothing)
        End Sub
        
        ''' <summary>
        ''' The cached delegate is shared by every VerificaAtualizacoes call on this proxy instance.
        ''' Each completion is told apart only by the userState stored with it.
        ''' </summary>
        Public Overloads Sub VerificaAtualizacoesAsync(ByVal Versao As String, ByVal Protocolo As String, ByVal URLSolicitacao As String, ByVal CodEmpresas As Integer, ByVal userState As Object)
            If (Me.VerificaAtualizacoesOperationCompleted Is Nothing) Then
                Me.VerificaAtualizacoesOperationCompleted = AddressOf Me.OnVerificaAtualizacoesOperationCompleted
            End If
            ' Queues the request and returns. The completion handler runs on the synchronization
            ' context that was current when this method was called.
            Me.InvokeAsync("VerificaAtualizacoes", New Object() {Versao, Protocolo, URLSolicitacao, CodEmpresas}, Me.VerificaAtualizacoesOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Forwards the outcome to VerificaAtualizacoesCompleted subscribers, wrapped in the typed
        ''' event args.
        ''' </summary>
        Private Sub OnVerificaAtualizacoesOperationCompleted(ByVal arg As Object)
            If (Not (Me.VerificaAtualizacoesCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Results, Error, Cancelled and UserState are passed through unchanged. The typed
                ' args add only the cast in their Result property.
                RaiseEvent VerificaAtualizacoesCompleted(Me, New VerificaAtualizacoesCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Takes one integer key and returns the service's reply text.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/ExcluiPreVendaAutomatica", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ExcluiPreVendaAutomatica(ByVal CodPreVenda As Integer) As String
            ' A single-element parameter array. Zero or negative codes are sent unchanged, because
            ' nothing is checked on this side.
            Dim results() As Object = Me.Invoke("ExcluiPreVendaAutomatica", New Object() {CodPreVenda})
            Return CType(results(0),String)
        End Function
        
        ''' <summary>
        ''' Overload without state. It forwards Nothing so that all Async entry points share one
        ''' body.
        ''' </summary>
        Public Overloads Sub ExcluiPreVendaAutomaticaAsync(ByVal CodPreVenda As Integer)
            Me.ExcluiPreVendaAutomaticaAsync(CodPreVenda, Nothing)
        End Sub
        
        ''' <summary>
        ''' Stores the completion delegate on first use, then queues the request with the given
        ''' userState.
        ''' </summary>
        Public Overloads Sub ExcluiPreVendaAutomaticaAsync(ByVal CodPreVenda As Integer, ByVal userState As Object)
            If (Me.ExcluiPreVendaAutomaticaOperationCompleted Is Nothing) Then
                Me.ExcluiPreVendaAutomaticaOperationCompleted = AddressOf Me.OnExcluiPreVendaAutomaticaOperationCompleted
            End If
            Me.InvokeAsync("ExcluiPreVendaAutomatica", New Object() {CodPreVenda}, Me.ExcluiPreVendaAutomaticaOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Builds ExcluiPreVendaAutomaticaCompletedEventArgs only when someone listens. Otherwise
        ''' the callback does nothing.
        ''' </summary>
        Private Sub OnExcluiPreVendaAutomaticaOperationCompleted(ByVal arg As Object)
            If (Not (Me.ExcluiPreVendaAutomaticaCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent ExcluiPreVendaAutomaticaCompleted(Me, New ExcluiPreVendaAutomaticaCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Returns a DataSet rebuilt from the XML response. Its table and column layout is whatever
        ''' the service sends.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/RetornaRegrasPromocoes", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function RetornaRegrasPromocoes(ByVal CodEmpresas As Integer, ByVal CodProdutos As String) As System.Data.DataSet
            ' CodProdutos is a single String, so any list of product codes must already be
            ' combined into one value before this call.
            Dim results() As Object = Me.Invoke("RetornaRegrasPromocoes", New Object() {CodEmpresas, CodProdutos})
            ' The cast is a plain reference conversion. A Nothing element yields Nothing rather
            ' than an empty DataSet, so callers should check before reading Tables.
            Return CType(results(0),System.Data.DataSet)
        End Function
        
        ''' <summary>
        ''' Stateless overload that forwards to the full overload with Nothing.
        ''' </summary>
        Public Overloads Sub RetornaRegrasPromocoesAsync(ByVal CodEmpresas As Integer, ByVal CodProdutos As String)
            Me.RetornaRegrasPromocoesAsync(CodEmpresas, CodProdutos, Nothing)
        End Sub
        
        ''' <summary>
        ''' The userState passed here reappears in
        ''' RetornaRegrasPromocoesCompletedEventArgs.UserState, so a caller can attach the product
        ''' codes it asked for and match the reply.
        ''' </summary>
        Public Overloads Sub RetornaRegrasPromocoesAsync(ByVal CodEmpresas As Integer, ByVal CodProdutos As String, ByVal userState As Object)
            If (Me.RetornaRegrasPromocoesOperationCompleted Is Nothing) Then
                Me.RetornaRegrasPromocoesOperationCompleted = AddressOf Me.OnRetornaRegrasPromocoesOperationCompleted
            End If
            ' Parameter order is CodEmpresas then CodProdutos. Both the blocking and asynchronous
            ' paths build the same array.
            Me.InvokeAsync("RetornaRegrasPromocoes", New Object() {CodEmpresas, CodProdutos}, Me.RetornaRegrasPromocoesOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Completion handler. The typed args expose the DataSet through Result once any error has
        ''' been checked.
        ''' </summary>
        Private Sub OnRetornaRegrasPromocoesOperationCompleted(ByVal arg As Object)
            If (Not (Me.RetornaRegrasPromocoesCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent RetornaRegrasPromocoesCompleted(Me, New RetornaRegrasPromocoesCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Shadows the base method only to expose it on this type and forwards the call unchanged.
        ''' The pending asynchronous call started with an equal userState is the one targeted.
        ''' </summary>
        Public Shadows Sub CancelAsync(ByVal userState As Object)
            MyBase.CancelAsync(userState)
        End Sub
        
        ''' <summary>
        ''' Decides whether a URL points at the local machine on a non-privileged port: the host
        ''' must be "localhost" in any letter case and the port must be 1024 or higher.
        ''' </summary>
        Private Function IsLocalFileSystemWebService(ByVal url As String) As Boolean
            ' A missing URL returns False before a Uri is built, so the constructor never sees
            ' Nothing.
            If ((url Is Nothing)  _
                        OrElse (url Is String.Empty)) Then
                Return false
            End If
            ' The Uri constructor throws UriFormatException for a relative or malformed string, so
            ' such input raises an exception instead of returning False.
            Dim wsUri As System.Uri = New System.Uri(url)
            ' Examples: a localhost URL on port 8080 returns True; "LOCALHOST" with no port gets
            ' the scheme default of 80 for HTTP, which is below 1024, so it returns False; a
            ' loopback IP address returns False because only the host name is compared.
            If ((wsUri.Port >= 1024)  _
                        AndAlso (String.Compare(wsUri.Host, "localHost", System.StringComparison.OrdinalIgnoreCase) = 0)) Then
                Return true
            End If
            Return false
        End Function
    End Class
    
    ''' <summary>
    ''' Data holder that XmlSerializer fills from the service's file results. The XmlType namespace
    ''' must match the service schema, or the element is not recognized during deserialization.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.7.3056.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tempuri.org/")>  _
    Public Class clsArquivo
        
        ''' <summary>
        ''' Backing store for MeuArquivo. The array reference is kept as assigned, so changes
        ''' through another reference to the same array show up here.
        ''' </summary>
        Private meuArquivoField() As Byte
        
        ''' <summary>
        ''' The bytes travel as base64 text in the XML element. A large file therefore grows by
        ''' about a third on the wire; 3 bytes become 4 characters.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(DataType:="base64Binary")>  _
        Public Property MeuArquivo() As Byte()
            Get
                Return Me.meuArquivoField
            End Get
            Set
                Me.meuArquivoField = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' Typed completion data for GravaCupomPDV. The same shape recurs in every class below: a
    ''' results array kept as received and a Result property that rethrows before casting.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.7.3056.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class GravaCupomPDVCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' The raw results array from the invocation, stored by reference. It may be Nothing when
        ''' the call failed or was cancelled.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' Friend, so only code in this assembly can create it. The base constructor stores
        ''' exception, cancelled and userState for Error, Cancelled and UserState.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As String
            Get
                ' Throws a TargetInvocationException wrapping Error if the call failed, or an
                ' InvalidOperationException if it was cancelled. This guard is why element zero is
                ' never read from a missing array.
                Me.RaiseExceptionIfNecessary
                ' Only element zero is read, because a String-returning service operation yields
                ' exactly one result value.
                Return CType(Me.results(0),String)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Typed completion data for AtualizaCupomPDV, with a String result.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.7.3056.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class AtualizaCupomPDVCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        ''' <summary>
        ''' Receives the values that the base InvokeCompletedEventArgs carried and passes three of
        ''' them to AsyncCompletedEventArgs.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As String
            Get
                ' Reading Result from a handler without checking Error first turns a failed call
                ' into an exception inside that handler.
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),String)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Typed completion data for GravaCancelamentoVenda.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.7.3056.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class GravaCancelamentoVendaCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As String
            Get
                ' The guard runs on every read, so repeated reads of a failed result throw each
                ' time rather than caching anything.
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),String)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Completion data for GravaCancelamentoCupom. Unlike its siblings, it returns Result as
    ''' Object.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.7.3056.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class GravaCancelamentoCupomCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        ''' <summary>
        ''' Declared as Object, so callers must cast the value themselves; whatever the deserializer
        ''' produced is returned unchanged.
        ''' </summary>
        Public ReadOnly Property Result() As Object
            Get
                Me.RaiseExceptionIfNecessary
                ' No cast is applied, so a Nothing element is returned as Nothing without
                ' conversion.
                Return Me.results(0)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Typed completion data for GravaBancosCaixa, with a String result.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.7.3056.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class GravaBancosCaixaCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As String
            Get
                ' Cancellation is checked here too, so a call aborted through CancelAsync throws
                ' when Result is read.
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),String)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Typed completion data for ExcluiBancosCaixa.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.7.3056.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class ExcluiBancosCaixaCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As String
            Get
                ' Error is checked before results is touched; when Error is set, results may be
                ' Nothing and indexing it would fail.
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),String)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Typed completion data for GravaTitulo, with a String result.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.7.3056.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class GravaTituloCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As String
            Get
                Me.RaiseExceptionIfNecessary
                ' The String cast follows VB conversion rules, so a Nothing element gives Nothing
                ' rather than an empty string.
                Return CType(Me.results(0),String)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Typed completion data for ExcluiTitulo.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.7.3056.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class ExcluiTituloCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As String
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),String)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Typed completion data for CancelaCupom, with a String result.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.7.3056.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class CancelaCupomCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As String
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),String)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Typed completion data for CancelaPreVenda.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.7.3056.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class CancelaPreVendaCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As String
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),String)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Typed completion data for GravaPreVenda, with a String result.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.7.3056.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class GravaPreVendaCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As String
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),String)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Completion data for VerificaConexao, whose result is a Boolean.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.7.3056.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class VerificaConexaoCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        ''' <summary>
        ''' Value-typed Result: callers get True or False and never Nothing.
        ''' </summary>
        Public ReadOnly Property Result() As Boolean
            Get
                Me.RaiseExceptionIfNecessary
                ' CType of a Nothing element to Boolean yields False, so a missing value reads the
                ' same as a negative answer.
                Return CType(Me.results(0),Boolean)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Completion data for VerificaDataHora, whose result is a Date.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.7.3056.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class VerificaDataHoraCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As Date
            Get
                Me.RaiseExceptionIfNecessary
                ' CType of a Nothing element to Date yields the default Date (midnight, January 1
                ' of year 1), so callers comparing clocks should treat that value as no answer.
                Return CType(Me.results(0),Date)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Typed completion data for GravaEvento, with a String result.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.7.3056.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class GravaEventoCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As String
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),String)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Completion data for PegaArquivo. Its result is a clsArquivo whose bytes were decoded from
    ''' base64.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.7.3056.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class PegaArquivoCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        ''' <summary>
        ''' Returns the deserialized clsArquivo. Its MeuArquivo array may itself be Nothing, so
        ''' callers check both levels.
        ''' </summary>
        Public ReadOnly Property Result() As clsArquivo
            Get
                Me.RaiseExceptionIfNecessary
                ' This is a reference cast. A Nothing element gives Nothing, while an element of
                ' another type would raise InvalidCastException.
                Return CType(Me.results(0),clsArquivo)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Completion data for PegaImagemProduto, which also returns a clsArquivo holding the image
    ''' bytes.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.7.3056.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class PegaImagemProdutoCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As clsArquivo
            Get
                Me.RaiseExceptionIfNecessary
                ' The same two-level check applies as for PegaArquivo: the object can be Nothing,
                ' and so can its byte array.
                Return CType(Me.results(0),clsArquivo)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Typed completion data for UploadArquivo, with a String result.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.7.3056.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class UploadArquivoCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As String
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),String)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Typed completion data for PegaVencimentoFaturamento. The result arrives as a String, not a
    ''' Date, so any parsing is up to the caller.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.7.3056.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class PegaVencimentoFaturamentoCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As String
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),String)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Typed completion data for RetornaSenhaFuncionario, with a String result.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.7.3056.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class RetornaSenhaFuncionarioCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As String
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),String)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Completion data for PegaSaldoBanco, whose result is a Decimal.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.7.3056.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class PegaSaldoBancoCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As Decimal
            Get
                Me.RaiseExceptionIfNecessary
                ' CType of a Nothing element to Decimal yields 0, so a missing balance cannot be
                ' told apart from a real zero balance.
                Return CType(Me.results(0),Decimal)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Typed completion data for TransferenciaEntreBancos, with a String result.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.7.3056.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class TransferenciaEntreBancosCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As String
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),String)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Typed completion data for RelatorioHTML. The String result holds whatever markup the service
    ''' returns.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.7.3056.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class RelatorioHTMLCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As String
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),String)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Completion data for DadosCliente, whose result is a DataSet.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.7.3056.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class DadosClienteCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As System.Data.DataSet
            Get
                Me.RaiseExceptionIfNecessary
                ' A reference cast with no copy: the caller receives the same DataSet instance
                ' that the deserializer built.
                Return CType(Me.results(0),System.Data.DataSet)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Completion data for RetornaAliquotas, with a DataSet result.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.7.3056.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class RetornaAliquotasCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As System.Data.DataSet
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),System.Data.DataSet)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Completion data for RetornaVendedores, with a DataSet result.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.7.3056.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class RetornaVendedoresCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As System.Data.DataSet
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),System.Data.DataSet)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Completion data for RetornaNaturezas, with a DataSet result.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.7.3056.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class RetornaNaturezasCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As System.Data.DataSet
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),System.Data.DataSet)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Completion data for RetornaBandeirasCartao, with a DataSet result.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.7.3056.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class RetornaBandeirasCartaoCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As System.Data.DataSet
            Get
                Me.RaiseExceptionIfNecessary
                ' As with the other DataSet results, a Nothing element passes through as Nothing,
                ' so handlers must check before binding it to controls.
                Return CType(Me.results(0),System.Data.DataSet)
            End Get
        End Property
    End Class
    
End Namespace
