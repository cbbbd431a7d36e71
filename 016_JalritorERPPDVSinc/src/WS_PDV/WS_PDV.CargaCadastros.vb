' Client calls to a SOAP service: SetaStatusEmitido returns a string, and the Carrega operations
' return DataSets. Each operation has a blocking form and an event-based asynchronous form. The
' blocking method passes its own name and an argument array to the inherited Invoke, then casts
' element 0 of the returned array. The asynchronous overloads lead to one method that stores a
' completion delegate in a field on first use and calls InvokeAsync. When the call ends, the
' matching On...OperationCompleted handler wraps the outcome in typed event args and raises the
' ...Completed event.
Option Strict Off
Option Explicit On

Imports System
Imports System.ComponentModel
Imports System.Data
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace WS_PDV
    
    Partial Public Class WS_PDV
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
        
        ''' <summary>
        ''' Completion callback for TestaNaturezaPrazo. InvokeAsync calls it once when the request
        ''' finishes, fails or is cancelled, passing a completion-args object typed as Object.
        ''' </summary>
        Private Sub OnTestaNaturezaPrazoOperationCompleted(ByVal arg As Object)
            ' TestaNaturezaPrazoCompletedEvent is the backing field Visual Basic generates for the
            ' event, and it is Nothing while no handler is attached. The check skips building
            ' event args that nothing would receive, and the outcome of the call is then dropped.
            If (Not (Me.TestaNaturezaPrazoCompletedEvent) Is Nothing) Then
                ' The callback signature only carries Object, so the argument is cast back to
                ' InvokeCompletedEventArgs. An object of any other type would throw
                ' InvalidCastException here.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' All four parts of the outcome are copied into the operation-specific args. When
                ' Error is set or Cancelled is true, Results holds no service reply, so handlers
                ' must test those two before reading the result.
                RaiseEvent TestaNaturezaPrazoCompleted(Me, New TestaNaturezaPrazoCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/SetaStatusEmitido", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function SetaStatusEmitido(ByVal CodPreVenda As Integer, ByVal CodTerminal As Integer) As String
            ' Invoke looks up this method by the name string through reflection, reads its SOAP
            ' attribute and serializes the array in the order of the method's parameters. If the
            ' method is renamed, the string must change with it, and the array must follow the
            ' signature order. A SOAP fault returned by the server is thrown here as a
            ' SoapException.
            Dim results() As Object = Me.Invoke("SetaStatusEmitido", New Object() {CodPreVenda, CodTerminal})
            ' Element 0 of the returned array is the service's return value. If the reply carries
            ' no value, CType of Nothing gives Nothing, so callers get a null string rather than
            ' an exception.
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Overloads Sub SetaStatusEmitidoAsync(ByVal CodPreVenda As Integer, ByVal CodTerminal As Integer)
            ' Passes Nothing as userState, so the completion args carry no caller state to tell
            ' overlapping SetaStatusEmitido calls apart.
            Me.SetaStatusEmitidoAsync(CodPreVenda, CodTerminal, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub SetaStatusEmitidoAsync(ByVal CodPreVenda As Integer, ByVal CodTerminal As Integer, ByVal userState As Object)
            ' The delegate is built only on the first asynchronous call and then reused by every
            ' later call of this operation on the same proxy instance, so each call does not
            ' allocate a new one.
            If (Me.SetaStatusEmitidoOperationCompleted Is Nothing) Then
                Me.SetaStatusEmitidoOperationCompleted = AddressOf Me.OnSetaStatusEmitidoOperationCompleted
            End If
            ' InvokeAsync returns at once. The stored delegate runs later through the
            ' synchronization context captured at this call, so in a UI application the Completed
            ' event is raised on the thread that started the call. userState comes back unchanged
            ' in the completion args and is also the key that CancelAsync uses to find this call.
            Me.InvokeAsync("SetaStatusEmitido", New Object() {CodPreVenda, CodTerminal}, Me.SetaStatusEmitidoOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Runs after the SetaStatusEmitido request ends. The string sent back by the service
        ''' travels inside Results to the typed args.
        ''' </summary>
        Private Sub OnSetaStatusEmitidoOperationCompleted(ByVal arg As Object)
            ' With no subscriber on SetaStatusEmitidoCompleted nothing is raised, so a caller that
            ' only used the Async method never sees the reply.
            If (Not (Me.SetaStatusEmitidoCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The typed args receive the raw Results array together with Error, Cancelled and
                ' the caller's userState.
                RaiseEvent SetaStatusEmitidoCompleted(Me, New SetaStatusEmitidoCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/CarregaCidades", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function CarregaCidades(ByVal DataUltima As Date) As System.Data.DataSet
            ' DataUltima is sent as the single element of the argument array and is serialized as
            ' an XML date-time value.
            Dim results() As Object = Me.Invoke("CarregaCidades", New Object() {DataUltima})
            ' The DataSet is rebuilt from the SOAP response. A null reply yields Nothing rather
            ' than an empty DataSet, so callers must test for Nothing before reading its tables.
            Return CType(results(0),System.Data.DataSet)
        End Function
        
        '''<remarks/>
        Public Overloads Sub CarregaCidadesAsync(ByVal DataUltima As Date)
            ' Same as the four-argument form of the pattern, with no caller state attached to the
            ' completion.
            Me.CarregaCidadesAsync(DataUltima, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub CarregaCidadesAsync(ByVal DataUltima As Date, ByVal userState As Object)
            ' The CarregaCidades delegate is created on the first call and shared by all later
            ' asynchronous CarregaCidades calls.
            If (Me.CarregaCidadesOperationCompleted Is Nothing) Then
                Me.CarregaCidadesOperationCompleted = AddressOf Me.OnCarregaCidadesOperationCompleted
            End If
            ' The argument array must match the blocking CarregaCidades signature, because
            ' InvokeAsync serializes it the same way Invoke does.
            Me.InvokeAsync("CarregaCidades", New Object() {DataUltima}, Me.CarregaCidadesOperationCompleted, userState)
        End Sub
        
        Private Sub OnCarregaCidadesOperationCompleted(ByVal arg As Object)
            ' Nothing is raised while no handler is attached to CarregaCidadesCompleted.
            If (Not (Me.CarregaCidadesCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The DataSet, if any, is element 0 of invokeArgs.Results. It is only meaningful
                ' when Error is Nothing and Cancelled is False.
                RaiseEvent CarregaCidadesCompleted(Me, New CarregaCidadesCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/CarregaUsuarios", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function CarregaUsuarios(ByVal DataUltima As Date) As System.Data.DataSet
            ' Same single-date request shape as CarregaCidades. The operation name string is what
            ' selects the SOAP action from this method's attribute.
            Dim results() As Object = Me.Invoke("CarregaUsuarios", New Object() {DataUltima})
            ' Returns Nothing when the response has no DataSet.
            Return CType(results(0),System.Data.DataSet)
        End Function
        
        '''<remarks/>
        Public Overloads Sub CarregaUsuariosAsync(ByVal DataUltima As Date)
            Me.CarregaUsuariosAsync(DataUltima, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub CarregaUsuariosAsync(ByVal DataUltima As Date, ByVal userState As Object)
            ' The completion delegate for CarregaUsuarios is created lazily and stored once per
            ' proxy instance.
            If (Me.CarregaUsuariosOperationCompleted Is Nothing) Then
                Me.CarregaUsuariosOperationCompleted = AddressOf Me.OnCarregaUsuariosOperationCompleted
            End If
            ' userState is handed back in CarregaUsuariosCompletedEventArgs, so a caller running
            ' several loads at once can match each completion to its request.
            Me.InvokeAsync("CarregaUsuarios", New Object() {DataUltima}, Me.CarregaUsuariosOperationCompleted, userState)
        End Sub
        
        Private Sub OnCarregaUsuariosOperationCompleted(ByVal arg As Object)
            ' Skips building the event args when CarregaUsuariosCompleted has no subscribers.
            If (Not (Me.CarregaUsuariosCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Forwards the result, error, cancellation flag and caller state to
                ' CarregaUsuariosCompleted handlers.
                RaiseEvent CarregaUsuariosCompleted(Me, New CarregaUsuariosCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/CarregaClientes", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function CarregaClientes(ByVal DataUltima As Date) As System.Data.DataSet
            ' Sends only DataUltima. The call blocks the calling thread until the service replies
            ' or the request fails.
            Dim results() As Object = Me.Invoke("CarregaClientes", New Object() {DataUltima})
            ' A null response gives Nothing, which callers must test before reading tables.
            Return CType(results(0),System.Data.DataSet)
        End Function
        
        '''<remarks/>
        Public Overloads Sub CarregaClientesAsync(ByVal DataUltima As Date)
            Me.CarregaClientesAsync(DataUltima, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub CarregaClientesAsync(ByVal DataUltima As Date, ByVal userState As Object)
            ' The delegate field is reused across calls, so only the first CarregaClientesAsync
            ' call assigns it.
            If (Me.CarregaClientesOperationCompleted Is Nothing) Then
                Me.CarregaClientesOperationCompleted = AddressOf Me.OnCarregaClientesOperationCompleted
            End If
            ' The call is queued and returns at once. The result comes back through
            ' OnCarregaClientesOperationCompleted.
            Me.InvokeAsync("CarregaClientes", New Object() {DataUltima}, Me.CarregaClientesOperationCompleted, userState)
        End Sub
        
        Private Sub OnCarregaClientesOperationCompleted(ByVal arg As Object)
            ' If no handler is attached, the completed CarregaClientes result is dropped.
            If (Not (Me.CarregaClientesCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Handlers must check Error and Cancelled before reading the DataSet out of the
                ' copied Results.
                RaiseEvent CarregaClientesCompleted(Me, New CarregaClientesCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/CarregaClientesCentrosCusto", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function CarregaClientesCentrosCusto(ByVal DataUltima As Date) As System.Data.DataSet
            ' Same one-date shape as the other Carrega calls. The name string must stay equal to
            ' this method's name for Invoke's lookup to succeed.
            Dim results() As Object = Me.Invoke("CarregaClientesCentrosCusto", New Object() {DataUltima})
            Return CType(results(0),System.Data.DataSet)
        End Function
        
        '''<remarks/>
        Public Overloads Sub CarregaClientesCentrosCustoAsync(ByVal DataUltima As Date)
            ' Forwards to the overload with userState, passing Nothing.
            Me.CarregaClientesCentrosCustoAsync(DataUltima, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub CarregaClientesCentrosCustoAsync(ByVal DataUltima As Date, ByVal userState As Object)
            ' Created once per proxy instance and shared by every asynchronous
            ' CarregaClientesCentrosCusto call.
            If (Me.CarregaClientesCentrosCustoOperationCompleted Is Nothing) Then
                Me.CarregaClientesCentrosCustoOperationCompleted = AddressOf Me.OnCarregaClientesCentrosCustoOperationCompleted
            End If
            ' InvokeAsync serializes the one-element array exactly as the blocking form does.
            Me.InvokeAsync("CarregaClientesCentrosCusto", New Object() {DataUltima}, Me.CarregaClientesCentrosCustoOperationCompleted, userState)
        End Sub
        
        Private Sub OnCarregaClientesCentrosCustoOperationCompleted(ByVal arg As Object)
            ' Nothing is raised when CarregaClientesCentrosCustoCompleted has no subscribers.
            If (Not (Me.CarregaClientesCentrosCustoCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Copies the outcome into CarregaClientesCentrosCustoCompletedEventArgs for the
                ' event handlers.
                RaiseEvent CarregaClientesCentrosCustoCompleted(Me, New CarregaClientesCentrosCustoCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/CarregaFuncionarios", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function CarregaFuncionarios(ByVal DataUltima As Date) As System.Data.DataSet
            ' Blocks until the CarregaFuncionarios reply arrives. A server fault is thrown here as
            ' a SoapException.
            Dim results() As Object = Me.Invoke("CarregaFuncionarios", New Object() {DataUltima})
            ' Casts element 0 of the response to DataSet. It is Nothing when the service sent no
            ' value.
            Return CType(results(0),System.Data.DataSet)
        End Function
        
        '''<remarks/>
        Public Overloads Sub CarregaFuncionariosAsync(ByVal DataUltima As Date)
            ' Passes Nothing as userState.
            Me.CarregaFuncionariosAsync(DataUltima, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub CarregaFuncionariosAsync(ByVal DataUltima As Date, ByVal userState As Object)
            ' The delegate is created lazily and reused for all later CarregaFuncionariosAsync
            ' calls on this instance.
            If (Me.CarregaFuncionariosOperationCompleted Is Nothing) Then
                Me.CarregaFuncionariosOperationCompleted = AddressOf Me.OnCarregaFuncionariosOperationCompleted
            End If
            ' Queues the request and returns. Completion runs
            ' OnCarregaFuncionariosOperationCompleted through the captured synchronization
            ' context.
            Me.InvokeAsync("CarregaFuncionarios", New Object() {DataUltima}, Me.CarregaFuncionariosOperationCompleted, userState)
        End Sub
        
        Private Sub OnCarregaFuncionariosOperationCompleted(ByVal arg As Object)
            ' Skips raising when CarregaFuncionariosCompleted has no handler.
            If (Not (Me.CarregaFuncionariosCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The DataSet in Results is usable only when Error is Nothing and Cancelled is
                ' False.
                RaiseEvent CarregaFuncionariosCompleted(Me, New CarregaFuncionariosCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/CarregaICMUF", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function CarregaICMUF(ByVal DataUltima As Date) As System.Data.DataSet
            ' Sends DataUltima alone. The operation name string drives both the reflection lookup
            ' and the SOAP action.
            Dim results() As Object = Me.Invoke("CarregaICMUF", New Object() {DataUltima})
            ' Returns Nothing for an empty reply.
            Return CType(results(0),System.Data.DataSet)
        End Function
        
        '''<remarks/>
        Public Overloads Sub CarregaICMUFAsync(ByVal DataUltima As Date)
            ' Forwards with Nothing as userState.
            Me.CarregaICMUFAsync(DataUltima, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub CarregaICMUFAsync(ByVal DataUltima As Date, ByVal userState As Object)
            ' The CarregaICMUF completion delegate is created on the first call and then kept.
            If (Me.CarregaICMUFOperationCompleted Is Nothing) Then
                Me.CarregaICMUFOperationCompleted = AddressOf Me.OnCarregaICMUFOperationCompleted
            End If
            ' Same argument order as the blocking CarregaICMUF.
            Me.InvokeAsync("CarregaICMUF", New Object() {DataUltima}, Me.CarregaICMUFOperationCompleted, userState)
        End Sub
        
        Private Sub OnCarregaICMUFOperationCompleted(ByVal arg As Object)
            ' Drops the completion when no handler is attached to CarregaICMUFCompleted.
            If (Not (Me.CarregaICMUFCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Passes the raw Results array and status flags into
                ' CarregaICMUFCompletedEventArgs.
                RaiseEvent CarregaICMUFCompleted(Me, New CarregaICMUFCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/CarregaNaturezas", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function CarregaNaturezas(ByVal DataUltima As Date) As System.Data.DataSet
            ' Sends DataUltima and waits synchronously for the CarregaNaturezas DataSet.
            Dim results() As Object = Me.Invoke("CarregaNaturezas", New Object() {DataUltima})
            ' Nothing when the service returned no DataSet.
            Return CType(results(0),System.Data.DataSet)
        End Function
        
        '''<remarks/>
        Public Overloads Sub CarregaNaturezasAsync(ByVal DataUltima As Date)
            ' Forwards with Nothing as userState.
            Me.CarregaNaturezasAsync(DataUltima, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub CarregaNaturezasAsync(ByVal DataUltima As Date, ByVal userState As Object)
            ' Assigned only once, so every CarregaNaturezasAsync call routes to the same
            ' completion handler.
            If (Me.CarregaNaturezasOperationCompleted Is Nothing) Then
                Me.CarregaNaturezasOperationCompleted = AddressOf Me.OnCarregaNaturezasOperationCompleted
            End If
            ' userState identifies this call in the completion args and in CancelAsync.
            Me.InvokeAsync("CarregaNaturezas", New Object() {DataUltima}, Me.CarregaNaturezasOperationCompleted, userState)
        End Sub
        
        Private Sub OnCarregaNaturezasOperationCompleted(ByVal arg As Object)
            ' No event args are built when CarregaNaturezasCompleted has no subscribers.
            If (Not (Me.CarregaNaturezasCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Handlers receive the DataSet only through the copied Results, after checking
                ' Error and Cancelled.
                RaiseEvent CarregaNaturezasCompleted(Me, New CarregaNaturezasCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/CarregaBandeirasCartao", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function CarregaBandeirasCartao(ByVal DataUltima As Date) As System.Data.DataSet
            ' Blocking call with DataUltima as its only argument. A fault is thrown to the caller
            ' here.
            Dim results() As Object = Me.Invoke("CarregaBandeirasCartao", New Object() {DataUltima})
            ' A missing response value becomes Nothing through CType.
            Return CType(results(0),System.Data.DataSet)
        End Function
        
        '''<remarks/>
        Public Overloads Sub CarregaBandeirasCartaoAsync(ByVal DataUltima As Date)
            ' Forwards with Nothing as userState.
            Me.CarregaBandeirasCartaoAsync(DataUltima, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub CarregaBandeirasCartaoAsync(ByVal DataUltima As Date, ByVal userState As Object)
            ' The delegate is created lazily and kept for later CarregaBandeirasCartaoAsync calls.
            If (Me.CarregaBandeirasCartaoOperationCompleted Is Nothing) Then
                Me.CarregaBandeirasCartaoOperationCompleted = AddressOf Me.OnCarregaBandeirasCartaoOperationCompleted
            End If
            ' Returns immediately. The outcome arrives through
            ' OnCarregaBandeirasCartaoOperationCompleted.
            Me.InvokeAsync("CarregaBandeirasCartao", New Object() {DataUltima}, Me.CarregaBandeirasCartaoOperationCompleted, userState)
        End Sub
        
        Private Sub OnCarregaBandeirasCartaoOperationCompleted(ByVal arg As Object)
            ' Skips the event when it has no handlers.
            If (Not (Me.CarregaBandeirasCartaoCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Copies the outcome for CarregaBandeirasCartaoCompleted subscribers.
                RaiseEvent CarregaBandeirasCartaoCompleted(Me, New CarregaBandeirasCartaoCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/CarregaBancos", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function CarregaBancos(ByVal DataUltima As Date) As System.Data.DataSet
            ' Sends DataUltima. The "CarregaBancos" string must match this method's name for
            ' Invoke to find its SOAP attribute.
            Dim results() As Object = Me.Invoke("CarregaBancos", New Object() {DataUltima})
            ' Returns Nothing when no DataSet came back.
            Return CType(results(0),System.Data.DataSet)
        End Function
        
        '''<remarks/>
        Public Overloads Sub CarregaBancosAsync(ByVal DataUltima As Date)
            ' Forwards with Nothing as userState.
            Me.CarregaBancosAsync(DataUltima, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub CarregaBancosAsync(ByVal DataUltima As Date, ByVal userState As Object)
            ' The CarregaBancos completion delegate is created once per proxy instance.
            If (Me.CarregaBancosOperationCompleted Is Nothing) Then
                Me.CarregaBancosOperationCompleted = AddressOf Me.OnCarregaBancosOperationCompleted
            End If
            ' Serializes the one-element array exactly as the blocking call does.
            Me.InvokeAsync("CarregaBancos", New Object() {DataUltima}, Me.CarregaBancosOperationCompleted, userState)
        End Sub
        
        Private Sub OnCarregaBancosOperationCompleted(ByVal arg As Object)
            ' Raises nothing without subscribers.
            If (Not (Me.CarregaBancosCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The DataSet reaches handlers inside Results, together with the error, cancel and
                ' state values.
                RaiseEvent CarregaBancosCompleted(Me, New CarregaBancosCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/CarregaCentrosCusto", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function CarregaCentrosCusto(ByVal DataUltima As Date) As System.Data.DataSet
            ' Blocking CarregaCentrosCusto request with a single date argument.
            Dim results() As Object = Me.Invoke("CarregaCentrosCusto", New Object() {DataUltima})
            ' Nothing when the service's reply holds no DataSet.
            Return CType(results(0),System.Data.DataSet)
        End Function
        
        '''<remarks/>
        Public Overloads Sub CarregaCentrosCustoAsync(ByVal DataUltima As Date)
            ' Forwards with Nothing as userState.
            Me.CarregaCentrosCustoAsync(DataUltima, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub CarregaCentrosCustoAsync(ByVal DataUltima As Date, ByVal userState As Object)
            ' The delegate is created on first use and reused afterwards.
            If (Me.CarregaCentrosCustoOperationCompleted Is Nothing) Then
                Me.CarregaCentrosCustoOperationCompleted = AddressOf Me.OnCarregaCentrosCustoOperationCompleted
            End If
            ' userState is returned unchanged in CarregaCentrosCustoCompletedEventArgs.
            Me.InvokeAsync("CarregaCentrosCusto", New Object() {DataUltima}, Me.CarregaCentrosCustoOperationCompleted, userState)
        End Sub
        
        Private Sub OnCarregaCentrosCustoOperationCompleted(ByVal arg As Object)
            ' Skips raising when no handler is attached.
            If (Not (Me.CarregaCentrosCustoCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Forwards the full outcome to CarregaCentrosCustoCompleted handlers.
                RaiseEvent CarregaCentrosCustoCompleted(Me, New CarregaCentrosCustoCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/CarregaProdutos", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function CarregaProdutos(ByVal DataUltima As Date, ByVal Grupos() As Object, ByVal codEmpresas As Integer) As System.Data.DataSet
            ' Unlike CarregaEstoque and CarregaPrecos, the parameter order here is date, Grupos,
            ' then codEmpresas, and the array follows that order. Reordering the array without
            ' changing the signature would send values under the wrong parameters. Grupos is
            ' declared as Object(), so each element must be of a type the XML serializer can write
            ' as an untyped item, such as a number or string.
            Dim results() As Object = Me.Invoke("CarregaProdutos", New Object() {DataUltima, Grupos, codEmpresas})
            ' The DataSet is taken from element 0. It is Nothing when the reply has no value.
            Return CType(results(0),System.Data.DataSet)
        End Function
        
        '''<remarks/>
        Public Overloads Sub CarregaProdutosAsync(ByVal DataUltima As Date, ByVal Grupos() As Object, ByVal codEmpresas As Integer)
            ' Forwards with Nothing as userState, keeping the date, Grupos, codEmpresas order.
            Me.CarregaProdutosAsync(DataUltima, Grupos, codEmpresas, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub CarregaProdutosAsync(ByVal DataUltima As Date, ByVal Grupos() As Object, ByVal codEmpresas As Integer, ByVal userState As Object)
            ' The CarregaProdutos delegate is created lazily and shared by all later asynchronous
            ' calls.
            If (Me.CarregaProdutosOperationCompleted Is Nothing) Then
                Me.CarregaProdutosOperationCompleted = AddressOf Me.OnCarregaProdutosOperationCompleted
            End If
            ' The array must keep the same order as the blocking CarregaProdutos, because
            ' InvokeAsync serializes it against that method's signature.
            Me.InvokeAsync("CarregaProdutos", New Object() {DataUltima, Grupos, codEmpresas}, Me.CarregaProdutosOperationCompleted, userState)
        End Sub
        
        Private Sub OnCarregaProdutosOperationCompleted(ByVal arg As Object)
            ' Without a CarregaProdutosCompleted handler, the completed result is discarded.
            If (Not (Me.CarregaProdutosCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Handlers read the DataSet from Results only when Error is Nothing and Cancelled
                ' is False.
                RaiseEvent CarregaProdutosCompleted(Me, New CarregaProdutosCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/CarregaCodigoBarra", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function CarregaCodigoBarra(ByVal DataUltima As Date) As System.Data.DataSet
            ' Sends DataUltima alone and blocks until the CarregaCodigoBarra reply or a SOAP
            ' fault.
            Dim results() As Object = Me.Invoke("CarregaCodigoBarra", New Object() {DataUltima})
            ' A null reply becomes Nothing.
            Return CType(results(0),System.Data.DataSet)
        End Function
        
        '''<remarks/>
        Public Overloads Sub CarregaCodigoBarraAsync(ByVal DataUltima As Date)
            ' Forwards with Nothing as userState.
            Me.CarregaCodigoBarraAsync(DataUltima, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub CarregaCodigoBarraAsync(ByVal DataUltima As Date, ByVal userState As Object)
            ' Assigned once per proxy instance, then reused.
            If (Me.CarregaCodigoBarraOperationCompleted Is Nothing) Then
                Me.CarregaCodigoBarraOperationCompleted = AddressOf Me.OnCarregaCodigoBarraOperationCompleted
            End If
            ' Queues the request. Completion runs OnCarregaCodigoBarraOperationCompleted on the
            ' captured context.
            Me.InvokeAsync("CarregaCodigoBarra", New Object() {DataUltima}, Me.CarregaCodigoBarraOperationCompleted, userState)
        End Sub
        
        Private Sub OnCarregaCodigoBarraOperationCompleted(ByVal arg As Object)
            ' Skips raising when nothing is subscribed.
            If (Not (Me.CarregaCodigoBarraCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Copies the outcome into CarregaCodigoBarraCompletedEventArgs.
                RaiseEvent CarregaCodigoBarraCompleted(Me, New CarregaCodigoBarraCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/CarregaEstoque", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function CarregaEstoque(ByVal DataUltima As Date, ByVal CodEmpresas As Integer, ByVal Grupos() As Object) As System.Data.DataSet
            ' Here the order is date, CodEmpresas, then Grupos, the reverse of CarregaProdutos for
            ' the last two. Callers moving between these methods must not reuse the same argument
            ' order. The Object() array follows the same serialization rule as in CarregaProdutos.
            Dim results() As Object = Me.Invoke("CarregaEstoque", New Object() {DataUltima, CodEmpresas, Grupos})
            ' Returns the DataSet from element 0, or Nothing.
            Return CType(results(0),System.Data.DataSet)
        End Function
        
        '''<remarks/>
        Public Overloads Sub CarregaEstoqueAsync(ByVal DataUltima As Date, ByVal CodEmpresas As Integer, ByVal Grupos() As Object)
            ' Forwards with Nothing as userState, keeping the date, CodEmpresas, Grupos order.
            Me.CarregaEstoqueAsync(DataUltima, CodEmpresas, Grupos, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub CarregaEstoqueAsync(ByVal DataUltima As Date, ByVal CodEmpresas As Integer, ByVal Grupos() As Object, ByVal userState As Object)
            ' The CarregaEstoque completion delegate is created once and reused.
            If (Me.CarregaEstoqueOperationCompleted Is Nothing) Then
                Me.CarregaEstoqueOperationCompleted = AddressOf Me.OnCarregaEstoqueOperationCompleted
            End If
            ' The array order matches the blocking CarregaEstoque signature, which InvokeAsync
            ' uses for serialization.
            Me.InvokeAsync("CarregaEstoque", New Object() {DataUltima, CodEmpresas, Grupos}, Me.CarregaEstoqueOperationCompleted, userState)
        End Sub
        
        Private Sub OnCarregaEstoqueOperationCompleted(ByVal arg As Object)
            ' No event is raised without subscribers.
            If (Not (Me.CarregaEstoqueCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Handlers must check Error and Cancelled before taking the DataSet from Results.
                RaiseEvent CarregaEstoqueCompleted(Me, New CarregaEstoqueCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/CarregaPrecos", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function CarregaPrecos(ByVal DataUltima As Date, ByVal CodEmpresas As Integer, ByVal Grupos() As Object) As System.Data.DataSet
            ' Same argument order as CarregaEstoque: date, CodEmpresas, Grupos.
            Dim results() As Object = Me.Invoke("CarregaPrecos", New Object() {DataUltima, CodEmpresas, Grupos})
            ' Nothing when the service returned no DataSet.
            Return CType(results(0),System.Data.DataSet)
        End Function
        
        '''<remarks/>
        Public Overloads Sub CarregaPrecosAsync(ByVal DataUltima As Date, ByVal CodEmpresas As Integer, ByVal Grupos() As Object)
            ' Forwards with Nothing as userState.
            Me.CarregaPrecosAsync(DataUltima, CodEmpresas, Grupos, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub CarregaPrecosAsync(ByVal DataUltima As Date, ByVal CodEmpresas As Integer, ByVal Grupos() As Object, ByVal userState As Object)
            ' The delegate is created lazily on the first CarregaPrecosAsync call.
            If (Me.CarregaPrecosOperationCompleted Is Nothing) Then
                Me.CarregaPrecosOperationCompleted = AddressOf Me.OnCarregaPrecosOperationCompleted
            End If
            ' userState comes back in CarregaPrecosCompletedEventArgs and identifies the call for
            ' CancelAsync.
            Me.InvokeAsync("CarregaPrecos", New Object() {DataUltima, CodEmpresas, Grupos}, Me.CarregaPrecosOperationCompleted, userState)
        End Sub
        
        Private Sub OnCarregaPrecosOperationCompleted(ByVal arg As Object)
            ' Skips building the args when no handler is attached.
            If (Not (Me.CarregaPrecosCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Forwards the outcome to CarregaPrecosCompleted subscribers.
                RaiseEvent CarregaPrecosCompleted(Me, New CarregaPrecosCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/CarregaRegrasPromocoes", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function CarregaRegrasPromocoes(ByVal DataUltima As Date, ByVal CodEmpresas As Integer) As System.Data.DataSet
            ' Two-argument request with DataUltima and CodEmpresas, serialized in that order.
            Dim results() As Object = Me.Invoke("CarregaRegrasPromocoes", New Object() {DataUltima, CodEmpresas})
            ' Returns Nothing when no DataSet came back.
            Return CType(results(0),System.Data.DataSet)
        End Function
        
        '''<remarks/>
        Public Overloads Sub CarregaRegrasPromocoesAsync(ByVal DataUltima As Date, ByVal CodEmpresas As Integer)
            ' Forwards with Nothing as userState.
            Me.CarregaRegrasPromocoesAsync(DataUltima, CodEmpresas, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub CarregaRegrasPromocoesAsync(ByVal DataUltima As Date, ByVal CodEmpresas As Integer, ByVal userState As Object)
            ' The CarregaRegrasPromocoes delegate is created on first use and kept for the proxy's
            ' lifetime.
            If (Me.CarregaRegrasPromocoesOperationCompleted Is Nothing) Then
                Me.CarregaRegrasPromocoesOperationCompleted = AddressOf Me.OnCarregaRegrasPromocoesOperationCompleted
            End If
            ' Queues the request with the same two-element array as the blocking form.
            Me.InvokeAsync("CarregaRegrasPromocoes", New Object() {DataUltima, CodEmpresas}, Me.CarregaRegrasPromocoesOperationCompleted, userState)
        End Sub
        
        Private Sub OnCarregaRegrasPromocoesOperationCompleted(ByVal arg As Object)
            ' Drops the result when CarregaRegrasPromocoesCompleted has no handler.
            If (Not (Me.CarregaRegrasPromocoesCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Handlers receive the DataSet inside Results, valid only when Error is Nothing
                ' and Cancelled is False.
                RaiseEvent CarregaRegrasPromocoesCompleted(Me, New CarregaRegrasPromocoesCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
    End Class
    
End Namespace
