' Forwards calls to a SOAP web service. Each operation has a blocking method that passes its
' arguments to Invoke and converts the first element of the reply, plus two Async overloads that
' start the same request through InvokeAsync and return at once. The shorter Async overload passes
' Nothing as user state to the longer one. The longer one creates a per-operation callback
' delegate on first use, stores it in a field and reuses it afterwards. When the reply arrives,
' that callback repackages the results, error, cancellation flag and user state into the
' operation's Completed event, but only when a handler is attached.
Option Strict Off
Option Explicit On

Imports System.ComponentModel
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace WS_AlvoLin

Partial Public Class WS_AlvoLin
	Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
	
    ''' <summary>
    ''' Completion callback that VerificaValePresenteAsync hands to InvokeAsync. The protocol base
    ''' class calls it once the reply, a SOAP fault or a cancellation is known, passing an
    ''' InvokeCompletedEventArgs boxed as Object.
    ''' </summary>
    Private Sub OnVerificaValePresenteOperationCompleted(ByVal arg As Object)
        ' VerificaValePresenteCompletedEvent is the backing delegate Visual Basic keeps for the
        ' VerificaValePresenteCompleted event. It is Nothing while no handler is attached, and in
        ' that case the outcome is discarded without building event arguments.
        If (Not (Me.VerificaValePresenteCompletedEvent) Is Nothing) Then
            ' The cast relies on InvokeAsync passing InvokeCompletedEventArgs. Calling this sub
            ' directly with any other object would make CType throw InvalidCastException.
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
            ' Results, Error, Cancelled and UserState are forwarded unchanged. A failed call
            ' therefore reaches the handler through Error instead of being thrown on this
            ' callback's thread.
            RaiseEvent VerificaValePresenteCompleted(Me, New VerificaValePresenteCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End If
    End Sub
    
    '''<remarks/>
    <System.Web.Services.Protocols.SoapHeaderAttribute("AuthenticationValue"),  _
     System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/VerificaEmpresaBanco", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
    Public Function VerificaEmpresaBanco(ByVal codBancos As Integer, ByVal codFinanceiroTitulosCredito As Integer) As String
        ' Invoke finds this method by the name "VerificaEmpresaBanco" and reads its SOAP
        ' attributes, including the AuthenticationValue header. It pairs the array elements with
        ' the parameters by position, so the array must keep codBancos first. The call blocks
        ' until the reply arrives, and a server fault comes back as an exception.
        Dim results() As Object = Me.Invoke("VerificaEmpresaBanco", New Object() {codBancos, codFinanceiroTitulosCredito})
        ' The reply holds a single value, so index 0 is the service's answer. With Option Strict
        ' Off this CType is the point where the Object element becomes the declared String.
        Return CType(results(0),String)
    End Function
    
    '''<remarks/>
    Public Overloads Sub VerificaEmpresaBancoAsync(ByVal codBancos As Integer, ByVal codFinanceiroTitulosCredito As Integer)
        ' Nothing as userState means a completion handler cannot tell this request apart from
        ' other requests started through this overload.
        Me.VerificaEmpresaBancoAsync(codBancos, codFinanceiroTitulosCredito, Nothing)
    End Sub
    
    '''<remarks/>
    Public Overloads Sub VerificaEmpresaBancoAsync(ByVal codBancos As Integer, ByVal codFinanceiroTitulosCredito As Integer, ByVal userState As Object)
        ' The callback delegate is created on the first asynchronous call and kept in the field.
        ' Later calls on the same instance reuse it rather than allocating a new one each time.
        If (Me.VerificaEmpresaBancoOperationCompleted Is Nothing) Then
            Me.VerificaEmpresaBancoOperationCompleted = AddressOf Me.OnVerificaEmpresaBancoOperationCompleted
        End If
        ' InvokeAsync returns immediately, and OnVerificaEmpresaBancoOperationCompleted receives
        ' the outcome later. The userState object travels back unchanged, so a caller can match
        ' the reply to this request.
        Me.InvokeAsync("VerificaEmpresaBanco", New Object() {codBancos, codFinanceiroTitulosCredito}, Me.VerificaEmpresaBancoOperationCompleted, userState)
    End Sub
    
    ''' <summary>
    ''' Callback for VerificaEmpresaBancoAsync. Its only work is turning the protocol's completion
    ''' data into a VerificaEmpresaBancoCompleted event for attached handlers.
    ''' </summary>
    Private Sub OnVerificaEmpresaBancoOperationCompleted(ByVal arg As Object)
        ' The handler check comes before the cast and allocation, so a call nobody listens to
        ' costs nothing more here.
        If (Not (Me.VerificaEmpresaBancoCompletedEvent) Is Nothing) Then
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
            RaiseEvent VerificaEmpresaBancoCompleted(Me, New VerificaEmpresaBancoCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End If
    End Sub
    
    '''<remarks/>
    <System.Web.Services.Protocols.SoapHeaderAttribute("AuthenticationValue"),  _
     System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/ValidaValorValePresente", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
    Public Function ValidaValorValePresente(ByVal CodValePresente As Integer, ByVal ValorValePresenteInformado As Decimal) As String
        ' The code is sent as an Integer and the amount as a Decimal, which keeps its exact digits
        ' during XML serialization. For example, ValidaValorValePresente(42, 150.75D) sends {42,
        ' 150.75} in that order.
        Dim results() As Object = Me.Invoke("ValidaValorValePresente", New Object() {CodValePresente, ValorValePresenteInformado})
        ' The service's verdict arrives as a string in results(0). No interpretation of that text
        ' is done here; callers must read it themselves.
        Return CType(results(0),String)
    End Function
    
    '''<remarks/>
    Public Overloads Sub ValidaValorValePresenteAsync(ByVal CodValePresente As Integer, ByVal ValorValePresenteInformado As Decimal)
        ' Delegates to the three-argument overload with no user state, so all asynchronous
        ' validation requests share one completion path.
        Me.ValidaValorValePresenteAsync(CodValePresente, ValorValePresenteInformado, Nothing)
    End Sub
    
    '''<remarks/>
    Public Overloads Sub ValidaValorValePresenteAsync(ByVal CodValePresente As Integer, ByVal ValorValePresenteInformado As Decimal, ByVal userState As Object)
        ' The OnValidaValorValePresenteOperationCompleted delegate is cached on first use. Because
        ' it is bound to Me, replies always raise events on this proxy instance.
        If (Me.ValidaValorValePresenteOperationCompleted Is Nothing) Then
            Me.ValidaValorValePresenteOperationCompleted = AddressOf Me.OnValidaValorValePresenteOperationCompleted
        End If
        ' The argument array here must match the one built by the blocking
        ' ValidaValorValePresente. Both are mapped onto the same method signature by name.
        Me.InvokeAsync("ValidaValorValePresente", New Object() {CodValePresente, ValorValePresenteInformado}, Me.ValidaValorValePresenteOperationCompleted, userState)
    End Sub
    
    Private Sub OnValidaValorValePresenteOperationCompleted(ByVal arg As Object)
        ' ValidaValorValePresenteCompletedEvent is Nothing until a handler is attached with
        ' AddHandler. Without a handler, the reply is silently dropped.
        If (Not (Me.ValidaValorValePresenteCompletedEvent) Is Nothing) Then
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
            ' Handlers receive the forwarded error and cancellation flag, and they need to check
            ' these before trusting the result.
            RaiseEvent ValidaValorValePresenteCompleted(Me, New ValidaValorValePresenteCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End If
    End Sub
    
    '''<remarks/>
    <System.Web.Services.Protocols.SoapHeaderAttribute("AuthenticationValue"),  _
     System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/RetornaValorValePresente", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
    Public Function RetornaValorValePresente(ByVal IdValePresente As String) As String
        ' Unlike the other lookups, this one identifies the voucher by a String rather than an
        ' Integer code. The text is passed through unchanged as the single request element.
        Dim results() As Object = Me.Invoke("RetornaValorValePresente", New Object() {IdValePresente})
        ' The value comes back as a string, not a number. Any numeric parsing is left to the
        ' caller.
        Return CType(results(0),String)
    End Function
    
    '''<remarks/>
    Public Overloads Sub RetornaValorValePresenteAsync(ByVal IdValePresente As String)
        ' Same pattern as the other short overloads: no user state, one shared completion
        ' callback.
        Me.RetornaValorValePresenteAsync(IdValePresente, Nothing)
    End Sub
    
    '''<remarks/>
    Public Overloads Sub RetornaValorValePresenteAsync(ByVal IdValePresente As String, ByVal userState As Object)
        If (Me.RetornaValorValePresenteOperationCompleted Is Nothing) Then
            ' The field is assigned only when it is still Nothing, so repeated asynchronous calls
            ' keep the delegate from the first call.
            Me.RetornaValorValePresenteOperationCompleted = AddressOf Me.OnRetornaValorValePresenteOperationCompleted
        End If
        ' The one-element array {IdValePresente} matches the single parameter of
        ' RetornaValorValePresente. Invoke resolves the SOAP settings from that method's
        ' attributes.
        Me.InvokeAsync("RetornaValorValePresente", New Object() {IdValePresente}, Me.RetornaValorValePresenteOperationCompleted, userState)
    End Sub
    
    Private Sub OnRetornaValorValePresenteOperationCompleted(ByVal arg As Object)
        ' Skipping the event when no handler exists also skips the cast. A missing handler never
        ' causes an exception on this path.
        If (Not (Me.RetornaValorValePresenteCompletedEvent) Is Nothing) Then
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
            RaiseEvent RetornaValorValePresenteCompleted(Me, New RetornaValorValePresenteCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End If
    End Sub
    
    '''<remarks/>
    <System.Web.Services.Protocols.SoapHeaderAttribute("AuthenticationValue"),  _
     System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/VerificarModuloAtivo", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
    Public Function VerificarModuloAtivo(ByVal modulo As Integer) As Boolean
        ' modulo is the only request value. The service answers with a Boolean that states whether
        ' that module is active.
        Dim results() As Object = Me.Invoke("VerificarModuloAtivo", New Object() {modulo})
        ' CType converts the deserialized element to Boolean. A True reply in results(0) yields
        ' True, and anything the serializer produced as False yields False.
        Return CType(results(0),Boolean)
    End Function
    
    '''<remarks/>
    Public Overloads Sub VerificarModuloAtivoAsync(ByVal modulo As Integer)
        ' The short overload only supplies Nothing for the user state.
        Me.VerificarModuloAtivoAsync(modulo, Nothing)
    End Sub
    
    '''<remarks/>
    Public Overloads Sub VerificarModuloAtivoAsync(ByVal modulo As Integer, ByVal userState As Object)
        ' Lazily creates the callback delegate once per proxy instance, as the other operations
        ' do.
        If (Me.VerificarModuloAtivoOperationCompleted Is Nothing) Then
            Me.VerificarModuloAtivoOperationCompleted = AddressOf Me.OnVerificarModuloAtivoOperationCompleted
        End If
        ' The request starts in the background. Its outcome arrives later through
        ' OnVerificarModuloAtivoOperationCompleted.
        Me.InvokeAsync("VerificarModuloAtivo", New Object() {modulo}, Me.VerificarModuloAtivoOperationCompleted, userState)
    End Sub
    
    Private Sub OnVerificarModuloAtivoOperationCompleted(ByVal arg As Object)
        ' VerificarModuloAtivoCompletedEvent is the event's backing delegate, and the reply is
        ' forwarded only when it is set.
        If (Not (Me.VerificarModuloAtivoCompletedEvent) Is Nothing) Then
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
            RaiseEvent VerificarModuloAtivoCompleted(Me, New VerificarModuloAtivoCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End If
    End Sub
    
    '''<remarks/>
    <System.Web.Services.Protocols.SoapHeaderAttribute("AuthenticationValue"),  _
     System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/RetornaCertificadoDigital", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
    Public Function RetornaCertificadoDigital(ByVal codEmpresas As Integer) As Object
        ' codEmpresas is the single request value, sent through the same Invoke path as the typed
        ' operations.
        Dim results() As Object = Me.Invoke("RetornaCertificadoDigital", New Object() {codEmpresas})
        ' Here results(0) is returned without any CType, because the declared return type is
        ' Object. Callers get whatever the XML deserializer built for the response element and
        ' must inspect or cast it themselves.
        Return results(0)
    End Function
    
    '''<remarks/>
    Public Overloads Sub RetornaCertificadoDigitalAsync(ByVal codEmpresas As Integer)
        ' Forwards with Nothing as user state, so concurrent certificate requests started this way
        ' cannot be told apart in the completion event.
        Me.RetornaCertificadoDigitalAsync(codEmpresas, Nothing)
    End Sub
    
    '''<remarks/>
    Public Overloads Sub RetornaCertificadoDigitalAsync(ByVal codEmpresas As Integer, ByVal userState As Object)
        If (Me.RetornaCertificadoDigitalOperationCompleted Is Nothing) Then
            ' The delegate points at OnRetornaCertificadoDigitalOperationCompleted, and that
            ' callback is the only place where RetornaCertificadoDigitalCompleted is raised.
            Me.RetornaCertificadoDigitalOperationCompleted = AddressOf Me.OnRetornaCertificadoDigitalOperationCompleted
        End If
        ' Same single-element argument array as the blocking RetornaCertificadoDigital. Keeping
        ' both in step matters because they map onto the same method name.
        Me.InvokeAsync("RetornaCertificadoDigital", New Object() {codEmpresas}, Me.RetornaCertificadoDigitalOperationCompleted, userState)
    End Sub
    
    Private Sub OnRetornaCertificadoDigitalOperationCompleted(ByVal arg As Object)
        ' When a handler is attached, the raw Results array is passed on as is, matching the
        ' untyped return of the blocking call.
        If (Not (Me.RetornaCertificadoDigitalCompletedEvent) Is Nothing) Then
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
            RaiseEvent RetornaCertificadoDigitalCompleted(Me, New RetornaCertificadoDigitalCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End If
    End Sub
    
    '''<remarks/>
    <System.Web.Services.Protocols.SoapHeaderAttribute("AuthenticationValue"),  _
     System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GerarAssinaturaAC", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
    Public Function GerarAssinaturaAC(ByVal cnpjCliente As String) As String
        ' The client's document number is sent as a string exactly as given. No formatting or
        ' validation happens before the request.
        Dim results() As Object = Me.Invoke("GerarAssinaturaAC", New Object() {cnpjCliente})
        ' The generated signature comes back as the single String in the reply.
        Return CType(results(0),String)
    End Function
    
    '''<remarks/>
    Public Overloads Sub GerarAssinaturaACAsync(ByVal cnpjCliente As String)
        ' Starts GerarAssinaturaAC asynchronously without user state.
        Me.GerarAssinaturaACAsync(cnpjCliente, Nothing)
    End Sub
    
    '''<remarks/>
    Public Overloads Sub GerarAssinaturaACAsync(ByVal cnpjCliente As String, ByVal userState As Object)
        If (Me.GerarAssinaturaACOperationCompleted Is Nothing) Then
            ' Caches the callback delegate the first time GerarAssinaturaACAsync runs on this
            ' instance.
            Me.GerarAssinaturaACOperationCompleted = AddressOf Me.OnGerarAssinaturaACOperationCompleted
        End If
        ' InvokeAsync returns at once, and the signature is later delivered through
        ' GerarAssinaturaACCompleted.
        Me.InvokeAsync("GerarAssinaturaAC", New Object() {cnpjCliente}, Me.GerarAssinaturaACOperationCompleted, userState)
    End Sub
    
    Private Sub OnGerarAssinaturaACOperationCompleted(ByVal arg As Object)
        ' GerarAssinaturaACCompletedEvent is checked first, so no event arguments are built when
        ' no handler is attached.
        If (Not (Me.GerarAssinaturaACCompletedEvent) Is Nothing) Then
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
            RaiseEvent GerarAssinaturaACCompleted(Me, New GerarAssinaturaACCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End If
    End Sub
    
    '''<remarks/>
    <System.Web.Services.Protocols.SoapHeaderAttribute("AuthenticationValue"),  _
     System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/RetornoSaldoItemPromocao", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
    Public Function RetornoSaldoItemPromocao(ByVal codProdutos As Integer, ByVal codRegraPromocao As Integer, ByVal codProdutoGrupo As Integer) As Integer
        ' The three codes must stay in this order because Invoke pairs them by position. For
        ' example, RetornoSaldoItemPromocao(10, 3, 7) sends codProdutos=10, codRegraPromocao=3 and
        ' codProdutoGrupo=7.
        Dim results() As Object = Me.Invoke("RetornoSaldoItemPromocao", New Object() {codProdutos, codRegraPromocao, codProdutoGrupo})
        ' The balance arrives as results(0) and is converted to Integer. A non-integer reply value
        ' would make CType throw instead of being rounded silently.
        Return CType(results(0),Integer)
    End Function
    
    '''<remarks/>
    Public Overloads Sub RetornoSaldoItemPromocaoAsync(ByVal codProdutos As Integer, ByVal codRegraPromocao As Integer, ByVal codProdutoGrupo As Integer)
        ' Passes the same three codes on with Nothing as user state.
        Me.RetornoSaldoItemPromocaoAsync(codProdutos, codRegraPromocao, codProdutoGrupo, Nothing)
    End Sub
    
    '''<remarks/>
    Public Overloads Sub RetornoSaldoItemPromocaoAsync(ByVal codProdutos As Integer, ByVal codRegraPromocao As Integer, ByVal codProdutoGrupo As Integer, ByVal userState As Object)
        If (Me.RetornoSaldoItemPromocaoOperationCompleted Is Nothing) Then
            ' The completion delegate is created once and reused for every later
            ' RetornoSaldoItemPromocaoAsync call on this proxy.
            Me.RetornoSaldoItemPromocaoOperationCompleted = AddressOf Me.OnRetornoSaldoItemPromocaoOperationCompleted
        End If
        ' The argument array repeats the blocking call's order. Reordering it here alone would
        ' send different codes under each parameter name.
        Me.InvokeAsync("RetornoSaldoItemPromocao", New Object() {codProdutos, codRegraPromocao, codProdutoGrupo}, Me.RetornoSaldoItemPromocaoOperationCompleted, userState)
    End Sub
    
    Private Sub OnRetornoSaldoItemPromocaoOperationCompleted(ByVal arg As Object)
        ' RetornoSaldoItemPromocaoCompletedEvent is Nothing without subscribers, and then the
        ' balance reply is ignored.
        If (Not (Me.RetornoSaldoItemPromocaoCompletedEvent) Is Nothing) Then
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
            RaiseEvent RetornoSaldoItemPromocaoCompleted(Me, New RetornoSaldoItemPromocaoCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End If
    End Sub
    
    '''<remarks/>
    <System.Web.Services.Protocols.SoapHeaderAttribute("AuthenticationValue"),  _
     System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/CarregaCertificadoDigital", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
    Public Function CarregaCertificadoDigital(ByVal CodEmpresa As Integer, ByVal DataUltima As Date) As String
        ' DataUltima goes to the service as a date-time value alongside the company code. It
        ' travels as an ordinary Date argument with no conversion here.
        Dim results() As Object = Me.Invoke("CarregaCertificadoDigital", New Object() {CodEmpresa, DataUltima})
        ' The certificate data is returned as the String in results(0), without further decoding
        ' on this side.
        Return CType(results(0),String)
    End Function
    
    '''<remarks/>
    Public Overloads Sub CarregaCertificadoDigitalAsync(ByVal CodEmpresa As Integer, ByVal DataUltima As Date)
        ' Uses the four-argument overload with no user state.
        Me.CarregaCertificadoDigitalAsync(CodEmpresa, DataUltima, Nothing)
    End Sub
    
    '''<remarks/>
    Public Overloads Sub CarregaCertificadoDigitalAsync(ByVal CodEmpresa As Integer, ByVal DataUltima As Date, ByVal userState As Object)
        If (Me.CarregaCertificadoDigitalOperationCompleted Is Nothing) Then
            ' Lazily binds OnCarregaCertificadoDigitalOperationCompleted, as every other operation
            ' in this class does.
            Me.CarregaCertificadoDigitalOperationCompleted = AddressOf Me.OnCarregaCertificadoDigitalOperationCompleted
        End If
        ' Sends CodEmpresa and DataUltima in the same order as the blocking
        ' CarregaCertificadoDigital.
        Me.InvokeAsync("CarregaCertificadoDigital", New Object() {CodEmpresa, DataUltima}, Me.CarregaCertificadoDigitalOperationCompleted, userState)
    End Sub
    
    Private Sub OnCarregaCertificadoDigitalOperationCompleted(ByVal arg As Object)
        ' CarregaCertificadoDigitalCompletedEvent is tested before any work is done for the reply.
        If (Not (Me.CarregaCertificadoDigitalCompletedEvent) Is Nothing) Then
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
            RaiseEvent CarregaCertificadoDigitalCompleted(Me, New CarregaCertificadoDigitalCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End If
    End Sub
    
    '''<remarks/>
    <System.Web.Services.Protocols.SoapHeaderAttribute("AuthenticationValue"),  _
     System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/CarregaEmpresa", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
    Public Function CarregaEmpresa(ByVal CodEmpresa As Integer, ByVal DataUltima As Date, ByVal certificadosDigitaisEmpresasConvertidos As Boolean) As System.Data.DataSet
        ' Three values are sent: the company code, the date and a Boolean flag, positionally
        ' matched to the parameters. The reply is deserialized into a DataSet.
        Dim results() As Object = Me.Invoke("CarregaEmpresa", New Object() {CodEmpresa, DataUltima, certificadosDigitaisEmpresasConvertidos})
        ' If the reply carries no dataset, results(0) is Nothing and CType returns Nothing.
        ' Callers should check for that before reading tables.
        Return CType(results(0),System.Data.DataSet)
    End Function
    
    '''<remarks/>
    Public Overloads Sub CarregaEmpresaAsync(ByVal CodEmpresa As Integer, ByVal DataUltima As Date, ByVal certificadosDigitaisEmpresasConvertidos As Boolean)
        ' Forwards all three request values and adds Nothing as the user state.
        Me.CarregaEmpresaAsync(CodEmpresa, DataUltima, certificadosDigitaisEmpresasConvertidos, Nothing)
    End Sub
    
    '''<remarks/>
    Public Overloads Sub CarregaEmpresaAsync(ByVal CodEmpresa As Integer, ByVal DataUltima As Date, ByVal certificadosDigitaisEmpresasConvertidos As Boolean, ByVal userState As Object)
        If (Me.CarregaEmpresaOperationCompleted Is Nothing) Then
            ' The cached delegate avoids allocating a new callback for each asynchronous company
            ' load.
            Me.CarregaEmpresaOperationCompleted = AddressOf Me.OnCarregaEmpresaOperationCompleted
        End If
        ' The three-element array must mirror the blocking CarregaEmpresa, flag last.
        Me.InvokeAsync("CarregaEmpresa", New Object() {CodEmpresa, DataUltima, certificadosDigitaisEmpresasConvertidos}, Me.CarregaEmpresaOperationCompleted, userState)
    End Sub
    
    Private Sub OnCarregaEmpresaOperationCompleted(ByVal arg As Object)
        ' The event is raised only when CarregaEmpresaCompletedEvent has a handler attached.
        If (Not (Me.CarregaEmpresaCompletedEvent) Is Nothing) Then
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
            RaiseEvent CarregaEmpresaCompleted(Me, New CarregaEmpresaCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End If
    End Sub
    
    '''<remarks/>
    <System.Web.Services.Protocols.SoapHeaderAttribute("AuthenticationValue"),  _
     System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/CarregaNaturezaOperacaoEmpresas", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
    Public Function CarregaNaturezaOperacaoEmpresas(ByVal CodEmpresa As Integer) As System.Data.DataSet
        ' The company code alone selects the data. The result is a DataSet, which is Nothing when
        ' the reply has none.
        Dim results() As Object = Me.Invoke("CarregaNaturezaOperacaoEmpresas", New Object() {CodEmpresa})
        Return CType(results(0),System.Data.DataSet)
    End Function
    
    '''<remarks/>
    Public Overloads Sub CarregaNaturezaOperacaoEmpresasAsync(ByVal CodEmpresa As Integer)
        ' Starts the load with no user state.
        Me.CarregaNaturezaOperacaoEmpresasAsync(CodEmpresa, Nothing)
    End Sub
    
    '''<remarks/>
    Public Overloads Sub CarregaNaturezaOperacaoEmpresasAsync(ByVal CodEmpresa As Integer, ByVal userState As Object)
        If (Me.CarregaNaturezaOperacaoEmpresasOperationCompleted Is Nothing) Then
            ' Created once, the delegate keeps routing replies to
            ' OnCarregaNaturezaOperacaoEmpresasOperationCompleted.
            Me.CarregaNaturezaOperacaoEmpresasOperationCompleted = AddressOf Me.OnCarregaNaturezaOperacaoEmpresasOperationCompleted
        End If
        ' The background request uses the same single-element array as the blocking version.
        Me.InvokeAsync("CarregaNaturezaOperacaoEmpresas", New Object() {CodEmpresa}, Me.CarregaNaturezaOperacaoEmpresasOperationCompleted, userState)
    End Sub
    
    Private Sub OnCarregaNaturezaOperacaoEmpresasOperationCompleted(ByVal arg As Object)
        ' No handler means the returned DataSet is discarded.
        If (Not (Me.CarregaNaturezaOperacaoEmpresasCompletedEvent) Is Nothing) Then
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
            RaiseEvent CarregaNaturezaOperacaoEmpresasCompleted(Me, New CarregaNaturezaOperacaoEmpresasCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End If
    End Sub
    
    '''<remarks/>
    <System.Web.Services.Protocols.SoapHeaderAttribute("AuthenticationValue"),  _
     System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/CarregaDispositivosPOSGerenciador", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
    Public Function CarregaDispositivosPOSGerenciador(ByVal codUsuarios As Integer) As System.Data.DataSet
        ' codUsuarios is the only request value. The matching devices come back as a DataSet in
        ' results(0).
        Dim results() As Object = Me.Invoke("CarregaDispositivosPOSGerenciador", New Object() {codUsuarios})
        Return CType(results(0),System.Data.DataSet)
    End Function
    
    '''<remarks/>
    Public Overloads Sub CarregaDispositivosPOSGerenciadorAsync(ByVal codUsuarios As Integer)
        ' Supplies Nothing as user state to the two-argument overload.
        Me.CarregaDispositivosPOSGerenciadorAsync(codUsuarios, Nothing)
    End Sub
    
    '''<remarks/>
    Public Overloads Sub CarregaDispositivosPOSGerenciadorAsync(ByVal codUsuarios As Integer, ByVal userState As Object)
        If (Me.CarregaDispositivosPOSGerenciadorOperationCompleted Is Nothing) Then
            ' Binds the completion callback on first use and keeps it for later calls.
            Me.CarregaDispositivosPOSGerenciadorOperationCompleted = AddressOf Me.OnCarregaDispositivosPOSGerenciadorOperationCompleted
        End If
        ' Returns immediately, and the device DataSet arrives later through
        ' CarregaDispositivosPOSGerenciadorCompleted.
        Me.InvokeAsync("CarregaDispositivosPOSGerenciador", New Object() {codUsuarios}, Me.CarregaDispositivosPOSGerenciadorOperationCompleted, userState)
    End Sub
    
    Private Sub OnCarregaDispositivosPOSGerenciadorOperationCompleted(ByVal arg As Object)
        ' CarregaDispositivosPOSGerenciadorCompletedEvent guards the cast and the event raise.
        If (Not (Me.CarregaDispositivosPOSGerenciadorCompletedEvent) Is Nothing) Then
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
            RaiseEvent CarregaDispositivosPOSGerenciadorCompleted(Me, New CarregaDispositivosPOSGerenciadorCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End If
    End Sub
    
    '''<remarks/>
    <System.Web.Services.Protocols.SoapHeaderAttribute("AuthenticationValue"),  _
     System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/CarregaConfiguradorGeral", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
    Public Function CarregaConfiguradorGeral() As System.Data.DataSet
        ' New Object(-1) {} declares an array whose upper bound is -1, which gives zero elements.
        ' Invoke therefore sends an empty request for this parameterless operation while still
        ' receiving an array.
        Dim results() As Object = Me.Invoke("CarregaConfiguradorGeral", New Object(-1) {})
        ' The whole configuration comes back as one DataSet at index 0.
        Return CType(results(0),System.Data.DataSet)
    End Function
    
    '''<remarks/>
    Public Overloads Sub CarregaConfiguradorGeralAsync()
        ' The only argument left to supply is the user state, and it is Nothing here.
        Me.CarregaConfiguradorGeralAsync(Nothing)
    End Sub
    
    '''<remarks/>
    Public Overloads Sub CarregaConfiguradorGeralAsync(ByVal userState As Object)
        If (Me.CarregaConfiguradorGeralOperationCompleted Is Nothing) Then
            ' Caches the callback the first time the configuration is requested asynchronously.
            Me.CarregaConfiguradorGeralOperationCompleted = AddressOf Me.OnCarregaConfiguradorGeralOperationCompleted
        End If
        ' Uses the same empty parameter array as the blocking call, so the request body carries no
        ' values.
        Me.InvokeAsync("CarregaConfiguradorGeral", New Object(-1) {}, Me.CarregaConfiguradorGeralOperationCompleted, userState)
    End Sub
    
    Private Sub OnCarregaConfiguradorGeralOperationCompleted(ByVal arg As Object)
        ' Without a handler on CarregaConfiguradorGeralCompleted, the configuration reply is
        ' dropped.
        If (Not (Me.CarregaConfiguradorGeralCompletedEvent) Is Nothing) Then
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
            RaiseEvent CarregaConfiguradorGeralCompleted(Me, New CarregaConfiguradorGeralCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End If
    End Sub
    
    '''<remarks/>
    <System.Web.Services.Protocols.SoapHeaderAttribute("AuthenticationValue"),  _
     System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/CarregaCidades", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
    Public Function CarregaCidades(ByVal DataUltima As Date) As System.Data.DataSet
        ' DataUltima is the only filter sent, and cities come back as a DataSet.
        Dim results() As Object = Me.Invoke("CarregaCidades", New Object() {DataUltima})
        Return CType(results(0),System.Data.DataSet)
    End Function
    
    '''<remarks/>
    Public Overloads Sub CarregaCidadesAsync(ByVal DataUltima As Date)
        ' Starts the city load with no user state.
        Me.CarregaCidadesAsync(DataUltima, Nothing)
    End Sub
    
    '''<remarks/>
    Public Overloads Sub CarregaCidadesAsync(ByVal DataUltima As Date, ByVal userState As Object)
        If (Me.CarregaCidadesOperationCompleted Is Nothing) Then
            ' The callback delegate is stored once and reused.
            Me.CarregaCidadesOperationCompleted = AddressOf Me.OnCarregaCidadesOperationCompleted
        End If
        ' The request runs in the background, and its outcome is raised as
        ' CarregaCidadesCompleted.
        Me.InvokeAsync("CarregaCidades", New Object() {DataUltima}, Me.CarregaCidadesOperationCompleted, userState)
    End Sub
    
    Private Sub OnCarregaCidadesOperationCompleted(ByVal arg As Object)
        ' CarregaCidadesCompletedEvent is Nothing until a handler is added, and then nothing is
        ' raised.
        If (Not (Me.CarregaCidadesCompletedEvent) Is Nothing) Then
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
            RaiseEvent CarregaCidadesCompleted(Me, New CarregaCidadesCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End If
    End Sub
    
    '''<remarks/>
    <System.Web.Services.Protocols.SoapHeaderAttribute("AuthenticationValue"),  _
     System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/CarregaUsuarios", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
    Public Function CarregaUsuarios(ByVal DataUltima As Date) As System.Data.DataSet
        ' Same shape as CarregaCidades: one date is sent and a DataSet is returned, which may be
        ' Nothing.
        Dim results() As Object = Me.Invoke("CarregaUsuarios", New Object() {DataUltima})
        Return CType(results(0),System.Data.DataSet)
    End Function
    
    '''<remarks/>
    Public Overloads Sub CarregaUsuariosAsync(ByVal DataUltima As Date)
        ' Forwards with Nothing as user state.
        Me.CarregaUsuariosAsync(DataUltima, Nothing)
    End Sub
    
    '''<remarks/>
    Public Overloads Sub CarregaUsuariosAsync(ByVal DataUltima As Date, ByVal userState As Object)
        If (Me.CarregaUsuariosOperationCompleted Is Nothing) Then
            ' Binds OnCarregaUsuariosOperationCompleted on the first asynchronous call only.
            Me.CarregaUsuariosOperationCompleted = AddressOf Me.OnCarregaUsuariosOperationCompleted
        End If
        ' The single-element date array matches the blocking CarregaUsuarios.
        Me.InvokeAsync("CarregaUsuarios", New Object() {DataUltima}, Me.CarregaUsuariosOperationCompleted, userState)
    End Sub
    
    Private Sub OnCarregaUsuariosOperationCompleted(ByVal arg As Object)
        ' The user DataSet is forwarded only when CarregaUsuariosCompletedEvent has a handler.
        If (Not (Me.CarregaUsuariosCompletedEvent) Is Nothing) Then
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
            RaiseEvent CarregaUsuariosCompleted(Me, New CarregaUsuariosCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End If
    End Sub
    
    '''<remarks/>
    <System.Web.Services.Protocols.SoapHeaderAttribute("AuthenticationValue"),  _
     System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/CarregaUsuariosGrupos", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
    Public Function CarregaUsuariosGrupos(ByVal DataUltima As Date) As System.Data.DataSet
        ' One date is sent, and the groups come back as a DataSet converted from results(0).
        Dim results() As Object = Me.Invoke("CarregaUsuariosGrupos", New Object() {DataUltima})
        Return CType(results(0),System.Data.DataSet)
    End Function
    
    '''<remarks/>
    Public Overloads Sub CarregaUsuariosGruposAsync(ByVal DataUltima As Date)
        ' Supplies Nothing as user state to the two-argument overload.
        Me.CarregaUsuariosGruposAsync(DataUltima, Nothing)
    End Sub
    
    '''<remarks/>
    Public Overloads Sub CarregaUsuariosGruposAsync(ByVal DataUltima As Date, ByVal userState As Object)
        If (Me.CarregaUsuariosGruposOperationCompleted Is Nothing) Then
            ' Stores the completion delegate on first use, so later calls share it.
            Me.CarregaUsuariosGruposOperationCompleted = AddressOf Me.OnCarregaUsuariosGruposOperationCompleted
        End If
        ' Starts the request in the background and passes the stored delegate and userState, which
        ' InvokeAsync hands back when the reply arrives.
        Me.InvokeAsync("CarregaUsuariosGrupos", New Object() {DataUltima}, Me.CarregaUsuariosGruposOperationCompleted, userState)
    End Sub
    
End Class

End Namespace
