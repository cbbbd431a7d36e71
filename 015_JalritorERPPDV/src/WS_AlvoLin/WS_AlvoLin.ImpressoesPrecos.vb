' Calls a remote SOAP service to get printable documents as raw bytes and to look up sale-related
' values such as prices, document numbers, a layout code, active promotions and a sale check. Each
' operation has a blocking function that hands its arguments to the base proxy's Invoke and casts
' the first result. Each also has two Async overloads: a short one that supplies a Nothing user
' state, and a full one that lazily creates a completion delegate and starts InvokeAsync. The
' completion handlers turn the framework's InvokeCompletedEventArgs into an operation-specific
' event, raised only when something has subscribed. Every call sends whatever the
' AuthenticationValue member holds at call time as a SOAP header.
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace WS_AlvoLin

    Partial Public Class WS_AlvoLin
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol

        ''' <summary>
        ''' The SoapHeader attribute makes the framework serialize the instance member named
        ''' AuthenticationValue into this request's header, so renaming that member without changing
        ''' the string breaks every call in the class. With the document/literal wrapped binding,
        ''' the parameters go inside one element named for the operation, and the child elements are
        ''' named after the VB parameters, so renaming a parameter changes the wire format. The
        ''' base64Binary return type carries the bytes as base64 text and hands them back decoded as
        ''' a Byte array.
        ''' </summary>
        <System.Web.Services.Protocols.SoapHeaderAttribute("AuthenticationValue"), _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/ImprimirFechamentoCaixa", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)> _
        Public Function ImprimirFechamentoCaixa(ByVal CodFinanceiroBancosCaixaFechamento As Integer, ByVal TipoRelatorioPdv As Integer, ByVal CodEmpresaLogo As Integer) As <System.Xml.Serialization.XmlElementAttribute(DataType:="base64Binary")> Byte()
            ' Invoke finds the operation by this exact name on the proxy's type and matches the
            ' array to the method's parameters by position, so the array order must stay identical
            ' to the signature. It blocks until the response arrives and throws on a SOAP fault or
            ' a transport error.
            Dim results() As Object = Me.Invoke("ImprimirFechamentoCaixa", New Object() {CodFinanceiroBancosCaixaFechamento, TipoRelatorioPdv, CodEmpresaLogo})
            ' Index 0 holds the return value, and any ByRef values would follow it; this operation
            ' has none. If the response element is nil, the cast gives Nothing rather than an
            ' empty array.
            Return CType(results(0), Byte())
        End Function

        ''' <summary>
        ''' Passes Nothing as the user state, so the completed event cannot tell this call apart
        ''' from other pending calls by UserState.
        ''' </summary>
        Public Overloads Sub ImprimirFechamentoCaixaAsync(ByVal CodFinanceiroBancosCaixaFechamento As Integer, ByVal TipoRelatorioPdv As Integer, ByVal CodEmpresaLogo As Integer)
            Me.ImprimirFechamentoCaixaAsync(CodFinanceiroBancosCaixaFechamento, TipoRelatorioPdv, CodEmpresaLogo, Nothing)
        End Sub

        Public Overloads Sub ImprimirFechamentoCaixaAsync(ByVal CodFinanceiroBancosCaixaFechamento As Integer, ByVal TipoRelatorioPdv As Integer, ByVal CodEmpresaLogo As Integer, ByVal userState As Object)
            ' The delegate is built on the first async call and kept in the field, so later calls
            ' on the same instance reuse it instead of creating a new callback each time.
            If (Me.ImprimirFechamentoCaixaOperationCompleted Is Nothing) Then
                Me.ImprimirFechamentoCaixaOperationCompleted = AddressOf Me.OnImprimirFechamentoCaixaOperationCompleted
            End If
            ' InvokeAsync returns at once and runs the request in the background. The callback is
            ' posted through the synchronization context that was current when this method ran, so
            ' a call started on a UI thread completes on that thread. userState comes back
            ' unchanged in the event arguments and is the key that CancelAsync uses.
            Me.InvokeAsync("ImprimirFechamentoCaixa", New Object() {CodFinanceiroBancosCaixaFechamento, TipoRelatorioPdv, CodEmpresaLogo}, Me.ImprimirFechamentoCaixaOperationCompleted, userState)
        End Sub

        Private Sub OnImprimirFechamentoCaixaOperationCompleted(ByVal arg As Object)
            ' ImprimirFechamentoCaixaCompletedEvent is the hidden backing delegate VB creates for
            ' the event. When it is Nothing, no event arguments are built, and the call's result
            ' and any error are dropped without notice.
            If (Not (Me.ImprimirFechamentoCaixaCompletedEvent) Is Nothing) Then
                ' The framework passes the raw Results array, the Error (Nothing on success), the
                ' Cancelled flag and the caller's UserState in this object.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg, System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Me is passed as sender, so one handler shared by several proxy instances can
                ' tell which instance finished.
                RaiseEvent ImprimirFechamentoCaixaCompleted(Me, New ImprimirFechamentoCaixaCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        ''' <summary>
        ''' This operation uses the same header and binding rules as the cash-closing report call.
        ''' It takes a note code and a ModoImpressao value instead of three integers.
        ''' </summary>
        <System.Web.Services.Protocols.SoapHeaderAttribute("AuthenticationValue"), _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/ImprimirComprovanteValePresente", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)> _
        Public Function ImprimirComprovanteValePresente(ByVal CodNotas As Integer, ByVal ModoImpressao As ModoImpressao) As <System.Xml.Serialization.XmlElementAttribute(DataType:="base64Binary")> Byte()
            ' The element names on the wire come from CodNotas and ModoImpressao with capital
            ' first letters, while the sibling print calls use codNotas and modoImpressao. XML
            ' names are case-sensitive, so the two spellings are not interchangeable.
            Dim results() As Object = Me.Invoke("ImprimirComprovanteValePresente", New Object() {CodNotas, ModoImpressao})
            Return CType(results(0), Byte())
        End Function

        Public Overloads Sub ImprimirComprovanteValePresenteAsync(ByVal CodNotas As Integer, ByVal ModoImpressao As ModoImpressao)
            ' Forwards with a Nothing user state, the same as the other short overloads.
            Me.ImprimirComprovanteValePresenteAsync(CodNotas, ModoImpressao, Nothing)
        End Sub

        Public Overloads Sub ImprimirComprovanteValePresenteAsync(ByVal CodNotas As Integer, ByVal ModoImpressao As ModoImpressao, ByVal userState As Object)
            ' The delegate field is created once per instance, on the first async call.
            If (Me.ImprimirComprovanteValePresenteOperationCompleted Is Nothing) Then
                Me.ImprimirComprovanteValePresenteOperationCompleted = AddressOf Me.OnImprimirComprovanteValePresenteOperationCompleted
            End If
            ' The argument array must list CodNotas then ModoImpressao, the same order as the
            ' synchronous call, because the framework matches values by position.
            Me.InvokeAsync("ImprimirComprovanteValePresente", New Object() {CodNotas, ModoImpressao}, Me.ImprimirComprovanteValePresenteOperationCompleted, userState)
        End Sub

        Private Sub OnImprimirComprovanteValePresenteOperationCompleted(ByVal arg As Object)
            ' Without a subscriber to ImprimirComprovanteValePresenteCompleted, the completed
            ' result is ignored.
            If (Not (Me.ImprimirComprovanteValePresenteCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg, System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The Results array is forwarded to the typed event arguments without conversion.
                RaiseEvent ImprimirComprovanteValePresenteCompleted(Me, New ImprimirComprovanteValePresenteCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        ''' <summary>
        ''' This operation has the same shape and parameter spellings as the exchange-ticket and
        ''' check-listing calls: a lower-case note code and print mode, returning document bytes.
        ''' </summary>
        <System.Web.Services.Protocols.SoapHeaderAttribute("AuthenticationValue"), _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/ImprimirReciboRetirada", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)> _
        Public Function ImprimirReciboRetirada(ByVal codNotas As Integer, ByVal modoImpressao As ModoImpressao) As <System.Xml.Serialization.XmlElementAttribute(DataType:="base64Binary")> Byte()
            ' codNotas and modoImpressao become the request's element names exactly as spelled
            ' here.
            Dim results() As Object = Me.Invoke("ImprimirReciboRetirada", New Object() {codNotas, modoImpressao})
            ' results(0) is the only value returned; a nil element becomes Nothing.
            Return CType(results(0), Byte())
        End Function

        Public Overloads Sub ImprimirReciboRetiradaAsync(ByVal codNotas As Integer, ByVal modoImpressao As ModoImpressao)
            ' Short overload with a Nothing user state.
            Me.ImprimirReciboRetiradaAsync(codNotas, modoImpressao, Nothing)
        End Sub

        Public Overloads Sub ImprimirReciboRetiradaAsync(ByVal codNotas As Integer, ByVal modoImpressao As ModoImpressao, ByVal userState As Object)
            ' Lazy, one-time creation of the completion delegate for this operation.
            If (Me.ImprimirReciboRetiradaOperationCompleted Is Nothing) Then
                Me.ImprimirReciboRetiradaOperationCompleted = AddressOf Me.OnImprimirReciboRetiradaOperationCompleted
            End If
            ' The operation name here must match the one in the synchronous call, because both are
            ' resolved to the same method description.
            Me.InvokeAsync("ImprimirReciboRetirada", New Object() {codNotas, modoImpressao}, Me.ImprimirReciboRetiradaOperationCompleted, userState)
        End Sub

        Private Sub OnImprimirReciboRetiradaOperationCompleted(ByVal arg As Object)
            ' The event is raised only when at least one handler is attached.
            If (Not (Me.ImprimirReciboRetiradaCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg, System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Error and Cancelled are forwarded as received, so handlers must check them
                ' before using the result.
                RaiseEvent ImprimirReciboRetiradaCompleted(Me, New ImprimirReciboRetiradaCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        ''' <summary>
        ''' This operation has the same request shape as the withdrawal receipt call, under a
        ''' different operation name.
        ''' </summary>
        <System.Web.Services.Protocols.SoapHeaderAttribute("AuthenticationValue"), _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/ImprimirTicketTroca", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)> _
        Public Function ImprimirTicketTroca(ByVal codNotas As Integer, ByVal modoImpressao As ModoImpressao) As <System.Xml.Serialization.XmlElementAttribute(DataType:="base64Binary")> Byte()
            ' The two values are sent positionally as codNotas and modoImpressao.
            Dim results() As Object = Me.Invoke("ImprimirTicketTroca", New Object() {codNotas, modoImpressao})
            ' The decoded bytes are returned as they are, with no check of their content here.
            Return CType(results(0), Byte())
        End Function

        Public Overloads Sub ImprimirTicketTrocaAsync(ByVal codNotas As Integer, ByVal modoImpressao As ModoImpressao)
            ' Short overload; it passes Nothing as userState.
            Me.ImprimirTicketTrocaAsync(codNotas, modoImpressao, Nothing)
        End Sub

        Public Overloads Sub ImprimirTicketTrocaAsync(ByVal codNotas As Integer, ByVal modoImpressao As ModoImpressao, ByVal userState As Object)
            ' The delegate is created once and reused for each later call on this instance.
            If (Me.ImprimirTicketTrocaOperationCompleted Is Nothing) Then
                Me.ImprimirTicketTrocaOperationCompleted = AddressOf Me.OnImprimirTicketTrocaOperationCompleted
            End If
            ' The request starts in the background; completion comes through
            ' OnImprimirTicketTrocaOperationCompleted.
            Me.InvokeAsync("ImprimirTicketTroca", New Object() {codNotas, modoImpressao}, Me.ImprimirTicketTrocaOperationCompleted, userState)
        End Sub

        Private Sub OnImprimirTicketTrocaOperationCompleted(ByVal arg As Object)
            ' With no handler on ImprimirTicketTrocaCompleted, nothing is reported back.
            If (Not (Me.ImprimirTicketTrocaCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg, System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The raw framework values are wrapped into ImprimirTicketTrocaCompletedEventArgs
                ' for subscribers.
                RaiseEvent ImprimirTicketTrocaCompleted(Me, New ImprimirTicketTrocaCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        ''' <summary>
        ''' Unlike the other print calls, this one takes two Boolean flags instead of a print mode.
        ''' Both are serialized as xsd:boolean values.
        ''' </summary>
        <System.Web.Services.Protocols.SoapHeaderAttribute("AuthenticationValue"), _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/ImprimirNFe", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)> _
        Public Function ImprimirNFe(ByVal codNotas As Integer, ByVal AbrePDF As Boolean, ByVal SomenteEnviar As Boolean) As <System.Xml.Serialization.XmlElementAttribute(DataType:="base64Binary")> Byte()
            ' The order codNotas, AbrePDF, SomenteEnviar must match the signature. Swapping the
            ' two Booleans would still compile but send the flags reversed.
            Dim results() As Object = Me.Invoke("ImprimirNFe", New Object() {codNotas, AbrePDF, SomenteEnviar})
            ' Returns the decoded byte array from index 0 of the results.
            Return CType(results(0), Byte())
        End Function

        Public Overloads Sub ImprimirNFeAsync(ByVal codNotas As Integer, ByVal AbrePDF As Boolean, ByVal SomenteEnviar As Boolean)
            ' Forwards all three arguments with a Nothing user state.
            Me.ImprimirNFeAsync(codNotas, AbrePDF, SomenteEnviar, Nothing)
        End Sub

        Public Overloads Sub ImprimirNFeAsync(ByVal codNotas As Integer, ByVal AbrePDF As Boolean, ByVal SomenteEnviar As Boolean, ByVal userState As Object)
            ' The completion delegate is created on first use.
            If (Me.ImprimirNFeOperationCompleted Is Nothing) Then
                Me.ImprimirNFeOperationCompleted = AddressOf Me.OnImprimirNFeOperationCompleted
            End If
            ' The same three values as the synchronous call, in the same order, plus the callback
            ' and the caller's state.
            Me.InvokeAsync("ImprimirNFe", New Object() {codNotas, AbrePDF, SomenteEnviar}, Me.ImprimirNFeOperationCompleted, userState)
        End Sub

        Private Sub OnImprimirNFeOperationCompleted(ByVal arg As Object)
            ' The check on the backing delegate skips all work when no handler is attached.
            If (Not (Me.ImprimirNFeCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg, System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Raises ImprimirNFeCompleted with the results, error, cancel flag and state the
                ' framework supplied.
                RaiseEvent ImprimirNFeCompleted(Me, New ImprimirNFeCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        ''' <summary>
        ''' This operation has the same request shape as the receipt and ticket calls, returning the
        ''' listing's bytes.
        ''' </summary>
        <System.Web.Services.Protocols.SoapHeaderAttribute("AuthenticationValue"), _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/ImprimirListagemConferencia", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)> _
        Public Function ImprimirListagemConferencia(ByVal codNotas As Integer, ByVal modoImpressao As ModoImpressao) As <System.Xml.Serialization.XmlElementAttribute(DataType:="base64Binary")> Byte()
            ' codNotas and modoImpressao are sent in signature order.
            Dim results() As Object = Me.Invoke("ImprimirListagemConferencia", New Object() {codNotas, modoImpressao})
            Return CType(results(0), Byte())
        End Function

        Public Overloads Sub ImprimirListagemConferenciaAsync(ByVal codNotas As Integer, ByVal modoImpressao As ModoImpressao)
            ' Short overload with no user state.
            Me.ImprimirListagemConferenciaAsync(codNotas, modoImpressao, Nothing)
        End Sub

        Public Overloads Sub ImprimirListagemConferenciaAsync(ByVal codNotas As Integer, ByVal modoImpressao As ModoImpressao, ByVal userState As Object)
            ' One-time creation of the callback delegate.
            If (Me.ImprimirListagemConferenciaOperationCompleted Is Nothing) Then
                Me.ImprimirListagemConferenciaOperationCompleted = AddressOf Me.OnImprimirListagemConferenciaOperationCompleted
            End If
            ' InvokeAsync is keyed by userState, which is returned to the handler unchanged.
            Me.InvokeAsync("ImprimirListagemConferencia", New Object() {codNotas, modoImpressao}, Me.ImprimirListagemConferenciaOperationCompleted, userState)
        End Sub

        Private Sub OnImprimirListagemConferenciaOperationCompleted(ByVal arg As Object)
            ' The result is discarded when no one has subscribed to
            ' ImprimirListagemConferenciaCompleted.
            If (Not (Me.ImprimirListagemConferenciaCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg, System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' All four completion values are forwarded to the typed event arguments.
                RaiseEvent ImprimirListagemConferenciaCompleted(Me, New ImprimirListagemConferenciaCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        ''' <summary>
        ''' This operation takes no parameters, so the wrapped request element carries only the
        ''' operation name and the authentication header.
        ''' </summary>
        <System.Web.Services.Protocols.SoapHeaderAttribute("AuthenticationValue"), _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/RetornaLayoutPreVenda", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)> _
        Public Function RetornaLayoutPreVenda() As Integer
            ' New Object(-1) {} is an empty array: VB declares arrays by upper bound, and -1 gives
            ' zero elements, matching the empty parameter list.
            Dim results() As Object = Me.Invoke("RetornaLayoutPreVenda", New Object(-1) {})
            ' The boxed response value at index 0 is converted to Integer; its meaning is set by
            ' the server.
            Return CType(results(0), Integer)
        End Function

        Public Overloads Sub RetornaLayoutPreVendaAsync()
            ' Passes Nothing as userState to the full overload.
            Me.RetornaLayoutPreVendaAsync(Nothing)
        End Sub

        Public Overloads Sub RetornaLayoutPreVendaAsync(ByVal userState As Object)
            ' The delegate is created on the first asynchronous request and then kept.
            If (Me.RetornaLayoutPreVendaOperationCompleted Is Nothing) Then
                Me.RetornaLayoutPreVendaOperationCompleted = AddressOf Me.OnRetornaLayoutPreVendaOperationCompleted
            End If
            ' The empty argument array is used again because the asynchronous call must send the
            ' same parameter list as the synchronous one.
            Me.InvokeAsync("RetornaLayoutPreVenda", New Object(-1) {}, Me.RetornaLayoutPreVendaOperationCompleted, userState)
        End Sub

        Private Sub OnRetornaLayoutPreVendaOperationCompleted(ByVal arg As Object)
            ' Skips raising when RetornaLayoutPreVendaCompleted has no handler.
            If (Not (Me.RetornaLayoutPreVendaCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg, System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The framework's completion data is wrapped for subscribers.
                RaiseEvent RetornaLayoutPreVendaCompleted(Me, New RetornaLayoutPreVendaCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        ''' <summary>
        ''' Returns a DataSet, so the response contains the data set's schema along with its rows,
        ''' and the tables and columns are whatever the server builds.
        ''' </summary>
        <System.Web.Services.Protocols.SoapHeaderAttribute("AuthenticationValue"), _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/RetornaPromocoesAtivas", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)> _
        Public Function RetornaPromocoesAtivas(ByVal CodEmpresas As Integer, ByVal Produto As String) As System.Data.DataSet
            ' The company code and the product string are sent in this order.
            Dim results() As Object = Me.Invoke("RetornaPromocoesAtivas", New Object() {CodEmpresas, Produto})
            ' The deserialized DataSet is cast from the object at index 0.
            Return CType(results(0), System.Data.DataSet)
        End Function

        Public Overloads Sub RetornaPromocoesAtivasAsync(ByVal CodEmpresas As Integer, ByVal Produto As String)
            ' Short overload; it supplies Nothing for userState.
            Me.RetornaPromocoesAtivasAsync(CodEmpresas, Produto, Nothing)
        End Sub

        Public Overloads Sub RetornaPromocoesAtivasAsync(ByVal CodEmpresas As Integer, ByVal Produto As String, ByVal userState As Object)
            ' The callback delegate is built once per instance.
            If (Me.RetornaPromocoesAtivasOperationCompleted Is Nothing) Then
                Me.RetornaPromocoesAtivasOperationCompleted = AddressOf Me.OnRetornaPromocoesAtivasOperationCompleted
            End If
            ' CodEmpresas and Produto are passed in the same order as the blocking call.
            Me.InvokeAsync("RetornaPromocoesAtivas", New Object() {CodEmpresas, Produto}, Me.RetornaPromocoesAtivasOperationCompleted, userState)
        End Sub

        Private Sub OnRetornaPromocoesAtivasOperationCompleted(ByVal arg As Object)
            ' Nothing is raised if no handler is attached.
            If (Not (Me.RetornaPromocoesAtivasCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg, System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The Results array, which holds the DataSet, is passed through to the event
                ' arguments.
                RaiseEvent RetornaPromocoesAtivasCompleted(Me, New RetornaPromocoesAtivasCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        ''' <summary>
        ''' This operation takes a company code and a series string and returns an Integer.
        ''' </summary>
        <System.Web.Services.Protocols.SoapHeaderAttribute("AuthenticationValue"), _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/RetornaNumeroDocumento", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)> _
        Public Function RetornaNumeroDocumento(ByVal codEmpresas As Integer, ByVal serie As String) As Integer
            ' The two arguments are sent positionally as codEmpresas and serie.
            Dim results() As Object = Me.Invoke("RetornaNumeroDocumento", New Object() {codEmpresas, serie})
            ' The boxed integer at index 0 is converted and returned.
            Return CType(results(0), Integer)
        End Function

        Public Overloads Sub RetornaNumeroDocumentoAsync(ByVal codEmpresas As Integer, ByVal serie As String)
            ' Short overload with a Nothing user state.
            Me.RetornaNumeroDocumentoAsync(codEmpresas, serie, Nothing)
        End Sub

        Public Overloads Sub RetornaNumeroDocumentoAsync(ByVal codEmpresas As Integer, ByVal serie As String, ByVal userState As Object)
            ' The completion delegate is created lazily.
            If (Me.RetornaNumeroDocumentoOperationCompleted Is Nothing) Then
                Me.RetornaNumeroDocumentoOperationCompleted = AddressOf Me.OnRetornaNumeroDocumentoOperationCompleted
            End If
            ' Starts the background request; the result arrives through
            ' OnRetornaNumeroDocumentoOperationCompleted.
            Me.InvokeAsync("RetornaNumeroDocumento", New Object() {codEmpresas, serie}, Me.RetornaNumeroDocumentoOperationCompleted, userState)
        End Sub

        Private Sub OnRetornaNumeroDocumentoOperationCompleted(ByVal arg As Object)
            ' The handler does nothing when RetornaNumeroDocumentoCompleted has no subscribers.
            If (Not (Me.RetornaNumeroDocumentoCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg, System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The four completion values are forwarded unchanged.
                RaiseEvent RetornaNumeroDocumentoCompleted(Me, New RetornaNumeroDocumentoCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        ''' <summary>
        ''' Returns a Decimal, which travels as xsd:decimal, so a price keeps its exact decimal
        ''' digits without binary floating-point rounding.
        ''' </summary>
        <System.Web.Services.Protocols.SoapHeaderAttribute("AuthenticationValue"), _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/RetornaPrecoTabela", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)> _
        Public Function RetornaPrecoTabela(ByVal CodProdutosPrecosTipos As Integer, ByVal CodProdutos As Integer, ByVal CodEmpresas As Integer) As Decimal
            ' All three arguments are Integers, so swapping the price type, product or company
            ' code still compiles but queries the wrong row. Keep the order
            ' CodProdutosPrecosTipos, CodProdutos, CodEmpresas.
            Dim results() As Object = Me.Invoke("RetornaPrecoTabela", New Object() {CodProdutosPrecosTipos, CodProdutos, CodEmpresas})
            ' The boxed Decimal at index 0 is converted to the return type.
            Return CType(results(0), Decimal)
        End Function

        Public Overloads Sub RetornaPrecoTabelaAsync(ByVal CodProdutosPrecosTipos As Integer, ByVal CodProdutos As Integer, ByVal CodEmpresas As Integer)
            ' Forwards the three codes with a Nothing user state.
            Me.RetornaPrecoTabelaAsync(CodProdutosPrecosTipos, CodProdutos, CodEmpresas, Nothing)
        End Sub

        Public Overloads Sub RetornaPrecoTabelaAsync(ByVal CodProdutosPrecosTipos As Integer, ByVal CodProdutos As Integer, ByVal CodEmpresas As Integer, ByVal userState As Object)
            ' One-time delegate creation for this operation.
            If (Me.RetornaPrecoTabelaOperationCompleted Is Nothing) Then
                Me.RetornaPrecoTabelaOperationCompleted = AddressOf Me.OnRetornaPrecoTabelaOperationCompleted
            End If
            ' The argument array mirrors the synchronous call's order.
            Me.InvokeAsync("RetornaPrecoTabela", New Object() {CodProdutosPrecosTipos, CodProdutos, CodEmpresas}, Me.RetornaPrecoTabelaOperationCompleted, userState)
        End Sub

        Private Sub OnRetornaPrecoTabelaOperationCompleted(ByVal arg As Object)
            ' The result is ignored when no handler is attached.
            If (Not (Me.RetornaPrecoTabelaCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg, System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Subscribers receive the raw Results together with the error, cancel flag and
                ' state.
                RaiseEvent RetornaPrecoTabelaCompleted(Me, New RetornaPrecoTabelaCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        ''' <summary>
        ''' This operation takes 27 parameters and returns a String, so whatever the check concludes
        ''' comes back as text rather than as a Boolean.
        ''' </summary>
        <System.Web.Services.Protocols.SoapHeaderAttribute("AuthenticationValue"), _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/TestaVendaProduto", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)> _
        Public Function TestaVendaProduto(ByVal CodProdutos As Integer, ByVal Quantidade As Decimal, ByVal ValorUnitario As Decimal, ByVal CodNaturezaOperacao As Integer, ByVal CodEmpresas As Integer, ByVal CodTabelaPrecoMinimo As Integer, ByVal ControlarSerieProduto As Boolean, ByVal ValidaPrecoMinimo As Boolean, ByVal ValidaEstoque As Boolean, ByVal ValidaEstoqueDisponivel As Boolean, ByVal CodClientes As Integer, ByVal Lote As String, ByVal PreVenda As Boolean, ByVal CodTabelaPreco As Integer, ByVal PrazoMedio As Integer, ByVal CodPreVendaEX As String, ByVal CodPedidosItensEX As String, ByVal CodOrdensServicosNewEX As String, ByVal ControlarGrade As Boolean, ByVal DataVencimento As String, ByVal DataVencimentoPrazoMaximo As String, ByVal PermiteVendaValorZero As Boolean, ByVal PermiteVendaQuantidadeZero As Boolean, ByVal ValorUnitarioOriginal As Decimal, ByVal CodRegrasPromocoes As Integer, ByVal descontoUnitarioSenhaLiberacao As Decimal, ByVal codProdutosKitPai As Integer) As String
            ' The 27 values must stay in the exact signature order. Several neighbours share a
            ' type, such as the four Booleans after CodTabelaPrecoMinimo and the three String
            ' codes after PrazoMedio, so a misplaced entry compiles and sends wrong data.
            Dim results() As Object = Me.Invoke("TestaVendaProduto", New Object() {CodProdutos, Quantidade, ValorUnitario, CodNaturezaOperacao, CodEmpresas, CodTabelaPrecoMinimo, ControlarSerieProduto, ValidaPrecoMinimo, ValidaEstoque, ValidaEstoqueDisponivel, CodClientes, Lote, PreVenda, CodTabelaPreco, PrazoMedio, CodPreVendaEX, CodPedidosItensEX, CodOrdensServicosNewEX, ControlarGrade, DataVencimento, DataVencimentoPrazoMaximo, PermiteVendaValorZero, PermiteVendaQuantidadeZero, ValorUnitarioOriginal, CodRegrasPromocoes, descontoUnitarioSenhaLiberacao, codProdutosKitPai})
            ' The String at index 0 is returned as received, with no interpretation here.
            Return CType(results(0), String)
        End Function

        Public Overloads Sub TestaVendaProdutoAsync(ByVal CodProdutos As Integer, ByVal Quantidade As Decimal, ByVal ValorUnitario As Decimal, ByVal CodNaturezaOperacao As Integer, ByVal CodEmpresas As Integer, ByVal CodTabelaPrecoMinimo As Integer, ByVal ControlarSerieProduto As Boolean, ByVal ValidaPrecoMinimo As Boolean, ByVal ValidaEstoque As Boolean, ByVal ValidaEstoqueDisponivel As Boolean, ByVal CodClientes As Integer, ByVal Lote As String, ByVal PreVenda As Boolean, ByVal CodTabelaPreco As Integer, ByVal PrazoMedio As Integer, ByVal CodPreVendaEX As String, ByVal CodPedidosItensEX As String, ByVal CodOrdensServicosNewEX As String, ByVal ControlarGrade As Boolean, ByVal DataVencimento As String, ByVal DataVencimentoPrazoMaximo As String, ByVal PermiteVendaValorZero As Boolean, ByVal PermiteVendaQuantidadeZero As Boolean, ByVal ValorUnitarioOriginal As Decimal, ByVal CodRegrasPromocoes As Integer, ByVal descontoUnitarioSenhaLiberacao As Decimal, ByVal codProdutosKitPai As Integer)
            ' Forwards all 27 arguments plus Nothing as user state. A parameter added to the
            ' synchronous signature must also be added here, in the full overload and in both
            ' object arrays, at the same position.
            Me.TestaVendaProdutoAsync(CodProdutos, Quantidade, ValorUnitario, CodNaturezaOperacao, CodEmpresas, CodTabelaPrecoMinimo, ControlarSerieProduto, ValidaPrecoMinimo, ValidaEstoque, ValidaEstoqueDisponivel, CodClientes, Lote, PreVenda, CodTabelaPreco, PrazoMedio, CodPreVendaEX, CodPedidosItensEX, CodOrdensServicosNewEX, ControlarGrade, DataVencimento, DataVencimentoPrazoMaximo, PermiteVendaValorZero, PermiteVendaQuantidadeZero, ValorUnitarioOriginal, CodRegrasPromocoes, descontoUnitarioSenhaLiberacao, codProdutosKitPai, Nothing)
        End Sub

        Public Overloads Sub TestaVendaProdutoAsync(ByVal CodProdutos As Integer, ByVal Quantidade As Decimal, ByVal ValorUnitario As Decimal, ByVal CodNaturezaOperacao As Integer, ByVal CodEmpresas As Integer, ByVal CodTabelaPrecoMinimo As Integer, ByVal ControlarSerieProduto As Boolean, ByVal ValidaPrecoMinimo As Boolean, ByVal ValidaEstoque As Boolean, ByVal ValidaEstoqueDisponivel As Boolean, ByVal CodClientes As Integer, ByVal Lote As String, ByVal PreVenda As Boolean, ByVal CodTabelaPreco As Integer, ByVal PrazoMedio As Integer, ByVal CodPreVendaEX As String, ByVal CodPedidosItensEX As String, ByVal CodOrdensServicosNewEX As String, ByVal ControlarGrade As Boolean, ByVal DataVencimento As String, ByVal DataVencimentoPrazoMaximo As String, ByVal PermiteVendaValorZero As Boolean, ByVal PermiteVendaQuantidadeZero As Boolean, ByVal ValorUnitarioOriginal As Decimal, ByVal CodRegrasPromocoes As Integer, ByVal descontoUnitarioSenhaLiberacao As Decimal, ByVal codProdutosKitPai As Integer, ByVal userState As Object)
            ' The completion delegate is created on the first asynchronous check and reused
            ' afterwards.
            If (Me.TestaVendaProdutoOperationCompleted Is Nothing) Then
                Me.TestaVendaProdutoOperationCompleted = AddressOf Me.OnTestaVendaProdutoOperationCompleted
            End If
            ' Uses the same 27-value array as the blocking call, followed by the callback and
            ' userState.
            Me.InvokeAsync("TestaVendaProduto", New Object() {CodProdutos, Quantidade, ValorUnitario, CodNaturezaOperacao, CodEmpresas, CodTabelaPrecoMinimo, ControlarSerieProduto, ValidaPrecoMinimo, ValidaEstoque, ValidaEstoqueDisponivel, CodClientes, Lote, PreVenda, CodTabelaPreco, PrazoMedio, CodPreVendaEX, CodPedidosItensEX, CodOrdensServicosNewEX, ControlarGrade, DataVencimento, DataVencimentoPrazoMaximo, PermiteVendaValorZero, PermiteVendaQuantidadeZero, ValorUnitarioOriginal, CodRegrasPromocoes, descontoUnitarioSenhaLiberacao, codProdutosKitPai}, Me.TestaVendaProdutoOperationCompleted, userState)
        End Sub

        Private Sub OnTestaVendaProdutoOperationCompleted(ByVal arg As Object)
            ' No event is raised, and the returned text is lost, when TestaVendaProdutoCompleted
            ' has no handler.
            If (Not (Me.TestaVendaProdutoCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg, System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The framework's completion data is wrapped in
                ' TestaVendaProdutoCompletedEventArgs.
                RaiseEvent TestaVendaProdutoCompleted(Me, New TestaVendaProdutoCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        ''' <summary>
        ''' This operation takes seven Integer codes and returns a Decimal price.
        ''' </summary>
        <System.Web.Services.Protocols.SoapHeaderAttribute("AuthenticationValue"), _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/PegaPrecoMinimoProduto", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)> _
        Public Function PegaPrecoMinimoProduto(ByVal codProdutos As Integer, ByVal codNaturezaOperacao As Integer, ByVal codEmpresas As Integer, ByVal codTabelaPrecoMinimo As Integer, ByVal codClientes As Integer, ByVal codTabelaPrecoVenda As Integer, ByVal codProdutosKitPai As Integer) As Decimal
            ' Every argument is an Integer, so order is the only guard against mixing up
            ' codTabelaPrecoMinimo and codTabelaPrecoVenda or the client and kit-parent codes.
            Dim results() As Object = Me.Invoke("PegaPrecoMinimoProduto", New Object() {codProdutos, codNaturezaOperacao, codEmpresas, codTabelaPrecoMinimo, codClientes, codTabelaPrecoVenda, codProdutosKitPai})
            ' The Decimal at index 0 is converted and returned.
            Return CType(results(0), Decimal)
        End Function

        Public Overloads Sub PegaPrecoMinimoProdutoAsync(ByVal codProdutos As Integer, ByVal codNaturezaOperacao As Integer, ByVal codEmpresas As Integer, ByVal codTabelaPrecoMinimo As Integer, ByVal codClientes As Integer, ByVal codTabelaPrecoVenda As Integer, ByVal codProdutosKitPai As Integer)
            ' Passes Nothing as userState after the seven codes.
            Me.PegaPrecoMinimoProdutoAsync(codProdutos, codNaturezaOperacao, codEmpresas, codTabelaPrecoMinimo, codClientes, codTabelaPrecoVenda, codProdutosKitPai, Nothing)
        End Sub

        Public Overloads Sub PegaPrecoMinimoProdutoAsync(ByVal codProdutos As Integer, ByVal codNaturezaOperacao As Integer, ByVal codEmpresas As Integer, ByVal codTabelaPrecoMinimo As Integer, ByVal codClientes As Integer, ByVal codTabelaPrecoVenda As Integer, ByVal codProdutosKitPai As Integer, ByVal userState As Object)
            ' Creates the delegate that points to OnPegaPrecoMinimoProdutoOperationCompleted the
            ' first time, then reuses it.
            If (Me.PegaPrecoMinimoProdutoOperationCompleted Is Nothing) Then
                Me.PegaPrecoMinimoProdutoOperationCompleted = AddressOf Me.OnPegaPrecoMinimoProdutoOperationCompleted
            End If
            ' Starts the background request with the seven codes in signature order and the
            ' caller's state.
            Me.InvokeAsync("PegaPrecoMinimoProduto", New Object() {codProdutos, codNaturezaOperacao, codEmpresas, codTabelaPrecoMinimo, codClientes, codTabelaPrecoVenda, codProdutosKitPai}, Me.PegaPrecoMinimoProdutoOperationCompleted, userState)
        End Sub

    End Class

End Namespace
