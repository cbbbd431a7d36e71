' Implements a SOAP-over-HTTP client and the types it exchanges with the remote service. The
' WS_AlvoLin class offers each remote operation in two forms. A blocking method passes its
' arguments to Invoke and casts element 0 of the reply. Async overloads pass the same arguments to
' InvokeAsync, lazily store a per-operation completion callback, and raise a per-operation
' Completed event. Each ...CompletedEventArgs class wraps the reply array, and its Result property
' throws any stored error or cancellation before casting. Authentication is the SOAP header type.
' DadosAtualizarCfe and MV_LancamentosCaixaCego are plain property bags shaped by XmlSerializer
' attributes.
Option Strict Off
Option Explicit On

Imports System
Imports System.ComponentModel
Imports System.Data
Imports System.Diagnostics
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace WS_AlvoLin
    
    Partial Public Class WS_AlvoLin
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
        
        ''' <summary>
        ''' Completion callback handed to InvokeAsync for CarregaUsuariosPermissoes; it stays
        ''' Nothing until the first async call creates it, and later calls reuse that same delegate.
        ''' </summary>
        Private CarregaUsuariosPermissoesOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Completion callback for CarregaUsuariosBancosAsync, created on first use and then
        ''' reused.
        ''' </summary>
        Private CarregaUsuariosBancosOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Completion callback for CarregaNaturezaOperacaoUsuariosAsync, created on first use and
        ''' then reused.
        ''' </summary>
        Private CarregaNaturezaOperacaoUsuariosOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Completion callback for RetornaVendedoresAsync, created on first use and then reused.
        ''' </summary>
        Private RetornaVendedoresOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Completion callback for RetornaCreditosAdiantamentosAsync, created on first use and then
        ''' reused.
        ''' </summary>
        Private RetornaCreditosAdiantamentosOperationCompleted As System.Threading.SendOrPostCallback
        
        '''<remarks/>
        Private Sub OnCarregaUsuariosGruposOperationCompleted(ByVal arg As Object)
            ' A name ending in CompletedEvent is the hidden backing field that VB declares for an
            ' event. Testing it for Nothing skips building event args when no handler is attached,
            ' since RaiseEvent would do nothing in that case anyway.
            If (Not (Me.CarregaUsuariosGruposCompletedEvent) Is Nothing) Then
                ' SendOrPostCallback delivers an Object, so it is cast back to the
                ' InvokeCompletedEventArgs the protocol supplies; any other type would throw
                ' InvalidCastException here.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Error and Cancelled are passed along, not thrown, so a failed call still raises
                ' the event; handlers see the failure by checking Error or when they read Result.
                RaiseEvent CarregaUsuariosGruposCompleted(Me, New CarregaUsuariosGruposCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapHeaderAttribute("AuthenticationValue"),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/CarregaUsuariosPermissoes", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function CarregaUsuariosPermissoes(ByVal DataUltima As Date) As System.Data.DataSet
            ' Invoke sends a blocking SOAP request and finds the web method's attributes by this
            ' string, so the string must equal the name of the enclosing method. The array items
            ' become the wrapped request's child elements in order, here the single date.
            Dim results() As Object = Me.Invoke("CarregaUsuariosPermissoes", New Object() {DataUltima})
            ' Element 0 of the reply array is the return value. SOAP faults and transport errors
            ' surface as exceptions from Invoke, before this cast runs.
            Return CType(results(0),System.Data.DataSet)
        End Function
        
        '''<remarks/>
        Public Overloads Sub CarregaUsuariosPermissoesAsync(ByVal DataUltima As Date)
            ' Forwards with a Nothing userState, so the Completed event's UserState is Nothing and
            ' a second call cannot be started until this one ends.
            Me.CarregaUsuariosPermissoesAsync(DataUltima, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub CarregaUsuariosPermissoesAsync(ByVal DataUltima As Date, ByVal userState As Object)
            ' Storing the delegate once means repeated async calls pass the same callback instance
            ' instead of a fresh AddressOf delegate each time.
            If (Me.CarregaUsuariosPermissoesOperationCompleted Is Nothing) Then
                Me.CarregaUsuariosPermissoesOperationCompleted = AddressOf Me.OnCarregaUsuariosPermissoesOperationCompleted
            End If
            ' Returns at once; the protocol runs the request in the background. When it ends, the
            ' callback is posted through the caller's synchronization context, so a call started
            ' on a UI thread raises Completed on that thread. Each pending call needs a distinct
            ' userState (Nothing counts as one value); reusing one while a call is outstanding
            ' throws.
            Me.InvokeAsync("CarregaUsuariosPermissoes", New Object() {DataUltima}, Me.CarregaUsuariosPermissoesOperationCompleted, userState)
        End Sub
        
        '''<remarks/>
        Private Sub OnCarregaUsuariosPermissoesOperationCompleted(ByVal arg As Object)
            ' No subscribers means no event args are built, as in the other completion handlers.
            If (Not (Me.CarregaUsuariosPermissoesCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The typed args keep the raw reply array; their Result property later casts
                ' element 0 to DataSet.
                RaiseEvent CarregaUsuariosPermissoesCompleted(Me, New CarregaUsuariosPermissoesCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapHeaderAttribute("AuthenticationValue"),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/CarregaUsuariosBancos", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function CarregaUsuariosBancos(ByVal DataUltima As Date) As System.Data.DataSet
            ' Blocking call whose only request element is the date; the string must stay equal to
            ' this method's name.
            Dim results() As Object = Me.Invoke("CarregaUsuariosBancos", New Object() {DataUltima})
            ' The first reply element is cast to the declared DataSet return type.
            Return CType(results(0),System.Data.DataSet)
        End Function
        
        '''<remarks/>
        Public Overloads Sub CarregaUsuariosBancosAsync(ByVal DataUltima As Date)
            ' Convenience overload that supplies a Nothing userState.
            Me.CarregaUsuariosBancosAsync(DataUltima, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub CarregaUsuariosBancosAsync(ByVal DataUltima As Date, ByVal userState As Object)
            ' One-time delegate creation, the same as in the other Async overloads.
            If (Me.CarregaUsuariosBancosOperationCompleted Is Nothing) Then
                Me.CarregaUsuariosBancosOperationCompleted = AddressOf Me.OnCarregaUsuariosBancosOperationCompleted
            End If
            ' Queues the request and returns immediately; the reply reaches
            ' OnCarregaUsuariosBancosOperationCompleted, which raises
            ' CarregaUsuariosBancosCompleted.
            Me.InvokeAsync("CarregaUsuariosBancos", New Object() {DataUltima}, Me.CarregaUsuariosBancosOperationCompleted, userState)
        End Sub
        
        '''<remarks/>
        Private Sub OnCarregaUsuariosBancosOperationCompleted(ByVal arg As Object)
            ' Skips building event args when nobody has subscribed to
            ' CarregaUsuariosBancosCompleted.
            If (Not (Me.CarregaUsuariosBancosCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Error, Cancelled and UserState move into the typed args unchanged for the
                ' handler to inspect.
                RaiseEvent CarregaUsuariosBancosCompleted(Me, New CarregaUsuariosBancosCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapHeaderAttribute("AuthenticationValue"),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/CarregaNaturezaOperacaoUsuarios", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function CarregaNaturezaOperacaoUsuarios(ByVal DataUltima As Date) As System.Data.DataSet
            ' Renaming this method without changing the string breaks the call at run time, not at
            ' compile time, because the method is found by name.
            Dim results() As Object = Me.Invoke("CarregaNaturezaOperacaoUsuarios", New Object() {DataUltima})
            ' Casts reply element 0 to the declared DataSet.
            Return CType(results(0),System.Data.DataSet)
        End Function
        
        '''<remarks/>
        Public Overloads Sub CarregaNaturezaOperacaoUsuariosAsync(ByVal DataUltima As Date)
            ' Nothing as userState; see the uniqueness rule on the two-argument overload.
            Me.CarregaNaturezaOperacaoUsuariosAsync(DataUltima, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub CarregaNaturezaOperacaoUsuariosAsync(ByVal DataUltima As Date, ByVal userState As Object)
            ' The callback is created lazily on the first async call for this operation.
            If (Me.CarregaNaturezaOperacaoUsuariosOperationCompleted Is Nothing) Then
                Me.CarregaNaturezaOperacaoUsuariosOperationCompleted = AddressOf Me.OnCarregaNaturezaOperacaoUsuariosOperationCompleted
            End If
            ' The argument array must match the blocking version's array so both send the same
            ' request body.
            Me.InvokeAsync("CarregaNaturezaOperacaoUsuarios", New Object() {DataUltima}, Me.CarregaNaturezaOperacaoUsuariosOperationCompleted, userState)
        End Sub
        
        '''<remarks/>
        Private Sub OnCarregaNaturezaOperacaoUsuariosOperationCompleted(ByVal arg As Object)
            ' The handler-presence check avoids allocating args when no one listens.
            If (Not (Me.CarregaNaturezaOperacaoUsuariosCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Hands the reply array and status to
                ' CarregaNaturezaOperacaoUsuariosCompletedEventArgs.
                RaiseEvent CarregaNaturezaOperacaoUsuariosCompleted(Me, New CarregaNaturezaOperacaoUsuariosCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapHeaderAttribute("AuthenticationValue"),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/RetornaVendedores", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function RetornaVendedores() As System.Data.DataSet
            ' New Object(-1) {} is a zero-length array, because a VB array bound gives the last
            ' index; the operation sends an empty wrapped request.
            Dim results() As Object = Me.Invoke("RetornaVendedores", New Object(-1) {})
            ' The DataSet reply is still read from element 0 even though no arguments were sent.
            Return CType(results(0),System.Data.DataSet)
        End Function
        
        '''<remarks/>
        Public Overloads Sub RetornaVendedoresAsync()
            ' Passes Nothing through the Object overload as the userState.
            Me.RetornaVendedoresAsync(Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub RetornaVendedoresAsync(ByVal userState As Object)
            ' Same lazy callback setup as the other operations.
            If (Me.RetornaVendedoresOperationCompleted Is Nothing) Then
                Me.RetornaVendedoresOperationCompleted = AddressOf Me.OnRetornaVendedoresOperationCompleted
            End If
            ' Uses the same empty argument array as the blocking call, so both request bodies
            ' match.
            Me.InvokeAsync("RetornaVendedores", New Object(-1) {}, Me.RetornaVendedoresOperationCompleted, userState)
        End Sub
        
        '''<remarks/>
        Private Sub OnRetornaVendedoresOperationCompleted(ByVal arg As Object)
            ' The event is raised only when a handler exists.
            If (Not (Me.RetornaVendedoresCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The typed args' Result casts element 0 to DataSet and throws first if the call
                ' failed or was cancelled.
                RaiseEvent RetornaVendedoresCompleted(Me, New RetornaVendedoresCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapHeaderAttribute("AuthenticationValue"),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/RetornaCreditosAdiantamentos", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function RetornaCreditosAdiantamentos(ByVal CodClientes As Integer) As System.Data.DataSet
            ' The Integer is boxed into the argument array and sent as the single request element;
            ' the client does no range check, so 0 or negative values reach the service as given.
            Dim results() As Object = Me.Invoke("RetornaCreditosAdiantamentos", New Object() {CodClientes})
            ' The first reply element becomes the DataSet result.
            Return CType(results(0),System.Data.DataSet)
        End Function
        
        '''<remarks/>
        Public Overloads Sub RetornaCreditosAdiantamentosAsync(ByVal CodClientes As Integer)
            ' Forwards with a Nothing userState.
            Me.RetornaCreditosAdiantamentosAsync(CodClientes, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub RetornaCreditosAdiantamentosAsync(ByVal CodClientes As Integer, ByVal userState As Object)
            ' Lazily creates the completion callback on first use.
            If (Me.RetornaCreditosAdiantamentosOperationCompleted Is Nothing) Then
                Me.RetornaCreditosAdiantamentosOperationCompleted = AddressOf Me.OnRetornaCreditosAdiantamentosOperationCompleted
            End If
            ' Sends the same boxed Integer as the blocking version, asynchronously.
            Me.InvokeAsync("RetornaCreditosAdiantamentos", New Object() {CodClientes}, Me.RetornaCreditosAdiantamentosOperationCompleted, userState)
        End Sub
        
        '''<remarks/>
        Private Sub OnRetornaCreditosAdiantamentosOperationCompleted(ByVal arg As Object)
            ' Skips the event when there are no subscribers.
            If (Not (Me.RetornaCreditosAdiantamentosCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Wraps the reply for RetornaCreditosAdiantamentosCompleted handlers.
                RaiseEvent RetornaCreditosAdiantamentosCompleted(Me, New RetornaCreditosAdiantamentosCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        Public Shadows Sub CancelAsync(ByVal userState As Object)
            ' Shadows hides the inherited member behind one that simply forwards to it. The base
            ' looks up the pending call by the userState that was given to the Async overload.
            MyBase.CancelAsync(userState)
        End Sub
        
        ''' <summary>
        ''' Returns True only for a URL whose host is named localhost, matched without regard to
        ''' case, on a port of 1024 or above.
        ''' </summary>
        Private Function IsLocalFileSystemWebService(ByVal url As String) As Boolean
            ' Nothing and the empty string return False before parsing, so they never reach the
            ' Uri constructor.
            If ((url Is Nothing)  _
                        OrElse (url Is String.Empty)) Then
                Return false
            End If
            ' The Uri constructor throws UriFormatException for a relative or malformed string;
            ' nothing here catches it, so the caller receives the exception.
            Dim wsUri As System.Uri = New System.Uri(url)
            ' Examples: localhost on port 8080 gives True. localhost with no port takes the scheme
            ' default, 80 for http, and gives False. A numeric loopback address gives False
            ' because its host text is not localhost.
            If ((wsUri.Port >= 1024)  _
                        AndAlso (String.Compare(wsUri.Host, "localHost", System.StringComparison.OrdinalIgnoreCase) = 0)) Then
                Return true
            End If
            Return false
        End Function
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9032.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tempuri.org/"),  _
     System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://tempuri.org/", IsNullable:=false)>  _
    Public Class Authentication
        Inherits System.Web.Services.Protocols.SoapHeader
        
        ''' <summary>
        ''' Backs Token; left as Nothing, the serializer writes no Token element into the header.
        ''' </summary>
        Private tokenField As String
        
        ''' <summary>
        ''' Backs CodUsuario; as an Integer with no Specified companion it defaults to 0 and is
        ''' written into the header even when never assigned.
        ''' </summary>
        Private codUsuarioField As Integer
        
        ''' <summary>
        ''' Backs AnyAttr; XmlAnyAttribute makes the serializer gather attributes on the header
        ''' element that match no property, and write them back out on send.
        ''' </summary>
        Private anyAttrField() As System.Xml.XmlAttribute
        
        '''<remarks/>
        Public Property Token() As String
            Get
                Return Me.tokenField
            End Get
            Set
                Me.tokenField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property CodUsuario() As Integer
            Get
                Return Me.codUsuarioField
            End Get
            Set
                Me.codUsuarioField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlAnyAttributeAttribute()>  _
        Public Property AnyAttr() As System.Xml.XmlAttribute()
            Get
                ' Nothing when the received header carried no unmapped attributes.
                Return Me.anyAttrField
            End Get
            Set
                Me.anyAttrField = value
            End Set
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9032.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tempuri.org/")>  _
    Public Class DadosAtualizarCfe
        
        ''' <summary>
        ''' Integer, so it reads 0 until set and is serialized either way.
        ''' </summary>
        Private codNotaField As Integer
        
        ''' <summary>
        ''' String properties left as Nothing are omitted from the XML instead of being sent as
        ''' empty elements.
        ''' </summary>
        Private chaveField As String
        
        Private assinaturaQrCodeField As String
        
        ''' <summary>
        ''' XmlCancelamento and XmlCfe hold markup as plain text, so the serializer escapes their
        ''' angle brackets and the receiver gets the same text back, not nested elements.
        ''' </summary>
        Private xmlCancelamentoField As String
        
        Private xmlCfeField As String
        
        Private situacaoField As String
        
        ''' <summary>
        ''' Held as String, so its text is sent exactly as set, leading zeros included.
        ''' </summary>
        Private numeroSessaoField As String
        
        '''<remarks/>
        Public Property CodNota() As Integer
            Get
                Return Me.codNotaField
            End Get
            Set
                Me.codNotaField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property Chave() As String
            Get
                Return Me.chaveField
            End Get
            Set
                Me.chaveField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property AssinaturaQrCode() As String
            Get
                Return Me.assinaturaQrCodeField
            End Get
            Set
                Me.assinaturaQrCodeField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property XmlCancelamento() As String
            Get
                Return Me.xmlCancelamentoField
            End Get
            Set
                Me.xmlCancelamentoField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property XmlCfe() As String
            Get
                Return Me.xmlCfeField
            End Get
            Set
                Me.xmlCfeField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property Situacao() As String
            Get
                Return Me.situacaoField
            End Get
            Set
                Me.situacaoField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property NumeroSessao() As String
            Get
                Return Me.numeroSessaoField
            End Get
            Set
                Me.numeroSessaoField = value
            End Set
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9032.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tempuri.org/")>  _
    Public Class MV_LancamentosCaixaCego
        
        ''' <summary>
        ''' Cod and the other Integer codes default to 0 and are always written, so the receiver
        ''' cannot tell an unset code from an explicit 0.
        ''' </summary>
        Private codField As Integer
        
        Private codUsuariosField As Integer
        
        Private codFinanceiroBancosCaixaFechamentoField As Integer
        
        Private codBancosField As Integer
        
        Private codEmpresasField As Integer
        
        ''' <summary>
        ''' The amounts use Decimal, which keeps base-10 values such as 0.10 exact where Double
        ''' would round; each one starts at 0.
        ''' </summary>
        Private valorDinheiroField As Decimal
        
        Private valorChequeField As Decimal
        
        Private valorCartaoCreditoField As Decimal
        
        Private valorCartaoDebitoField As Decimal
        
        Private valorBoletoField As Decimal
        
        Private valorAPrazoField As Decimal
        
        ''' <summary>
        ''' ValorPix follows the same rule as the other amounts: it is 0 until assigned and is still
        ''' serialized.
        ''' </summary>
        Private valorPixField As Decimal
        
        '''<remarks/>
        Public Property Cod() As Integer
            Get
                Return Me.codField
            End Get
            Set
                Me.codField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property CodUsuarios() As Integer
            Get
                Return Me.codUsuariosField
            End Get
            Set
                Me.codUsuariosField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property CodFinanceiroBancosCaixaFechamento() As Integer
            Get
                Return Me.codFinanceiroBancosCaixaFechamentoField
            End Get
            Set
                Me.codFinanceiroBancosCaixaFechamentoField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property CodBancos() As Integer
            Get
                Return Me.codBancosField
            End Get
            Set
                Me.codBancosField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property CodEmpresas() As Integer
            Get
                Return Me.codEmpresasField
            End Get
            Set
                Me.codEmpresasField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property ValorDinheiro() As Decimal
            Get
                Return Me.valorDinheiroField
            End Get
            Set
                Me.valorDinheiroField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property ValorCheque() As Decimal
            Get
                Return Me.valorChequeField
            End Get
            Set
                Me.valorChequeField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property ValorCartaoCredito() As Decimal
            Get
                Return Me.valorCartaoCreditoField
            End Get
            Set
                Me.valorCartaoCreditoField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property ValorCartaoDebito() As Decimal
            Get
                Return Me.valorCartaoDebitoField
            End Get
            Set
                Me.valorCartaoDebitoField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property ValorBoleto() As Decimal
            Get
                Return Me.valorBoletoField
            End Get
            Set
                Me.valorBoletoField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property ValorAPrazo() As Decimal
            Get
                Return Me.valorAPrazoField
            End Get
            Set
                Me.valorAPrazoField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property ValorPix() As Decimal
            Get
                Return Me.valorPixField
            End Get
            Set
                Me.valorPixField = value
            End Set
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9032.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class RetornaSenhaFuncionarioCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' The reply array from the protocol; element 0 is the operation's return value read by
        ''' Result.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' Friend keeps construction inside this assembly. The base stores exception, cancelled and
        ''' userState for its Error, Cancelled and UserState properties.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            ' Keeps a reference to the array passed in; no copy is made.
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As String
            Get
                ' RaiseExceptionIfNecessary throws a TargetInvocationException wrapping Error if
                ' the call failed, or InvalidOperationException if it was cancelled. The cast
                ' below therefore runs only after success.
                Me.RaiseExceptionIfNecessary
                ' Casts element 0 to String; a Nothing element yields Nothing.
                Return CType(Me.results(0),String)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9032.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class RetornaParcelasCartaoCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        ''' <summary>
        ''' Same layout as the other completed-args classes: the reply array is stored here, and
        ''' status is held by the base class.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As System.Data.DataSet
            Get
                ' Reading Result after a failed or cancelled call throws here instead of returning
                ' Nothing.
                Me.RaiseExceptionIfNecessary
                ' Casts the first reply element to DataSet.
                Return CType(Me.results(0),System.Data.DataSet)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9032.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class CarregaClientesCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        ''' <summary>
        ''' The results array arrives unchanged from the completion handler.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As System.Data.DataSet
            Get
                ' Error takes precedence over cancellation when both are set.
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),System.Data.DataSet)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9032.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class CarregaFuncionariosCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        ''' <summary>
        ''' Only code in this assembly can build these args.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As System.Data.DataSet
            Get
                ' A handler that first checks Error and Cancelled can read Result without a try
                ' block.
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),System.Data.DataSet)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9032.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class CarregaUsuariosFuncionariosCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As System.Data.DataSet
            Get
                ' Throws before touching the array when the operation did not succeed.
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),System.Data.DataSet)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9032.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class CarregaUsuariosCondicoesCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As System.Data.DataSet
            Get
                ' Status check precedes the cast, as in each Result shown.
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),System.Data.DataSet)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9032.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class CarregaClientesFuncionariosCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As System.Data.DataSet
            Get
                ' Guards the cast with the base status check.
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),System.Data.DataSet)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9032.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class CarregaNaturezasCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As System.Data.DataSet
            Get
                ' Same status-then-cast sequence as the other Result properties.
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),System.Data.DataSet)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9032.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class CarregaCondicoesCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As System.Data.DataSet
            Get
                ' Throws on error or cancellation, otherwise casts element 0.
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),System.Data.DataSet)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9032.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class CarregaBandeirasCartaoCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As System.Data.DataSet
            Get
                ' Status check before returning the DataSet.
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),System.Data.DataSet)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9032.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class CarregaBandeirasCartaoParcelasCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As System.Data.DataSet
            Get
                ' Failed calls throw here; handlers that expect errors should test Error first.
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),System.Data.DataSet)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9032.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class CarregaBancosCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As System.Data.DataSet
            Get
                ' Same guard as the other DataSet results.
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),System.Data.DataSet)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9032.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class CarregaBancosEmpresasCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As System.Data.DataSet
            Get
                ' Same guard before the DataSet cast.
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),System.Data.DataSet)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9032.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class RetornaEstoqueCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As Decimal
            Get
                ' Runs the status check before the numeric conversion.
                Me.RaiseExceptionIfNecessary
                ' This Result is a Decimal, not a DataSet. CType unboxes the element, and a
                ' Nothing element converts to 0 under VB rules, so an absent value reads as 0
                ' rather than throwing.
                Return CType(Me.results(0),Decimal)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9032.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class CarregaProdutosCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As System.Data.DataSet
            Get
                ' Throws on error or cancellation before the cast.
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),System.Data.DataSet)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9032.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class CarregaProdutosOrigemEmpresaCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As System.Data.DataSet
            Get
                Me.RaiseExceptionIfNecessary
                ' Casts the first reply element to DataSet after the status check.
                Return CType(Me.results(0),System.Data.DataSet)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9032.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class CarregaCodigoBarraCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As System.Data.DataSet
            Get
                ' Same status check before the DataSet cast.
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),System.Data.DataSet)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9032.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class CarregaEstoqueCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As System.Data.DataSet
            Get
                ' Failures surface here, at the first read of Result.
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),System.Data.DataSet)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9032.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class CarregaPrecosCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As System.Data.DataSet
            Get
                ' Same status-then-cast step as the other Result properties.
                Me.RaiseExceptionIfNecessary
                ' Casts reply element 0 to DataSet; a Nothing element yields Nothing.
                Return CType(Me.results(0),System.Data.DataSet)
            End Get
        End Property
    End Class
    
End Namespace
