' Exposes remote SOAP operations on NFCe notes, payment forms, cancellation, reprinting, update
' checks and update logging as methods of a SoapHttpClientProtocol proxy, all built the same way.
' A synchronous function packs its arguments into an object array in declared order, calls Invoke
' with the operation name and casts element 0 of the reply to String or DataSet. Each short Async
' overload passes Nothing as userState to the full overload. The full overload creates one
' completion delegate per operation on first use and passes the same array to InvokeAsync. When
' the reply arrives, the private On...Completed handler turns InvokeCompletedEventArgs into that
' operation's event args and raises the matching event only if a handler is attached.
Option Strict Off
Option Explicit On

Imports System
Imports System.ComponentModel
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace WS_AlvoLin
    
    Partial Public Class WS_AlvoLin
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
        
        '''<remarks/>
        Public Overloads Sub RetornaNFCePendentesAsync(ByVal CodEmpresas As Integer, ByVal CodTerminal As Integer, ByVal userState As Object)
            ' The completion delegate is built once per proxy instance and kept in this field.
            ' Later calls of this operation, including overlapping ones, reuse it instead of
            ' allocating a new delegate each time.
            If (Me.RetornaNFCePendentesOperationCompleted Is Nothing) Then
                Me.RetornaNFCePendentesOperationCompleted = AddressOf Me.OnRetornaNFCePendentesOperationCompleted
            End If
            ' Arguments are positional. InvokeAsync reads the message layout from the proxy method
            ' named RetornaNFCePendentes, so CodEmpresas must stay first and CodTerminal second.
            ' userState comes back unchanged in the completed event, and CancelAsync(userState)
            ' uses it to cancel this call.
            Me.InvokeAsync("RetornaNFCePendentes", New Object() {CodEmpresas, CodTerminal}, Me.RetornaNFCePendentesOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' InvokeAsync posts this callback through the synchronization context captured when the
        ''' call started. In a Windows Forms caller it therefore runs on the thread that began the
        ''' call, and handlers can touch controls directly.
        ''' </summary>
        Private Sub OnRetornaNFCePendentesOperationCompleted(ByVal arg As Object)
            ' RetornaNFCePendentesCompletedEvent is the hidden backing field that Visual Basic
            ' generates for the RetornaNFCePendentesCompleted event. With no handler attached the
            ' args are never built and the reply is dropped without notice.
            If (Not (Me.RetornaNFCePendentesCompletedEvent) Is Nothing) Then
                ' Whatever InvokeAsync passes in is cast to InvokeCompletedEventArgs. A failed
                ' call reports its exception through Error here instead of throwing, and Cancelled
                ' is True after CancelAsync.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Results is the whole reply array, with the return value at index 0. It is passed
                ' on together with the error, the cancel flag and the caller's userState.
                RaiseEvent RetornaNFCePendentesCompleted(Me, New RetornaNFCePendentesCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapHeaderAttribute("AuthenticationValue"),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/TransmiteNFCePendente", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function TransmiteNFCePendente(ByVal codNotas As Integer, ByVal reemprimir As Boolean, ByVal enviaEmail As Boolean) As String
            ' The array order must match the parameters: codNotas, reemprimir, enviaEmail. In the
            ' wrapped literal style each parameter name becomes a child element of the
            ' TransmiteNFCePendente wrapper in the tempuri namespace. Renaming or recasing a
            ' parameter therefore changes the XML the server receives. A SOAP fault reaches the
            ' caller as a SoapException thrown by Invoke.
            Dim results() As Object = Me.Invoke("TransmiteNFCePendente", New Object() {codNotas, reemprimir, enviaEmail})
            ' Index 0 holds the return value; this operation has no out parameters, so nothing
            ' follows it. The string is handed back as the server sent it, and no success check is
            ' made here.
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Overloads Sub TransmiteNFCePendenteAsync(ByVal codNotas As Integer, ByVal reemprimir As Boolean, ByVal enviaEmail As Boolean)
            ' With Nothing as userState, the completed event cannot tell this call apart from
            ' other pending calls of the same operation, and CancelAsync cannot target it.
            Me.TransmiteNFCePendenteAsync(codNotas, reemprimir, enviaEmail, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub TransmiteNFCePendenteAsync(ByVal codNotas As Integer, ByVal reemprimir As Boolean, ByVal enviaEmail As Boolean, ByVal userState As Object)
            ' The delegate is created only on the first async call of this operation on this
            ' instance.
            If (Me.TransmiteNFCePendenteOperationCompleted Is Nothing) Then
                Me.TransmiteNFCePendenteOperationCompleted = AddressOf Me.OnTransmiteNFCePendenteOperationCompleted
            End If
            ' The same three values as the synchronous version, in the same order, so both paths
            ' produce the same request.
            Me.InvokeAsync("TransmiteNFCePendente", New Object() {codNotas, reemprimir, enviaEmail}, Me.TransmiteNFCePendenteOperationCompleted, userState)
        End Sub
        
        Private Sub OnTransmiteNFCePendenteOperationCompleted(ByVal arg As Object)
            ' The event is raised only when a handler is attached; otherwise the result of the
            ' transmission is not seen by anyone.
            If (Not (Me.TransmiteNFCePendenteCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The completed args carry the reply array, from which the string result is taken
                ' at index 0.
                RaiseEvent TransmiteNFCePendenteCompleted(Me, New TransmiteNFCePendenteCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapHeaderAttribute("AuthenticationValue"),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/RetornaFormasPagamentoNFCe", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function RetornaFormasPagamentoNFCe(ByVal CodNotas As Integer) As System.Data.DataSet
            ' XmlSerializer rebuilds the DataSet from the schema and data in the reply. The proxy
            ' imposes no table or column names, so callers depend on whatever layout the server
            ' returns.
            Dim results() As Object = Me.Invoke("RetornaFormasPagamentoNFCe", New Object() {CodNotas})
            ' A reply with no DataSet element yields Nothing here, so callers should check for it
            ' before reading tables.
            Return CType(results(0),System.Data.DataSet)
        End Function
        
        '''<remarks/>
        Public Overloads Sub RetornaFormasPagamentoNFCeAsync(ByVal CodNotas As Integer)
            ' Forwards to the full overload with no userState, so concurrent calls of this
            ' operation share the same anonymous completion.
            Me.RetornaFormasPagamentoNFCeAsync(CodNotas, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub RetornaFormasPagamentoNFCeAsync(ByVal CodNotas As Integer, ByVal userState As Object)
            If (Me.RetornaFormasPagamentoNFCeOperationCompleted Is Nothing) Then
                Me.RetornaFormasPagamentoNFCeOperationCompleted = AddressOf Me.OnRetornaFormasPagamentoNFCeOperationCompleted
            End If
            ' A single-element array; CodNotas is the only value in the request body.
            Me.InvokeAsync("RetornaFormasPagamentoNFCe", New Object() {CodNotas}, Me.RetornaFormasPagamentoNFCeOperationCompleted, userState)
        End Sub
        
        Private Sub OnRetornaFormasPagamentoNFCeOperationCompleted(ByVal arg As Object)
            ' No handler means the DataSet built from the reply is discarded.
            If (Not (Me.RetornaFormasPagamentoNFCeCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The event args receive the reply array; the DataSet sits at index 0 of Results.
                RaiseEvent RetornaFormasPagamentoNFCeCompleted(Me, New RetornaFormasPagamentoNFCeCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapHeaderAttribute("AuthenticationValue"),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/CancelaTefFormasPagamentoNFCe", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function CancelaTefFormasPagamentoNFCe(ByVal codNotas As Integer, ByVal idTransacaoCartao As String) As String
            ' codNotas goes first and idTransacaoCartao second, both in one wrapped request. The
            ' returned string is passed through without interpretation, so callers must read it to
            ' learn whether the card transaction was undone.
            Dim results() As Object = Me.Invoke("CancelaTefFormasPagamentoNFCe", New Object() {codNotas, idTransacaoCartao})
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Overloads Sub CancelaTefFormasPagamentoNFCeAsync(ByVal codNotas As Integer, ByVal idTransacaoCartao As String)
            ' Passes Nothing as userState, so a caller running several card cancellations at once
            ' cannot match each completion to its transaction.
            Me.CancelaTefFormasPagamentoNFCeAsync(codNotas, idTransacaoCartao, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub CancelaTefFormasPagamentoNFCeAsync(ByVal codNotas As Integer, ByVal idTransacaoCartao As String, ByVal userState As Object)
            If (Me.CancelaTefFormasPagamentoNFCeOperationCompleted Is Nothing) Then
                Me.CancelaTefFormasPagamentoNFCeOperationCompleted = AddressOf Me.OnCancelaTefFormasPagamentoNFCeOperationCompleted
            End If
            ' The array mirrors the synchronous call, so any change to the parameter list must be
            ' made in all three methods of this operation together.
            Me.InvokeAsync("CancelaTefFormasPagamentoNFCe", New Object() {codNotas, idTransacaoCartao}, Me.CancelaTefFormasPagamentoNFCeOperationCompleted, userState)
        End Sub
        
        Private Sub OnCancelaTefFormasPagamentoNFCeOperationCompleted(ByVal arg As Object)
            ' Only subscribers of CancelaTefFormasPagamentoNFCeCompleted learn of the outcome.
            If (Not (Me.CancelaTefFormasPagamentoNFCeCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent CancelaTefFormasPagamentoNFCeCompleted(Me, New CancelaTefFormasPagamentoNFCeCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapHeaderAttribute("AuthenticationValue"),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/CancelarNFCe", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function CancelarNFCe(ByVal CodNotas As Integer, ByVal Motivo As String, ByVal canceladoTransmitidoViaPDV As Boolean) As String
            ' canceladoTransmitidoViaPDV is serialized as an XML boolean (true or false) after
            ' CodNotas and Motivo. The proxy does not check Motivo, so any rule on its length or
            ' content is enforced only by the server.
            Dim results() As Object = Me.Invoke("CancelarNFCe", New Object() {CodNotas, Motivo, canceladoTransmitidoViaPDV})
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Overloads Sub CancelarNFCeAsync(ByVal CodNotas As Integer, ByVal Motivo As String, ByVal canceladoTransmitidoViaPDV As Boolean)
            ' Passes Nothing as userState, so cancellations started this way cannot be cancelled
            ' individually with CancelAsync.
            Me.CancelarNFCeAsync(CodNotas, Motivo, canceladoTransmitidoViaPDV, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub CancelarNFCeAsync(ByVal CodNotas As Integer, ByVal Motivo As String, ByVal canceladoTransmitidoViaPDV As Boolean, ByVal userState As Object)
            If (Me.CancelarNFCeOperationCompleted Is Nothing) Then
                Me.CancelarNFCeOperationCompleted = AddressOf Me.OnCancelarNFCeOperationCompleted
            End If
            ' Same order as the synchronous CancelarNFCe: note code, reason text, then the flag.
            Me.InvokeAsync("CancelarNFCe", New Object() {CodNotas, Motivo, canceladoTransmitidoViaPDV}, Me.CancelarNFCeOperationCompleted, userState)
        End Sub
        
        Private Sub OnCancelarNFCeOperationCompleted(ByVal arg As Object)
            ' A missing handler means a failed cancellation goes unreported, because errors arrive
            ' only through the event args.
            If (Not (Me.CancelarNFCeCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent CancelarNFCeCompleted(Me, New CancelarNFCeCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapHeaderAttribute("AuthenticationValue"),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/CancelarNFCeSinc", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function CancelarNFCeSinc(ByVal codNotas As Integer, ByVal motivo As String, ByVal denegada As Boolean, ByVal nfeProtocoloCancelamento As String, ByVal xmlCancelamento As String, ByVal modelo As String, ByVal nfeID As String) As String
            ' Seven values travel in this exact order: codNotas, motivo, denegada,
            ' nfeProtocoloCancelamento, xmlCancelamento, modelo, nfeID. Five of them are strings,
            ' so swapping two of those compiles but sends the wrong elements. xmlCancelamento is
            ' sent as element text; XmlSerializer escapes its angle brackets rather than embedding
            ' it as XML.
            Dim results() As Object = Me.Invoke("CancelarNFCeSinc", New Object() {codNotas, motivo, denegada, nfeProtocoloCancelamento, xmlCancelamento, modelo, nfeID})
            ' The string result comes back unchanged; no parsing of the server's answer happens in
            ' the proxy.
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Overloads Sub CancelarNFCeSincAsync(ByVal codNotas As Integer, ByVal motivo As String, ByVal denegada As Boolean, ByVal nfeProtocoloCancelamento As String, ByVal xmlCancelamento As String, ByVal modelo As String, ByVal nfeID As String)
            ' Forwards all seven values unchanged and adds Nothing as userState.
            Me.CancelarNFCeSincAsync(codNotas, motivo, denegada, nfeProtocoloCancelamento, xmlCancelamento, modelo, nfeID, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub CancelarNFCeSincAsync(ByVal codNotas As Integer, ByVal motivo As String, ByVal denegada As Boolean, ByVal nfeProtocoloCancelamento As String, ByVal xmlCancelamento As String, ByVal modelo As String, ByVal nfeID As String, ByVal userState As Object)
            If (Me.CancelarNFCeSincOperationCompleted Is Nothing) Then
                Me.CancelarNFCeSincOperationCompleted = AddressOf Me.OnCancelarNFCeSincOperationCompleted
            End If
            ' The array must list the same seven values in the same order as the synchronous call,
            ' or the server will read them under the wrong element names.
            Me.InvokeAsync("CancelarNFCeSinc", New Object() {codNotas, motivo, denegada, nfeProtocoloCancelamento, xmlCancelamento, modelo, nfeID}, Me.CancelarNFCeSincOperationCompleted, userState)
        End Sub
        
        Private Sub OnCancelarNFCeSincOperationCompleted(ByVal arg As Object)
            ' Skips building the args when nobody listens to CancelarNFCeSincCompleted.
            If (Not (Me.CancelarNFCeSincCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent CancelarNFCeSincCompleted(Me, New CancelarNFCeSincCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapHeaderAttribute("AuthenticationValue"),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/RetornaNFCeConsulta", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function RetornaNFCeConsulta(ByVal CodEmpresas As Integer, ByVal NumeroNota As Integer, ByVal DataInicio As String, ByVal DataFim As String) As System.Data.DataSet
            ' DataInicio and DataFim are plain strings, so no date conversion happens in the proxy
            ' and the text must already be in the form the server parses. NumeroNota is an Integer
            ' and therefore always sent, even as 0.
            Dim results() As Object = Me.Invoke("RetornaNFCeConsulta", New Object() {CodEmpresas, NumeroNota, DataInicio, DataFim})
            Return CType(results(0),System.Data.DataSet)
        End Function
        
        '''<remarks/>
        Public Overloads Sub RetornaNFCeConsultaAsync(ByVal CodEmpresas As Integer, ByVal NumeroNota As Integer, ByVal DataInicio As String, ByVal DataFim As String)
            ' Passes Nothing as userState; the four query values are forwarded unchanged.
            Me.RetornaNFCeConsultaAsync(CodEmpresas, NumeroNota, DataInicio, DataFim, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub RetornaNFCeConsultaAsync(ByVal CodEmpresas As Integer, ByVal NumeroNota As Integer, ByVal DataInicio As String, ByVal DataFim As String, ByVal userState As Object)
            If (Me.RetornaNFCeConsultaOperationCompleted Is Nothing) Then
                Me.RetornaNFCeConsultaOperationCompleted = AddressOf Me.OnRetornaNFCeConsultaOperationCompleted
            End If
            ' Same four values in the same order as the synchronous query: company, note number,
            ' start text, end text.
            Me.InvokeAsync("RetornaNFCeConsulta", New Object() {CodEmpresas, NumeroNota, DataInicio, DataFim}, Me.RetornaNFCeConsultaOperationCompleted, userState)
        End Sub
        
        Private Sub OnRetornaNFCeConsultaOperationCompleted(ByVal arg As Object)
            ' Without a handler the query result DataSet is dropped.
            If (Not (Me.RetornaNFCeConsultaCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent RetornaNFCeConsultaCompleted(Me, New RetornaNFCeConsultaCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapHeaderAttribute("AuthenticationValue"),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/RetornaUltimaNotaCliente", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function RetornaUltimaNotaCliente(ByVal codClientes As Integer, ByVal codEmpresas As Integer) As System.Data.DataSet
            ' codClientes comes before codEmpresas here, the reverse of the company-first order in
            ' RetornaNFCeConsulta. Because both are Integer, swapping them at a call site still
            ' compiles but queries the wrong records.
            Dim results() As Object = Me.Invoke("RetornaUltimaNotaCliente", New Object() {codClientes, codEmpresas})
            ' The DataSet may be Nothing when the reply has none, as with the other DataSet
            ' operations here.
            Return CType(results(0),System.Data.DataSet)
        End Function
        
        '''<remarks/>
        Public Overloads Sub RetornaUltimaNotaClienteAsync(ByVal codClientes As Integer, ByVal codEmpresas As Integer)
            ' Forwards with Nothing as userState, keeping the customer-then-company order.
            Me.RetornaUltimaNotaClienteAsync(codClientes, codEmpresas, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub RetornaUltimaNotaClienteAsync(ByVal codClientes As Integer, ByVal codEmpresas As Integer, ByVal userState As Object)
            If (Me.RetornaUltimaNotaClienteOperationCompleted Is Nothing) Then
                Me.RetornaUltimaNotaClienteOperationCompleted = AddressOf Me.OnRetornaUltimaNotaClienteOperationCompleted
            End If
            ' Array order is client code, then company code, matching the synchronous call.
            Me.InvokeAsync("RetornaUltimaNotaCliente", New Object() {codClientes, codEmpresas}, Me.RetornaUltimaNotaClienteOperationCompleted, userState)
        End Sub
        
        Private Sub OnRetornaUltimaNotaClienteOperationCompleted(ByVal arg As Object)
            If (Not (Me.RetornaUltimaNotaClienteCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Results index 0 holds the DataSet that the event args expose to the handler.
                RaiseEvent RetornaUltimaNotaClienteCompleted(Me, New RetornaUltimaNotaClienteCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapHeaderAttribute("AuthenticationValue"),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/RetornaDadosNF", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function RetornaDadosNF(ByVal CodNotas As Integer) As System.Data.DataSet
            ' Fetches by note code alone; RetornaDadosNFItens and RetornaDadosNFPagamentos take
            ' the same single CodNotas, so one code can drive all three requests.
            Dim results() As Object = Me.Invoke("RetornaDadosNF", New Object() {CodNotas})
            Return CType(results(0),System.Data.DataSet)
        End Function
        
        '''<remarks/>
        Public Overloads Sub RetornaDadosNFAsync(ByVal CodNotas As Integer)
            Me.RetornaDadosNFAsync(CodNotas, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub RetornaDadosNFAsync(ByVal CodNotas As Integer, ByVal userState As Object)
            If (Me.RetornaDadosNFOperationCompleted Is Nothing) Then
                Me.RetornaDadosNFOperationCompleted = AddressOf Me.OnRetornaDadosNFOperationCompleted
            End If
            ' Uses the same single-value array as the synchronous call.
            Me.InvokeAsync("RetornaDadosNF", New Object() {CodNotas}, Me.RetornaDadosNFOperationCompleted, userState)
        End Sub
        
        Private Sub OnRetornaDadosNFOperationCompleted(ByVal arg As Object)
            ' The note data DataSet reaches callers only through RetornaDadosNFCompleted.
            If (Not (Me.RetornaDadosNFCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent RetornaDadosNFCompleted(Me, New RetornaDadosNFCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapHeaderAttribute("AuthenticationValue"),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/RetornaDadosNFItens", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function RetornaDadosNFItens(ByVal CodNotas As Integer) As System.Data.DataSet
            ' Same request shape as RetornaDadosNF; only the operation name decides which data the
            ' server returns.
            Dim results() As Object = Me.Invoke("RetornaDadosNFItens", New Object() {CodNotas})
            Return CType(results(0),System.Data.DataSet)
        End Function
        
        '''<remarks/>
        Public Overloads Sub RetornaDadosNFItensAsync(ByVal CodNotas As Integer)
            Me.RetornaDadosNFItensAsync(CodNotas, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub RetornaDadosNFItensAsync(ByVal CodNotas As Integer, ByVal userState As Object)
            If (Me.RetornaDadosNFItensOperationCompleted Is Nothing) Then
                Me.RetornaDadosNFItensOperationCompleted = AddressOf Me.OnRetornaDadosNFItensOperationCompleted
            End If
            ' The operation name passed to InvokeAsync must match the proxy method's name, because
            ' the message layout is looked up from that method.
            Me.InvokeAsync("RetornaDadosNFItens", New Object() {CodNotas}, Me.RetornaDadosNFItensOperationCompleted, userState)
        End Sub
        
        Private Sub OnRetornaDadosNFItensOperationCompleted(ByVal arg As Object)
            ' Without a subscriber the item DataSet is discarded.
            If (Not (Me.RetornaDadosNFItensCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent RetornaDadosNFItensCompleted(Me, New RetornaDadosNFItensCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapHeaderAttribute("AuthenticationValue"),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/RetornaDadosNFPagamentos", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function RetornaDadosNFPagamentos(ByVal CodNotas As Integer) As System.Data.DataSet
            ' Third of the single-code lookups; the operation name alone selects the payment data.
            Dim results() As Object = Me.Invoke("RetornaDadosNFPagamentos", New Object() {CodNotas})
            Return CType(results(0),System.Data.DataSet)
        End Function
        
        '''<remarks/>
        Public Overloads Sub RetornaDadosNFPagamentosAsync(ByVal CodNotas As Integer)
            Me.RetornaDadosNFPagamentosAsync(CodNotas, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub RetornaDadosNFPagamentosAsync(ByVal CodNotas As Integer, ByVal userState As Object)
            If (Me.RetornaDadosNFPagamentosOperationCompleted Is Nothing) Then
                Me.RetornaDadosNFPagamentosOperationCompleted = AddressOf Me.OnRetornaDadosNFPagamentosOperationCompleted
            End If
            ' One-element array holding the note code, as in the synchronous call.
            Me.InvokeAsync("RetornaDadosNFPagamentos", New Object() {CodNotas}, Me.RetornaDadosNFPagamentosOperationCompleted, userState)
        End Sub
        
        Private Sub OnRetornaDadosNFPagamentosOperationCompleted(ByVal arg As Object)
            If (Not (Me.RetornaDadosNFPagamentosCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Results carries the payment DataSet at index 0.
                RaiseEvent RetornaDadosNFPagamentosCompleted(Me, New RetornaDadosNFPagamentosCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapHeaderAttribute("AuthenticationValue"),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/ReemprimirNFCe", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ReemprimirNFCe(ByVal CodNotas As Integer) As String
            ' Sends only the note code; the string reply is returned to the caller unchanged, and
            ' no printing is done in this method.
            Dim results() As Object = Me.Invoke("ReemprimirNFCe", New Object() {CodNotas})
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Overloads Sub ReemprimirNFCeAsync(ByVal CodNotas As Integer)
            ' Passes Nothing as userState, so overlapping reprint requests share one anonymous
            ' completion path.
            Me.ReemprimirNFCeAsync(CodNotas, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub ReemprimirNFCeAsync(ByVal CodNotas As Integer, ByVal userState As Object)
            If (Me.ReemprimirNFCeOperationCompleted Is Nothing) Then
                Me.ReemprimirNFCeOperationCompleted = AddressOf Me.OnReemprimirNFCeOperationCompleted
            End If
            ' Same single-value array as ReemprimirNFCe.
            Me.InvokeAsync("ReemprimirNFCe", New Object() {CodNotas}, Me.ReemprimirNFCeOperationCompleted, userState)
        End Sub
        
        Private Sub OnReemprimirNFCeOperationCompleted(ByVal arg As Object)
            ' A reprint result with no subscriber is dropped.
            If (Not (Me.ReemprimirNFCeCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent ReemprimirNFCeCompleted(Me, New ReemprimirNFCeCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/VerificaAtualizacoes", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function VerificaAtualizacoes(ByVal Versao As String, ByVal Protocolo As String, ByVal URLSolicitacao As String, ByVal CodEmpresas As Integer) As String
            ' This method has no SoapHeader attribute, unlike the other operations here, so the
            ' AuthenticationValue member is not sent with this request even when it is set.
            ' Versao, Protocolo and URLSolicitacao are strings, while CodEmpresas comes last as an
            ' Integer.
            Dim results() As Object = Me.Invoke("VerificaAtualizacoes", New Object() {Versao, Protocolo, URLSolicitacao, CodEmpresas})
            ' The reply string is returned as sent; any comparison of versions happens outside
            ' this proxy.
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Overloads Sub VerificaAtualizacoesAsync(ByVal Versao As String, ByVal Protocolo As String, ByVal URLSolicitacao As String, ByVal CodEmpresas As Integer)
            ' Forwards the four values with Nothing as userState.
            Me.VerificaAtualizacoesAsync(Versao, Protocolo, URLSolicitacao, CodEmpresas, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub VerificaAtualizacoesAsync(ByVal Versao As String, ByVal Protocolo As String, ByVal URLSolicitacao As String, ByVal CodEmpresas As Integer, ByVal userState As Object)
            If (Me.VerificaAtualizacoesOperationCompleted Is Nothing) Then
                Me.VerificaAtualizacoesOperationCompleted = AddressOf Me.OnVerificaAtualizacoesOperationCompleted
            End If
            ' Keep the array in step with the synchronous call: three strings, then the company
            ' code.
            Me.InvokeAsync("VerificaAtualizacoes", New Object() {Versao, Protocolo, URLSolicitacao, CodEmpresas}, Me.VerificaAtualizacoesOperationCompleted, userState)
        End Sub
        
        Private Sub OnVerificaAtualizacoesOperationCompleted(ByVal arg As Object)
            ' Without a handler the update-check answer is lost.
            If (Not (Me.VerificaAtualizacoesCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent VerificaAtualizacoesCompleted(Me, New VerificaAtualizacoesCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapHeaderAttribute("AuthenticationValue"),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GravaLogAtualizacao", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GravaLogAtualizacao(ByVal CodEmpresas As Integer, ByVal Terminal As Integer, ByVal Log As String) As String
            ' Terminal follows CodEmpresas, and Log is sent whole as one string element.
            ' XmlSerializer escapes characters such as < and & in Log, so the text reaches the
            ' server intact.
            Dim results() As Object = Me.Invoke("GravaLogAtualizacao", New Object() {CodEmpresas, Terminal, Log})
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Overloads Sub GravaLogAtualizacaoAsync(ByVal CodEmpresas As Integer, ByVal Terminal As Integer, ByVal Log As String)
            ' Forwards with Nothing as userState, so log writes started this way cannot be told
            ' apart in the completed event.
            Me.GravaLogAtualizacaoAsync(CodEmpresas, Terminal, Log, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub GravaLogAtualizacaoAsync(ByVal CodEmpresas As Integer, ByVal Terminal As Integer, ByVal Log As String, ByVal userState As Object)
            If (Me.GravaLogAtualizacaoOperationCompleted Is Nothing) Then
                Me.GravaLogAtualizacaoOperationCompleted = AddressOf Me.OnGravaLogAtualizacaoOperationCompleted
            End If
            ' Same three values in the same order as GravaLogAtualizacao: company, terminal, log
            ' text.
            Me.InvokeAsync("GravaLogAtualizacao", New Object() {CodEmpresas, Terminal, Log}, Me.GravaLogAtualizacaoOperationCompleted, userState)
        End Sub
        
        Private Sub OnGravaLogAtualizacaoOperationCompleted(ByVal arg As Object)
            ' Errors from the log call surface only through this event, so with no handler a
            ' failed write is not noticed.
            If (Not (Me.GravaLogAtualizacaoCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The args pass on the reply array, error, cancel flag and userState, like every
                ' other completed handler in this class.
                RaiseEvent GravaLogAtualizacaoCompleted(Me, New GravaLogAtualizacaoCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
    End Class
    
End Namespace
