' Client-side SOAP proxy calls to a remote service: each operation returns a DataSet, except
' RetornaEstoque, which returns a Decimal. Every operation has three parts on one path. A blocking
' function passes its arguments to the inherited Invoke and casts the first result. Two Async
' overloads send the same request through InvokeAsync with a callback delegate that is created on
' first use. A private handler turns the framework's InvokeCompletedEventArgs into an event typed
' for that operation. Each request sends the SOAP header read from the AuthenticationValue member
' when the call is made, so set that member before calling anything.
Option Strict Off
Option Explicit On

Imports System
Imports System.ComponentModel
Imports System.Data
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace WS_AlvoLin
    
    Partial Public Class WS_AlvoLin
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
        
        ''' <summary>
        ''' The SoapHeader attribute makes the base class serialize the AuthenticationValue member
        ''' into the request header. The SoapDocumentMethod attribute fixes the SOAPAction and the
        ''' request and response namespaces, and selects document/literal wrapped style. The
        ''' parameter name DataUltima becomes the XML element name inside the wrapper. Renaming a
        ''' parameter or changing these attribute values therefore changes the message on the wire,
        ''' and the server may reject it.
        ''' </summary>
        <System.Web.Services.Protocols.SoapHeaderAttribute("AuthenticationValue"),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/CarregaUsuariosFuncionarios", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function CarregaUsuariosFuncionarios(ByVal DataUltima As Date) As System.Data.DataSet
            ' Invoke blocks the calling thread until a response arrives or the Timeout property
            ' runs out. The string must equal this function's own name, because the base class
            ' looks up the attributes above through that method name. The object array must list
            ' arguments in declaration order, since they are serialized by position. A SOAP fault
            ' from the server comes back as a SoapException thrown from here.
            Dim results() As Object = Me.Invoke("CarregaUsuariosFuncionarios", New Object() {DataUltima})
            ' Index 0 of the results array holds the return value. If the response carries no
            ' DataSet, the conversion passes Nothing through, so a caller that uses the result
            ' directly will fail at its first member access, not here.
            Return CType(results(0),System.Data.DataSet)
        End Function
        
        ''' <summary>
        ''' Convenience overload that passes no userState. Results still arrive only through the
        ''' CarregaUsuariosFuncionariosCompleted event.
        ''' </summary>
        Public Overloads Sub CarregaUsuariosFuncionariosAsync(ByVal DataUltima As Date)
            Me.CarregaUsuariosFuncionariosAsync(DataUltima, Nothing)
        End Sub
        
        ''' <summary>
        ''' Returns at once, before any network activity finishes. Under the event-based async
        ''' pattern, the completion callback runs on the SynchronizationContext captured by this
        ''' call, for example the UI thread when called from a form. The userState value comes back
        ''' unchanged in the event arguments, so callers can match overlapping calls, and it can be
        ''' passed to CancelAsync to cancel this call.
        ''' </summary>
        Public Overloads Sub CarregaUsuariosFuncionariosAsync(ByVal DataUltima As Date, ByVal userState As Object)
            ' The delegate is created only once and stored, so repeated async calls reuse the same
            ' callback object and do not allocate a new one each time.
            If (Me.CarregaUsuariosFuncionariosOperationCompleted Is Nothing) Then
                Me.CarregaUsuariosFuncionariosOperationCompleted = AddressOf Me.OnCarregaUsuariosFuncionariosOperationCompleted
            End If
            ' Uses the same operation name and argument order as the blocking version. If the two
            ' differ, the two paths would send different requests.
            Me.InvokeAsync("CarregaUsuariosFuncionarios", New Object() {DataUltima}, Me.CarregaUsuariosFuncionariosOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Runs after InvokeAsync finishes, whether it succeeded, failed or was cancelled. Failures
        ''' are not thrown here: they travel in the Error property of the event arguments.
        ''' </summary>
        Private Sub OnCarregaUsuariosFuncionariosOperationCompleted(ByVal arg As Object)
            ' CarregaUsuariosFuncionariosCompletedEvent is the hidden backing field Visual Basic
            ' creates for the event. Testing it skips building the arguments when nobody listens,
            ' and a handler attached after completion never receives that result.
            If (Not (Me.CarregaUsuariosFuncionariosCompletedEvent) Is Nothing) Then
                ' The base class always passes InvokeCompletedEventArgs to this callback, so the
                ' narrowing cast does not fail for calls started by the Async overloads above.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Results is passed as the whole array, not only element 0. Error, Cancelled and
                ' UserState are copied unchanged, so subscribers see exactly what the base class
                ' reported.
                RaiseEvent CarregaUsuariosFuncionariosCompleted(Me, New CarregaUsuariosFuncionariosCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Same message settings as the operation above, but the single argument is an Integer
        ''' serialized under the element name codEmpresas. The server-side parameter name must match
        ''' it, including case, because XML element names are case-sensitive.
        ''' </summary>
        <System.Web.Services.Protocols.SoapHeaderAttribute("AuthenticationValue"),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/CarregaUsuariosCondicoes", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function CarregaUsuariosCondicoes(ByVal codEmpresas As Integer) As System.Data.DataSet
            ' The Integer is boxed into the argument array. A zero or negative code is sent as is,
            ' because the proxy does no range checking.
            Dim results() As Object = Me.Invoke("CarregaUsuariosCondicoes", New Object() {codEmpresas})
            Return CType(results(0),System.Data.DataSet)
        End Function
        
        Public Overloads Sub CarregaUsuariosCondicoesAsync(ByVal codEmpresas As Integer)
            Me.CarregaUsuariosCondicoesAsync(codEmpresas, Nothing)
        End Sub
        
        ''' <summary>
        ''' Shares the reuse-the-delegate pattern. Only one delegate field exists per operation, but
        ''' any number of calls may be pending at once, each telling itself apart by its own
        ''' userState.
        ''' </summary>
        Public Overloads Sub CarregaUsuariosCondicoesAsync(ByVal codEmpresas As Integer, ByVal userState As Object)
            If (Me.CarregaUsuariosCondicoesOperationCompleted Is Nothing) Then
                Me.CarregaUsuariosCondicoesOperationCompleted = AddressOf Me.OnCarregaUsuariosCondicoesOperationCompleted
            End If
            Me.InvokeAsync("CarregaUsuariosCondicoes", New Object() {codEmpresas}, Me.CarregaUsuariosCondicoesOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Raises CarregaUsuariosCondicoesCompleted only when it has subscribers, and wraps the
        ''' framework's result unchanged.
        ''' </summary>
        Private Sub OnCarregaUsuariosCondicoesOperationCompleted(ByVal arg As Object)
            If (Not (Me.CarregaUsuariosCondicoesCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent CarregaUsuariosCondicoesCompleted(Me, New CarregaUsuariosCondicoesCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' The SOAPAction and the wrapper element both come from the CarregaClientesFuncionarios
        ''' name. The request shape matches the Date-based operations such as
        ''' CarregaUsuariosFuncionarios.
        ''' </summary>
        <System.Web.Services.Protocols.SoapHeaderAttribute("AuthenticationValue"),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/CarregaClientesFuncionarios", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function CarregaClientesFuncionarios(ByVal DataUltima As Date) As System.Data.DataSet
            ' XmlSerializer writes the Date as xsd:dateTime. A value of kind Unspecified is
            ' written with no time zone offset, Local with the machine's offset, and Utc with a Z
            ' suffix, so the Kind of the value affects how the server reads the instant.
            Dim results() As Object = Me.Invoke("CarregaClientesFuncionarios", New Object() {DataUltima})
            Return CType(results(0),System.Data.DataSet)
        End Function
        
        Public Overloads Sub CarregaClientesFuncionariosAsync(ByVal DataUltima As Date)
            Me.CarregaClientesFuncionariosAsync(DataUltima, Nothing)
        End Sub
        
        ''' <summary>
        ''' Calling this again before the first call completes starts a second independent request.
        ''' Without distinct userState values, the two completion events cannot be told apart.
        ''' </summary>
        Public Overloads Sub CarregaClientesFuncionariosAsync(ByVal DataUltima As Date, ByVal userState As Object)
            If (Me.CarregaClientesFuncionariosOperationCompleted Is Nothing) Then
                Me.CarregaClientesFuncionariosOperationCompleted = AddressOf Me.OnCarregaClientesFuncionariosOperationCompleted
            End If
            Me.InvokeAsync("CarregaClientesFuncionarios", New Object() {DataUltima}, Me.CarregaClientesFuncionariosOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Completion handler for CarregaClientesFuncionarios. It follows the same check-then-raise
        ''' order as the handlers above.
        ''' </summary>
        Private Sub OnCarregaClientesFuncionariosOperationCompleted(ByVal arg As Object)
            If (Not (Me.CarregaClientesFuncionariosCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent CarregaClientesFuncionariosCompleted(Me, New CarregaClientesFuncionariosCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Another Date-only operation. Because the proxy keys everything on the method name, keep
        ''' this function's name, the Invoke string and the attribute action in step.
        ''' </summary>
        <System.Web.Services.Protocols.SoapHeaderAttribute("AuthenticationValue"),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/CarregaNaturezas", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function CarregaNaturezas(ByVal DataUltima As Date) As System.Data.DataSet
            ' The call is synchronous and holds any UI thread that makes it. Use
            ' CarregaNaturezasAsync when responsiveness matters.
            Dim results() As Object = Me.Invoke("CarregaNaturezas", New Object() {DataUltima})
            Return CType(results(0),System.Data.DataSet)
        End Function
        
        Public Overloads Sub CarregaNaturezasAsync(ByVal DataUltima As Date)
            Me.CarregaNaturezasAsync(DataUltima, Nothing)
        End Sub
        
        ''' <summary>
        ''' The stored delegate points at OnCarregaNaturezasOperationCompleted. Pointing it at
        ''' another operation's handler would raise the wrong event with the wrong argument type.
        ''' </summary>
        Public Overloads Sub CarregaNaturezasAsync(ByVal DataUltima As Date, ByVal userState As Object)
            If (Me.CarregaNaturezasOperationCompleted Is Nothing) Then
                Me.CarregaNaturezasOperationCompleted = AddressOf Me.OnCarregaNaturezasOperationCompleted
            End If
            Me.InvokeAsync("CarregaNaturezas", New Object() {DataUltima}, Me.CarregaNaturezasOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Turns the generic completion into CarregaNaturezasCompletedEventArgs. A Cancelled result
        ''' still raises the event, so handlers should check Cancelled and Error before reading any
        ''' result.
        ''' </summary>
        Private Sub OnCarregaNaturezasOperationCompleted(ByVal arg As Object)
            If (Not (Me.CarregaNaturezasCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent CarregaNaturezasCompleted(Me, New CarregaNaturezasCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Like CarregaUsuariosCondicoes, this takes an Integer code rather than a Date, so each
        ''' call sends only that code to the server.
        ''' </summary>
        <System.Web.Services.Protocols.SoapHeaderAttribute("AuthenticationValue"),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/CarregaCondicoes", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function CarregaCondicoes(ByVal codEmpresas As Integer) As System.Data.DataSet
            ' Each synchronous call opens its own HTTP exchange. The base class adds no caching,
            ' so repeated calls with the same code repeat the round trip.
            Dim results() As Object = Me.Invoke("CarregaCondicoes", New Object() {codEmpresas})
            Return CType(results(0),System.Data.DataSet)
        End Function
        
        Public Overloads Sub CarregaCondicoesAsync(ByVal codEmpresas As Integer)
            Me.CarregaCondicoesAsync(codEmpresas, Nothing)
        End Sub
        
        ''' <summary>
        ''' The userState passed here is the only value later available to link the completion event
        ''' back to this particular request.
        ''' </summary>
        Public Overloads Sub CarregaCondicoesAsync(ByVal codEmpresas As Integer, ByVal userState As Object)
            If (Me.CarregaCondicoesOperationCompleted Is Nothing) Then
                Me.CarregaCondicoesOperationCompleted = AddressOf Me.OnCarregaCondicoesOperationCompleted
            End If
            Me.InvokeAsync("CarregaCondicoes", New Object() {codEmpresas}, Me.CarregaCondicoesOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Completion handler for CarregaCondicoes. It does nothing when no handler is attached to
        ''' CarregaCondicoesCompleted.
        ''' </summary>
        Private Sub OnCarregaCondicoesOperationCompleted(ByVal arg As Object)
            If (Not (Me.CarregaCondicoesCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent CarregaCondicoesCompleted(Me, New CarregaCondicoesCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' The parameter here is spelled CodEmpresas with a capital C, so the wrapper element uses
        ''' that spelling, unlike the lower-case codEmpresas in the operations above.
        ''' </summary>
        <System.Web.Services.Protocols.SoapHeaderAttribute("AuthenticationValue"),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/CarregaBandeirasCartao", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function CarregaBandeirasCartao(ByVal CodEmpresas As Integer) As System.Data.DataSet
            ' The argument array holds one boxed Integer. Adding a parameter would require a
            ' matching change to the array here, to the array in the Async overload, and to the
            ' server contract.
            Dim results() As Object = Me.Invoke("CarregaBandeirasCartao", New Object() {CodEmpresas})
            Return CType(results(0),System.Data.DataSet)
        End Function
        
        ''' <summary>
        ''' Delegates to the four-argument form with userState set to Nothing, so this call cannot
        ''' be singled out by a later cancellation keyed on userState.
        ''' </summary>
        Public Overloads Sub CarregaBandeirasCartaoAsync(ByVal CodEmpresas As Integer)
            Me.CarregaBandeirasCartaoAsync(CodEmpresas, Nothing)
        End Sub
        
        ''' <summary>
        ''' The callback field is checked for Nothing before assignment, so it is created lazily
        ''' even when several operations share this proxy instance.
        ''' </summary>
        Public Overloads Sub CarregaBandeirasCartaoAsync(ByVal CodEmpresas As Integer, ByVal userState As Object)
            If (Me.CarregaBandeirasCartaoOperationCompleted Is Nothing) Then
                Me.CarregaBandeirasCartaoOperationCompleted = AddressOf Me.OnCarregaBandeirasCartaoOperationCompleted
            End If
            Me.InvokeAsync("CarregaBandeirasCartao", New Object() {CodEmpresas}, Me.CarregaBandeirasCartaoOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Completion handler for CarregaBandeirasCartao. It runs on the context captured when the
        ''' Async call began.
        ''' </summary>
        Private Sub OnCarregaBandeirasCartaoOperationCompleted(ByVal arg As Object)
            If (Not (Me.CarregaBandeirasCartaoCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent CarregaBandeirasCartaoCompleted(Me, New CarregaBandeirasCartaoCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Takes the same single Integer argument as CarregaBandeirasCartao but sends a different
        ''' SOAPAction and wrapper name, so the server routes it to a separate operation.
        ''' </summary>
        <System.Web.Services.Protocols.SoapHeaderAttribute("AuthenticationValue"),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/CarregaBandeirasCartaoParcelas", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function CarregaBandeirasCartaoParcelas(ByVal CodEmpresas As Integer) As System.Data.DataSet
            ' A blocking call whose result cast depends on the server returning a serialized
            ' DataSet in the first result slot.
            Dim results() As Object = Me.Invoke("CarregaBandeirasCartaoParcelas", New Object() {CodEmpresas})
            Return CType(results(0),System.Data.DataSet)
        End Function
        
        Public Overloads Sub CarregaBandeirasCartaoParcelasAsync(ByVal CodEmpresas As Integer)
            Me.CarregaBandeirasCartaoParcelasAsync(CodEmpresas, Nothing)
        End Sub
        
        ''' <summary>
        ''' Starts CarregaBandeirasCartaoParcelas without blocking. The lazily created callback in
        ''' this method feeds OnCarregaBandeirasCartaoParcelasOperationCompleted.
        ''' </summary>
        Public Overloads Sub CarregaBandeirasCartaoParcelasAsync(ByVal CodEmpresas As Integer, ByVal userState As Object)
            If (Me.CarregaBandeirasCartaoParcelasOperationCompleted Is Nothing) Then
                Me.CarregaBandeirasCartaoParcelasOperationCompleted = AddressOf Me.OnCarregaBandeirasCartaoParcelasOperationCompleted
            End If
            Me.InvokeAsync("CarregaBandeirasCartaoParcelas", New Object() {CodEmpresas}, Me.CarregaBandeirasCartaoParcelasOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' If the request failed, Error holds the exception and the event is still raised. Nothing
        ''' is rethrown on this path.
        ''' </summary>
        Private Sub OnCarregaBandeirasCartaoParcelasOperationCompleted(ByVal arg As Object)
            If (Not (Me.CarregaBandeirasCartaoParcelasCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent CarregaBandeirasCartaoParcelasCompleted(Me, New CarregaBandeirasCartaoParcelasCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Date-only operation with the same message style as the operations above. Only the action
        ''' URI and element names differ.
        ''' </summary>
        <System.Web.Services.Protocols.SoapHeaderAttribute("AuthenticationValue"),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/CarregaBancos", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function CarregaBancos(ByVal DataUltima As Date) As System.Data.DataSet
            ' Any transport failure, such as a timeout or a refused connection, surfaces here as
            ' an exception from Invoke, because the blocking path does not catch it.
            Dim results() As Object = Me.Invoke("CarregaBancos", New Object() {DataUltima})
            Return CType(results(0),System.Data.DataSet)
        End Function
        
        Public Overloads Sub CarregaBancosAsync(ByVal DataUltima As Date)
            Me.CarregaBancosAsync(DataUltima, Nothing)
        End Sub
        
        ''' <summary>
        ''' Issues CarregaBancos asynchronously. The request body is built from DataUltima exactly
        ''' as in the blocking version.
        ''' </summary>
        Public Overloads Sub CarregaBancosAsync(ByVal DataUltima As Date, ByVal userState As Object)
            If (Me.CarregaBancosOperationCompleted Is Nothing) Then
                Me.CarregaBancosOperationCompleted = AddressOf Me.OnCarregaBancosOperationCompleted
            End If
            Me.InvokeAsync("CarregaBancos", New Object() {DataUltima}, Me.CarregaBancosOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Handler for CarregaBancos completions. The explicit subscriber test runs before the
        ''' arguments object is constructed.
        ''' </summary>
        Private Sub OnCarregaBancosOperationCompleted(ByVal arg As Object)
            If (Not (Me.CarregaBancosCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent CarregaBancosCompleted(Me, New CarregaBancosCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Separate operation from CarregaBancos despite the shared prefix: it has its own action
        ''' URI, its own callback field and its own event.
        ''' </summary>
        <System.Web.Services.Protocols.SoapHeaderAttribute("AuthenticationValue"),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/CarregaBancosEmpresas", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function CarregaBancosEmpresas(ByVal DataUltima As Date) As System.Data.DataSet
            ' Sends only the Date. The return value follows the same DataSet cast rule as the
            ' other DataSet operations.
            Dim results() As Object = Me.Invoke("CarregaBancosEmpresas", New Object() {DataUltima})
            Return CType(results(0),System.Data.DataSet)
        End Function
        
        Public Overloads Sub CarregaBancosEmpresasAsync(ByVal DataUltima As Date)
            Me.CarregaBancosEmpresasAsync(DataUltima, Nothing)
        End Sub
        
        ''' <summary>
        ''' The delegate field for CarregaBancosEmpresas is independent of the one for
        ''' CarregaBancos, so starting one operation does not affect the other's callback.
        ''' </summary>
        Public Overloads Sub CarregaBancosEmpresasAsync(ByVal DataUltima As Date, ByVal userState As Object)
            If (Me.CarregaBancosEmpresasOperationCompleted Is Nothing) Then
                Me.CarregaBancosEmpresasOperationCompleted = AddressOf Me.OnCarregaBancosEmpresasOperationCompleted
            End If
            Me.InvokeAsync("CarregaBancosEmpresas", New Object() {DataUltima}, Me.CarregaBancosEmpresasOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Raises CarregaBancosEmpresasCompleted with the base class's Results, Error, Cancelled
        ''' and UserState passed through unchanged.
        ''' </summary>
        Private Sub OnCarregaBancosEmpresasOperationCompleted(ByVal arg As Object)
            If (Not (Me.CarregaBancosEmpresasCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent CarregaBancosEmpresasCompleted(Me, New CarregaBancosEmpresasCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Sends three arguments in the order company code, product code, lot, and is the only
        ''' operation here whose result is a scalar rather than a DataSet.
        ''' </summary>
        <System.Web.Services.Protocols.SoapHeaderAttribute("AuthenticationValue"),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/RetornaEstoque", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function RetornaEstoque(ByVal CodEmpresas As Integer, ByVal CodProdutos As Integer, ByVal Lote As String) As Decimal
            ' The String argument is serialized as an XML element. Its exact text, including case
            ' and surrounding spaces, reaches the server unchanged, because the proxy does not
            ' trim or normalize it.
            Dim results() As Object = Me.Invoke("RetornaEstoque", New Object() {CodEmpresas, CodProdutos, Lote})
            ' Converting an Object that is Nothing to Decimal yields 0 in Visual Basic. If the
            ' first result slot is empty, the caller receives zero rather than an exception and
            ' cannot tell it apart from a real zero quantity.
            Return CType(results(0),Decimal)
        End Function
        
        ''' <summary>
        ''' Four-argument convenience form. It passes Nothing for userState and keeps the same
        ''' argument order.
        ''' </summary>
        Public Overloads Sub RetornaEstoqueAsync(ByVal CodEmpresas As Integer, ByVal CodProdutos As Integer, ByVal Lote As String)
            Me.RetornaEstoqueAsync(CodEmpresas, CodProdutos, Lote, Nothing)
        End Sub
        
        ''' <summary>
        ''' Every argument in the signature must also appear, in the same order, in the array passed
        ''' to InvokeAsync below. The framework does not match arguments by name.
        ''' </summary>
        Public Overloads Sub RetornaEstoqueAsync(ByVal CodEmpresas As Integer, ByVal CodProdutos As Integer, ByVal Lote As String, ByVal userState As Object)
            If (Me.RetornaEstoqueOperationCompleted Is Nothing) Then
                Me.RetornaEstoqueOperationCompleted = AddressOf Me.OnRetornaEstoqueOperationCompleted
            End If
            ' Here, too, the array order is what maps the values onto the server's parameters.
            ' Swapping CodEmpresas and CodProdutos would still compile and send a valid request,
            ' because both are Integer, but it would query the wrong pair.
            Me.InvokeAsync("RetornaEstoque", New Object() {CodEmpresas, CodProdutos, Lote}, Me.RetornaEstoqueOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Handles completion of the stock query. The Decimal result arrives inside the Results
        ''' array, not as a separate value.
        ''' </summary>
        Private Sub OnRetornaEstoqueOperationCompleted(ByVal arg As Object)
            If (Not (Me.RetornaEstoqueCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The typed event arguments receive the raw Results array, so the Decimal is still
                ' boxed at this point and is unpacked only by the event arguments class.
                RaiseEvent RetornaEstoqueCompleted(Me, New RetornaEstoqueCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Takes a Date and a company code, in that order. Both go into the body wrapper under the
        ''' parameter names shown.
        ''' </summary>
        <System.Web.Services.Protocols.SoapHeaderAttribute("AuthenticationValue"),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/CarregaProdutos", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function CarregaProdutos(ByVal DataUltima As Date, ByVal codEmpresas As Integer) As System.Data.DataSet
            ' Argument order in the array is DataUltima then codEmpresas, matching the signature.
            ' Reordering either side alone would send the Integer where the server expects a Date.
            Dim results() As Object = Me.Invoke("CarregaProdutos", New Object() {DataUltima, codEmpresas})
            Return CType(results(0),System.Data.DataSet)
        End Function
        
        Public Overloads Sub CarregaProdutosAsync(ByVal DataUltima As Date, ByVal codEmpresas As Integer)
            Me.CarregaProdutosAsync(DataUltima, codEmpresas, Nothing)
        End Sub
        
        ''' <summary>
        ''' Three-argument asynchronous form. The callback delegate is built on first use and kept
        ''' in CarregaProdutosOperationCompleted for later calls.
        ''' </summary>
        Public Overloads Sub CarregaProdutosAsync(ByVal DataUltima As Date, ByVal codEmpresas As Integer, ByVal userState As Object)
            If (Me.CarregaProdutosOperationCompleted Is Nothing) Then
                Me.CarregaProdutosOperationCompleted = AddressOf Me.OnCarregaProdutosOperationCompleted
            End If
            ' Uses the same two-element argument array as the blocking call. Keep both arrays
            ' identical when the contract changes.
            Me.InvokeAsync("CarregaProdutos", New Object() {DataUltima, codEmpresas}, Me.CarregaProdutosOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Raises CarregaProdutosCompleted. Handlers run on the context captured when
        ''' CarregaProdutosAsync was called.
        ''' </summary>
        Private Sub OnCarregaProdutosOperationCompleted(ByVal arg As Object)
            If (Not (Me.CarregaProdutosCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent CarregaProdutosCompleted(Me, New CarregaProdutosCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Single-Integer operation whose wrapper element is named codEmpresas in lower case,
        ''' matching the parameter declaration.
        ''' </summary>
        <System.Web.Services.Protocols.SoapHeaderAttribute("AuthenticationValue"),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/CarregaProdutosOrigemEmpresa", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function CarregaProdutosOrigemEmpresa(ByVal codEmpresas As Integer) As System.Data.DataSet
            ' Blocks until the server replies. The only client-side check is the cast of the first
            ' result to DataSet.
            Dim results() As Object = Me.Invoke("CarregaProdutosOrigemEmpresa", New Object() {codEmpresas})
            Return CType(results(0),System.Data.DataSet)
        End Function
        
        Public Overloads Sub CarregaProdutosOrigemEmpresaAsync(ByVal codEmpresas As Integer)
            Me.CarregaProdutosOrigemEmpresaAsync(codEmpresas, Nothing)
        End Sub
        
        ''' <summary>
        ''' Creates the completion delegate on first use, then reuses it for every later call on
        ''' this proxy instance.
        ''' </summary>
        Public Overloads Sub CarregaProdutosOrigemEmpresaAsync(ByVal codEmpresas As Integer, ByVal userState As Object)
            If (Me.CarregaProdutosOrigemEmpresaOperationCompleted Is Nothing) Then
                Me.CarregaProdutosOrigemEmpresaOperationCompleted = AddressOf Me.OnCarregaProdutosOrigemEmpresaOperationCompleted
            End If
            Me.InvokeAsync("CarregaProdutosOrigemEmpresa", New Object() {codEmpresas}, Me.CarregaProdutosOrigemEmpresaOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Completion handler for CarregaProdutosOrigemEmpresa, with the same check-then-raise
        ''' order used throughout.
        ''' </summary>
        Private Sub OnCarregaProdutosOrigemEmpresaOperationCompleted(ByVal arg As Object)
            If (Not (Me.CarregaProdutosOrigemEmpresaCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent CarregaProdutosOrigemEmpresaCompleted(Me, New CarregaProdutosOrigemEmpresaCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Date-only operation. Like the other Date operations, its request depends on the Kind of
        ''' the Date for the offset written to the XML.
        ''' </summary>
        <System.Web.Services.Protocols.SoapHeaderAttribute("AuthenticationValue"),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/CarregaCodigoBarra", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function CarregaCodigoBarra(ByVal DataUltima As Date) As System.Data.DataSet
            ' Returns the deserialized DataSet, or Nothing when the response carries no value in
            ' the first slot.
            Dim results() As Object = Me.Invoke("CarregaCodigoBarra", New Object() {DataUltima})
            Return CType(results(0),System.Data.DataSet)
        End Function
        
        Public Overloads Sub CarregaCodigoBarraAsync(ByVal DataUltima As Date)
            Me.CarregaCodigoBarraAsync(DataUltima, Nothing)
        End Sub
        
        ''' <summary>
        ''' Starts CarregaCodigoBarra in the background. A later CancelAsync with the same userState
        ''' marks the result as Cancelled.
        ''' </summary>
        Public Overloads Sub CarregaCodigoBarraAsync(ByVal DataUltima As Date, ByVal userState As Object)
            If (Me.CarregaCodigoBarraOperationCompleted Is Nothing) Then
                Me.CarregaCodigoBarraOperationCompleted = AddressOf Me.OnCarregaCodigoBarraOperationCompleted
            End If
            Me.InvokeAsync("CarregaCodigoBarra", New Object() {DataUltima}, Me.CarregaCodigoBarraOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Builds CarregaCodigoBarraCompletedEventArgs only when someone has subscribed, so
        ''' unobserved completions are silently dropped.
        ''' </summary>
        Private Sub OnCarregaCodigoBarraOperationCompleted(ByVal arg As Object)
            If (Not (Me.CarregaCodigoBarraCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent CarregaCodigoBarraCompleted(Me, New CarregaCodigoBarraCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Date first, then company code. The parameter is spelled CodEmpresas here, so the wrapper
        ''' element name differs in case from the one in CarregaProdutos.
        ''' </summary>
        <System.Web.Services.Protocols.SoapHeaderAttribute("AuthenticationValue"),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/CarregaEstoque", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function CarregaEstoque(ByVal DataUltima As Date, ByVal CodEmpresas As Integer) As System.Data.DataSet
            ' A synchronous round trip. The two arguments are serialized in array order, which
            ' matches the server signature.
            Dim results() As Object = Me.Invoke("CarregaEstoque", New Object() {DataUltima, CodEmpresas})
            Return CType(results(0),System.Data.DataSet)
        End Function
        
        Public Overloads Sub CarregaEstoqueAsync(ByVal DataUltima As Date, ByVal CodEmpresas As Integer)
            Me.CarregaEstoqueAsync(DataUltima, CodEmpresas, Nothing)
        End Sub
        
        ''' <summary>
        ''' Routes completion through OnCarregaEstoqueOperationCompleted. The callback delegate is
        ''' created only once for the life of this proxy.
        ''' </summary>
        Public Overloads Sub CarregaEstoqueAsync(ByVal DataUltima As Date, ByVal CodEmpresas As Integer, ByVal userState As Object)
            If (Me.CarregaEstoqueOperationCompleted Is Nothing) Then
                Me.CarregaEstoqueOperationCompleted = AddressOf Me.OnCarregaEstoqueOperationCompleted
            End If
            Me.InvokeAsync("CarregaEstoque", New Object() {DataUltima, CodEmpresas}, Me.CarregaEstoqueOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Raises CarregaEstoqueCompleted, copying Error and Cancelled, so subscribers must check
        ''' those before using the result.
        ''' </summary>
        Private Sub OnCarregaEstoqueOperationCompleted(ByVal arg As Object)
            If (Not (Me.CarregaEstoqueCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent CarregaEstoqueCompleted(Me, New CarregaEstoqueCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Widest request in this class: a Date, two Integers and a String, sent in that order as
        ''' four elements inside the wrapper.
        ''' </summary>
        <System.Web.Services.Protocols.SoapHeaderAttribute("AuthenticationValue"),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/CarregaPrecos", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function CarregaPrecos(ByVal DataUltima As Date, ByVal CodEmpresas As Integer, ByVal CodProdutosPrecosTipos As Integer, ByVal TodosCodProdutosPrecosTipos As String) As System.Data.DataSet
            Dim results() As Object = Me.Invoke("CarregaPrecos", New Object() {DataUltima, CodEmpresas, CodProdutosPrecosTipos, TodosCodProdutosPrecosTipos})
            Return CType(results(0),System.Data.DataSet)
        End Function
        
        ''' <summary>
        ''' Passes all four request values through unchanged and adds Nothing as userState.
        ''' </summary>
        Public Overloads Sub CarregaPrecosAsync(ByVal DataUltima As Date, ByVal CodEmpresas As Integer, ByVal CodProdutosPrecosTipos As Integer, ByVal TodosCodProdutosPrecosTipos As String)
            Me.CarregaPrecosAsync(DataUltima, CodEmpresas, CodProdutosPrecosTipos, TodosCodProdutosPrecosTipos, Nothing)
        End Sub
        
        ''' <summary>
        ''' Five-argument form. userState is the last argument and is never sent to the server; it
        ''' only returns in the completion event.
        ''' </summary>
        Public Overloads Sub CarregaPrecosAsync(ByVal DataUltima As Date, ByVal CodEmpresas As Integer, ByVal CodProdutosPrecosTipos As Integer, ByVal TodosCodProdutosPrecosTipos As String, ByVal userState As Object)
            If (Me.CarregaPrecosOperationCompleted Is Nothing) Then
                Me.CarregaPrecosOperationCompleted = AddressOf Me.OnCarregaPrecosOperationCompleted
            End If
            ' Repeats the four-element array from the blocking call. Both must change together if
            ' the service contract gains or loses a parameter.
            Me.InvokeAsync("CarregaPrecos", New Object() {DataUltima, CodEmpresas, CodProdutosPrecosTipos, TodosCodProdutosPrecosTipos}, Me.CarregaPrecosOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Completion handler for CarregaPrecos. The subscriber test and the cast follow the same
        ''' rules as every other handler in this class.
        ''' </summary>
        Private Sub OnCarregaPrecosOperationCompleted(ByVal arg As Object)
            If (Not (Me.CarregaPrecosCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The Results array passed to CarregaPrecosCompletedEventArgs holds the returned
                ' DataSet at index 0, the same slot the blocking CarregaPrecos reads.
                RaiseEvent CarregaPrecosCompleted(Me, New CarregaPrecosCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
    End Class
    
End Namespace
