' Client-side SOAP proxy for four remote operations: fetching an employee's password, a card
' brand's instalment options for a company, and clients and employees since a given date. Each
' operation has a blocking form that sends its arguments through Invoke and casts the first
' result. It also has an asynchronous form that starts the call through InvokeAsync and reports
' back through a private completion callback. That callback is created once per operation and
' reused, and it raises the matching Completed event only when a handler is attached.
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
        
        ''' <summary>
        ''' The SoapHeader attribute makes the proxy send the value of the AuthenticationValue
        ''' member as a SOAP header with this request, so it should be assigned before calling.
        ''' </summary>
        <System.Web.Services.Protocols.SoapHeaderAttribute("AuthenticationValue"),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/RetornaSenhaFuncionario", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function RetornaSenhaFuncionario(ByVal CodFuncionarios As Integer) As String
            ' The operation name string must match this method's name so Invoke can find its SOAP
            ' metadata, and the object array must list the arguments in parameter order.
            Dim results() As Object = Me.Invoke("RetornaSenhaFuncionario", New Object() {CodFuncionarios})
            ' Invoke returns the deserialized response parts, and element 0 holds the operation's
            ' return value.
            Return CType(results(0),String)
        End Function
        
        ''' <summary>
        ''' Calls the full overload with Nothing as the user state, so completion handlers cannot
        ''' tell concurrent calls apart by their state.
        ''' </summary>
        Public Overloads Sub RetornaSenhaFuncionarioAsync(ByVal CodFuncionarios As Integer)
            Me.RetornaSenhaFuncionarioAsync(CodFuncionarios, Nothing)
        End Sub
        
        Public Overloads Sub RetornaSenhaFuncionarioAsync(ByVal CodFuncionarios As Integer, ByVal userState As Object)
            ' The callback delegate is created on first use only, and the same instance is passed
            ' to every later asynchronous call of this operation.
            If (Me.RetornaSenhaFuncionarioOperationCompleted Is Nothing) Then
                Me.RetornaSenhaFuncionarioOperationCompleted = AddressOf Me.OnRetornaSenhaFuncionarioOperationCompleted
            End If
            Me.InvokeAsync("RetornaSenhaFuncionario", New Object() {CodFuncionarios}, Me.RetornaSenhaFuncionarioOperationCompleted, userState)
        End Sub
        
        Private Sub OnRetornaSenhaFuncionarioOperationCompleted(ByVal arg As Object)
            ' If no handler is subscribed, the finished call is ignored, including any error it
            ' carried.
            If (Not (Me.RetornaSenhaFuncionarioCompletedEvent) Is Nothing) Then
                ' InvokeAsync hands the callback an InvokeCompletedEventArgs, which carries the
                ' results, error, cancellation flag and caller's state.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' All four values are forwarded, so a handler must check Error and Cancelled
                ' before reading the result.
                RaiseEvent RetornaSenhaFuncionarioCompleted(Me, New RetornaSenhaFuncionarioCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        <System.Web.Services.Protocols.SoapHeaderAttribute("AuthenticationValue"),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/RetornaParcelasCartao", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function RetornaParcelasCartao(ByVal CodBandeirasCartao As Integer, ByVal CodEmpresas As Integer, ByVal UtilizaIntegracaoPOS As Boolean) As System.Data.DataSet
            ' The three arguments are sent in the order card brand code, company code, POS
            ' integration flag, which matches the wrapped request elements.
            Dim results() As Object = Me.Invoke("RetornaParcelasCartao", New Object() {CodBandeirasCartao, CodEmpresas, UtilizaIntegracaoPOS})
            ' The response is deserialized into a DataSet, so the caller receives its own object
            ' graph rather than a live connection.
            Return CType(results(0),System.Data.DataSet)
        End Function
        
        Public Overloads Sub RetornaParcelasCartaoAsync(ByVal CodBandeirasCartao As Integer, ByVal CodEmpresas As Integer, ByVal UtilizaIntegracaoPOS As Boolean)
            Me.RetornaParcelasCartaoAsync(CodBandeirasCartao, CodEmpresas, UtilizaIntegracaoPOS, Nothing)
        End Sub
        
        ''' <summary>
        ''' Same pattern as the password call: reuse the callback, then start the request with the
        ''' caller's state attached.
        ''' </summary>
        Public Overloads Sub RetornaParcelasCartaoAsync(ByVal CodBandeirasCartao As Integer, ByVal CodEmpresas As Integer, ByVal UtilizaIntegracaoPOS As Boolean, ByVal userState As Object)
            If (Me.RetornaParcelasCartaoOperationCompleted Is Nothing) Then
                Me.RetornaParcelasCartaoOperationCompleted = AddressOf Me.OnRetornaParcelasCartaoOperationCompleted
            End If
            Me.InvokeAsync("RetornaParcelasCartao", New Object() {CodBandeirasCartao, CodEmpresas, UtilizaIntegracaoPOS}, Me.RetornaParcelasCartaoOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Runs when the instalment request finishes and turns the generic completion data into
        ''' RetornaParcelasCartaoCompletedEventArgs.
        ''' </summary>
        Private Sub OnRetornaParcelasCartaoOperationCompleted(ByVal arg As Object)
            If (Not (Me.RetornaParcelasCartaoCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent RetornaParcelasCartaoCompleted(Me, New RetornaParcelasCartaoCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        <System.Web.Services.Protocols.SoapHeaderAttribute("AuthenticationValue"),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/CarregaClientes", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function CarregaClientes(ByVal DataUltima As Date) As System.Data.DataSet
            Dim results() As Object = Me.Invoke("CarregaClientes", New Object() {DataUltima})
            Return CType(results(0),System.Data.DataSet)
        End Function
        
        Public Overloads Sub CarregaClientesAsync(ByVal DataUltima As Date)
            Me.CarregaClientesAsync(DataUltima, Nothing)
        End Sub
        
        ''' <summary>
        ''' The userState given here comes back unchanged in the completion event, so a caller can
        ''' match each reply to its request.
        ''' </summary>
        Public Overloads Sub CarregaClientesAsync(ByVal DataUltima As Date, ByVal userState As Object)
            If (Me.CarregaClientesOperationCompleted Is Nothing) Then
                Me.CarregaClientesOperationCompleted = AddressOf Me.OnCarregaClientesOperationCompleted
            End If
            Me.InvokeAsync("CarregaClientes", New Object() {DataUltima}, Me.CarregaClientesOperationCompleted, userState)
        End Sub
        
        Private Sub OnCarregaClientesOperationCompleted(ByVal arg As Object)
            If (Not (Me.CarregaClientesCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The event is raised with this proxy as sender, so one handler can serve several
                ' proxy instances.
                RaiseEvent CarregaClientesCompleted(Me, New CarregaClientesCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        <System.Web.Services.Protocols.SoapHeaderAttribute("AuthenticationValue"),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/CarregaFuncionarios", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function CarregaFuncionarios(ByVal DataUltima As Date) As System.Data.DataSet
            ' The employee call has the same shape as the client call: one Date argument and a
            ' DataSet returned in element 0.
            Dim results() As Object = Me.Invoke("CarregaFuncionarios", New Object() {DataUltima})
            Return CType(results(0),System.Data.DataSet)
        End Function
        
        Public Overloads Sub CarregaFuncionariosAsync(ByVal DataUltima As Date)
            Me.CarregaFuncionariosAsync(DataUltima, Nothing)
        End Sub
        
        Public Overloads Sub CarregaFuncionariosAsync(ByVal DataUltima As Date, ByVal userState As Object)
            If (Me.CarregaFuncionariosOperationCompleted Is Nothing) Then
                Me.CarregaFuncionariosOperationCompleted = AddressOf Me.OnCarregaFuncionariosOperationCompleted
            End If
            ' The request is started here, and the result arrives later through
            ' OnCarregaFuncionariosOperationCompleted on the callback route InvokeAsync chooses.
            Me.InvokeAsync("CarregaFuncionarios", New Object() {DataUltima}, Me.CarregaFuncionariosOperationCompleted, userState)
        End Sub
        
        Private Sub OnCarregaFuncionariosOperationCompleted(ByVal arg As Object)
            ' The handler check is on the event's backing delegate, so an event with no
            ' subscribers is never raised.
            If (Not (Me.CarregaFuncionariosCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent CarregaFuncionariosCompleted(Me, New CarregaFuncionariosCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
    End Class
    
End Namespace
