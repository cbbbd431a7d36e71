' Client proxy for a SOAP back end, covering customer lookups and credit checks, a
' release-password check, user permission checks, an EFD ICMS 1300 dataset upload, and the
' cash-register cycle of opening, supplying, withdrawing and closing. Most operations come as a
' set: a blocking method that calls Invoke and casts the first result, a pair of Async overloads
' where the shorter one forwards Nothing as userState, and a private callback that repackages
' InvokeCompletedEventArgs into an operation-specific event. The state shared across calls is one
' lazily created completion delegate per operation, plus the AuthenticationValue member that the
' header attribute sends with each request. The client enforces no call order, so any sequencing
' between opening, moving money and closing is decided on the server.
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
        ''' Starts DadosCliente without blocking the caller. Only CodClientes is placed in the
        ''' argument array, and the answer arrives later through the DadosClienteCompleted event.
        ''' </summary>
        Public Overloads Sub DadosClienteAsync(ByVal CodClientes As Integer, ByVal userState As Object)
            ' The completion delegate is created once per proxy instance and then reused. Later
            ' async calls to this operation skip this branch, and the field stays set for the
            ' lifetime of the proxy.
            If (Me.DadosClienteOperationCompleted Is Nothing) Then
                Me.DadosClienteOperationCompleted = AddressOf Me.OnDadosClienteOperationCompleted
            End If
            ' InvokeAsync returns at once. userState identifies the pending call: a non-null state
            ' that is already pending makes InvokeAsync throw, and CancelAsync(userState) cancels
            ' by it. Nothing lets calls overlap, but their completions can't then be told apart.
            Me.InvokeAsync("DadosCliente", New Object() {CodClientes}, Me.DadosClienteOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' InvokeAsync calls this when the request ends. It runs on the synchronization context
        ''' captured when the call started, so in a Windows Forms client the handlers run on the UI
        ''' thread.
        ''' </summary>
        Private Sub OnDadosClienteOperationCompleted(ByVal arg As Object)
            ' DadosClienteCompletedEvent is the hidden delegate field that VB creates for the
            ' DadosClienteCompleted event. When no handler is attached it is Nothing, so the
            ' response is dropped without building any event args.
            If (Not (Me.DadosClienteCompletedEvent) Is Nothing) Then
                ' InvokeAsync hands the callback an InvokeCompletedEventArgs. A server fault or
                ' transport failure arrives in its Error property instead of being thrown on this
                ' path.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Results, Error, Cancelled and UserState are passed through unchanged into the
                ' typed args. A handler should look at Error and Cancelled before using the
                ' result, and can compare UserState to find the call that started it.
                RaiseEvent DadosClienteCompleted(Me, New DadosClienteCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' The SoapHeader attribute makes the proxy serialize the AuthenticationValue member as a
        ''' header on this request. Literal with Wrapped means the arguments travel as child
        ''' elements of a RetornaStatusCliente element in the tempuri.org namespace. The server
        ''' dispatches on the action string.
        ''' </summary>
        <System.Web.Services.Protocols.SoapHeaderAttribute("AuthenticationValue"),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/RetornaStatusCliente", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function RetornaStatusCliente(ByVal codClientes As Integer, ByVal ValorVenda As Decimal) As Integer
            ' Invoke blocks until the response is parsed. Failures surface as exceptions rather
            ' than as return values: SoapException for a server fault, WebException for transport
            ' errors. results(0) holds the method's return value.
            Dim results() As Object = Me.Invoke("RetornaStatusCliente", New Object() {codClientes, ValorVenda})
            ' The serializer reads the return element using this method's declared Integer return
            ' type, so the CType here only unboxes a value that is already an Integer.
            Return CType(results(0),Integer)
        End Function
        
        ''' <summary>
        ''' Shorthand overload that passes Nothing as userState. Several calls made through it can
        ''' be pending at once, but none of them can be singled out for CancelAsync.
        ''' </summary>
        Public Overloads Sub RetornaStatusClienteAsync(ByVal codClientes As Integer, ByVal ValorVenda As Decimal)
            Me.RetornaStatusClienteAsync(codClientes, ValorVenda, Nothing)
        End Sub
        
        Public Overloads Sub RetornaStatusClienteAsync(ByVal codClientes As Integer, ByVal ValorVenda As Decimal, ByVal userState As Object)
            If (Me.RetornaStatusClienteOperationCompleted Is Nothing) Then
                Me.RetornaStatusClienteOperationCompleted = AddressOf Me.OnRetornaStatusClienteOperationCompleted
            End If
            ' The argument order must match the blocking RetornaStatusClienteAsync counterpart's
            ' parameters: values are assigned by position, so swapping codClientes and ValorVenda
            ' would bind them to the wrong server parameters.
            Me.InvokeAsync("RetornaStatusCliente", New Object() {codClientes, ValorVenda}, Me.RetornaStatusClienteOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Same repackaging as the other callbacks. The typed RetornaStatusCliente args carry the
        ''' raw Results array, whose first slot holds the Integer status.
        ''' </summary>
        Private Sub OnRetornaStatusClienteOperationCompleted(ByVal arg As Object)
            If (Not (Me.RetornaStatusClienteCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent RetornaStatusClienteCompleted(Me, New RetornaStatusClienteCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Takes the same customer code and sale value as RetornaStatusCliente but returns a
        ''' Decimal. Both go through the same header and wrapped-literal request format.
        ''' </summary>
        <System.Web.Services.Protocols.SoapHeaderAttribute("AuthenticationValue"),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/RetornaLimiteCredito", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function RetornaLimiteCredito(ByVal codClientes As Integer, ByVal ValorVenda As Decimal) As Decimal
            Dim results() As Object = Me.Invoke("RetornaLimiteCredito", New Object() {codClientes, ValorVenda})
            ' The xs:decimal return is read into a Decimal, so money amounts keep exact cents. For
            ' example, 150.10 comes back as 150.10, with no binary floating-point rounding.
            Return CType(results(0),Decimal)
        End Function
        
        Public Overloads Sub RetornaLimiteCreditoAsync(ByVal codClientes As Integer, ByVal ValorVenda As Decimal)
            Me.RetornaLimiteCreditoAsync(codClientes, ValorVenda, Nothing)
        End Sub
        
        Public Overloads Sub RetornaLimiteCreditoAsync(ByVal codClientes As Integer, ByVal ValorVenda As Decimal, ByVal userState As Object)
            If (Me.RetornaLimiteCreditoOperationCompleted Is Nothing) Then
                Me.RetornaLimiteCreditoOperationCompleted = AddressOf Me.OnRetornaLimiteCreditoOperationCompleted
            End If
            Me.InvokeAsync("RetornaLimiteCredito", New Object() {codClientes, ValorVenda}, Me.RetornaLimiteCreditoOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Raises RetornaLimiteCreditoCompleted only when a handler exists. The Decimal result
        ''' stays boxed in Results until the typed args unpack it.
        ''' </summary>
        Private Sub OnRetornaLimiteCreditoOperationCompleted(ByVal arg As Object)
            If (Not (Me.RetornaLimiteCreditoCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent RetornaLimiteCreditoCompleted(Me, New RetornaLimiteCreditoCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Sends three integers by position: the customer code, a late-payment tolerance and a
        ''' tolerance-type code. The proxy does no range checking, so zero or negative values reach
        ''' the server unchanged.
        ''' </summary>
        <System.Web.Services.Protocols.SoapHeaderAttribute("AuthenticationValue"),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/RetornaSaldoDevedor", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function RetornaSaldoDevedor(ByVal CodClientes As Integer, ByVal ToleranciaAtrazoTitulos As Integer, ByVal tipoDiasToleranciaAtrasoTitulos As Integer) As Decimal
            ' The argument array order must match the server's parameter order. For example,
            ' CodClientes 10, tolerance 5 and type 1 are sent as the first, second and third
            ' wrapped elements.
            Dim results() As Object = Me.Invoke("RetornaSaldoDevedor", New Object() {CodClientes, ToleranciaAtrazoTitulos, tipoDiasToleranciaAtrasoTitulos})
            Return CType(results(0),Decimal)
        End Function
        
        Public Overloads Sub RetornaSaldoDevedorAsync(ByVal CodClientes As Integer, ByVal ToleranciaAtrazoTitulos As Integer, ByVal tipoDiasToleranciaAtrasoTitulos As Integer)
            Me.RetornaSaldoDevedorAsync(CodClientes, ToleranciaAtrazoTitulos, tipoDiasToleranciaAtrasoTitulos, Nothing)
        End Sub
        
        Public Overloads Sub RetornaSaldoDevedorAsync(ByVal CodClientes As Integer, ByVal ToleranciaAtrazoTitulos As Integer, ByVal tipoDiasToleranciaAtrasoTitulos As Integer, ByVal userState As Object)
            If (Me.RetornaSaldoDevedorOperationCompleted Is Nothing) Then
                Me.RetornaSaldoDevedorOperationCompleted = AddressOf Me.OnRetornaSaldoDevedorOperationCompleted
            End If
            ' The async path builds the same three-element array as the blocking call. Any change
            ' to the parameter list has to be made in both places, or the two paths will send
            ' different requests.
            Me.InvokeAsync("RetornaSaldoDevedor", New Object() {CodClientes, ToleranciaAtrazoTitulos, tipoDiasToleranciaAtrasoTitulos}, Me.RetornaSaldoDevedorOperationCompleted, userState)
        End Sub
        
        Private Sub OnRetornaSaldoDevedorOperationCompleted(ByVal arg As Object)
            If (Not (Me.RetornaSaldoDevedorCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent RetornaSaldoDevedorCompleted(Me, New RetornaSaldoDevedorCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Sends the login and password strings in the SOAP body exactly as given. No trimming,
        ''' hashing or null check happens on this side, and the Integer result is returned for the
        ''' caller to interpret.
        ''' </summary>
        <System.Web.Services.Protocols.SoapHeaderAttribute("AuthenticationValue"),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/VerificaSenhaLiberacao", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function VerificaSenhaLiberacao(ByVal Login As String, ByVal Senha As String) As Integer
            ' On failure Invoke throws, so an Integer result only comes back after the server
            ' produced an answer. A wrong password, for instance, is reported through the returned
            ' number, not through an exception.
            Dim results() As Object = Me.Invoke("VerificaSenhaLiberacao", New Object() {Login, Senha})
            Return CType(results(0),Integer)
        End Function
        
        Public Overloads Sub VerificaSenhaLiberacaoAsync(ByVal Login As String, ByVal Senha As String)
            Me.VerificaSenhaLiberacaoAsync(Login, Senha, Nothing)
        End Sub
        
        Public Overloads Sub VerificaSenhaLiberacaoAsync(ByVal Login As String, ByVal Senha As String, ByVal userState As Object)
            If (Me.VerificaSenhaLiberacaoOperationCompleted Is Nothing) Then
                Me.VerificaSenhaLiberacaoOperationCompleted = AddressOf Me.OnVerificaSenhaLiberacaoOperationCompleted
            End If
            ' The login and password sit in the argument array until the request is serialized.
            ' userState has the same uniqueness rule here as in every InvokeAsync call.
            Me.InvokeAsync("VerificaSenhaLiberacao", New Object() {Login, Senha}, Me.VerificaSenhaLiberacaoOperationCompleted, userState)
        End Sub
        
        Private Sub OnVerificaSenhaLiberacaoOperationCompleted(ByVal arg As Object)
            If (Not (Me.VerificaSenhaLiberacaoCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent VerificaSenhaLiberacaoCompleted(Me, New VerificaSenhaLiberacaoCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Fetches a DataSet filtered by three integer codes. The response carries a schema and
        ''' data, which the DataSet's own XML serialization rebuilds into a new instance that the
        ''' caller then owns.
        ''' </summary>
        <System.Web.Services.Protocols.SoapHeaderAttribute("AuthenticationValue"),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/RetornaNaturezas", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function RetornaNaturezas(ByVal Cod As Integer, ByVal CodEmpresas As Integer, ByVal CodUsuarios As Integer) As System.Data.DataSet
            Dim results() As Object = Me.Invoke("RetornaNaturezas", New Object() {Cod, CodEmpresas, CodUsuarios})
            ' CType on a Nothing result gives Nothing, so if the server sends no DataSet the
            ' caller receives Nothing and must test for it before reading tables.
            Return CType(results(0),System.Data.DataSet)
        End Function
        
        Public Overloads Sub RetornaNaturezasAsync(ByVal Cod As Integer, ByVal CodEmpresas As Integer, ByVal CodUsuarios As Integer)
            Me.RetornaNaturezasAsync(Cod, CodEmpresas, CodUsuarios, Nothing)
        End Sub
        
        Public Overloads Sub RetornaNaturezasAsync(ByVal Cod As Integer, ByVal CodEmpresas As Integer, ByVal CodUsuarios As Integer, ByVal userState As Object)
            If (Me.RetornaNaturezasOperationCompleted Is Nothing) Then
                Me.RetornaNaturezasOperationCompleted = AddressOf Me.OnRetornaNaturezasOperationCompleted
            End If
            Me.InvokeAsync("RetornaNaturezas", New Object() {Cod, CodEmpresas, CodUsuarios}, Me.RetornaNaturezasOperationCompleted, userState)
        End Sub
        
        Private Sub OnRetornaNaturezasOperationCompleted(ByVal arg As Object)
            If (Not (Me.RetornaNaturezasCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent RetornaNaturezasCompleted(Me, New RetornaNaturezasCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Single-argument variant: only Cod is sent, and a DataSet comes back through the same
        ''' deserialization as RetornaNaturezas.
        ''' </summary>
        <System.Web.Services.Protocols.SoapHeaderAttribute("AuthenticationValue"),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/RetornaCondicoes", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function RetornaCondicoes(ByVal Cod As Integer) As System.Data.DataSet
            Dim results() As Object = Me.Invoke("RetornaCondicoes", New Object() {Cod})
            Return CType(results(0),System.Data.DataSet)
        End Function
        
        Public Overloads Sub RetornaCondicoesAsync(ByVal Cod As Integer)
            Me.RetornaCondicoesAsync(Cod, Nothing)
        End Sub
        
        Public Overloads Sub RetornaCondicoesAsync(ByVal Cod As Integer, ByVal userState As Object)
            If (Me.RetornaCondicoesOperationCompleted Is Nothing) Then
                Me.RetornaCondicoesOperationCompleted = AddressOf Me.OnRetornaCondicoesOperationCompleted
            End If
            Me.InvokeAsync("RetornaCondicoes", New Object() {Cod}, Me.RetornaCondicoesOperationCompleted, userState)
        End Sub
        
        Private Sub OnRetornaCondicoesOperationCompleted(ByVal arg As Object)
            If (Not (Me.RetornaCondicoesCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent RetornaCondicoesCompleted(Me, New RetornaCondicoesCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Passes one integer code and two free-text strings by position. Whatever filtering or
        ''' matching they drive happens on the server, because the proxy only forwards them.
        ''' </summary>
        <System.Web.Services.Protocols.SoapHeaderAttribute("AuthenticationValue"),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/RetornaClientes", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function RetornaClientes(ByVal CodClientes As Integer, ByVal Descricao As String, ByVal Qualquer As String) As System.Data.DataSet
            ' The three values are boxed in CodClientes, Descricao, Qualquer order. A Nothing
            ' result casts to a Nothing DataSet rather than throwing.
            Dim results() As Object = Me.Invoke("RetornaClientes", New Object() {CodClientes, Descricao, Qualquer})
            Return CType(results(0),System.Data.DataSet)
        End Function
        
        Public Overloads Sub RetornaClientesAsync(ByVal CodClientes As Integer, ByVal Descricao As String, ByVal Qualquer As String)
            Me.RetornaClientesAsync(CodClientes, Descricao, Qualquer, Nothing)
        End Sub
        
        Public Overloads Sub RetornaClientesAsync(ByVal CodClientes As Integer, ByVal Descricao As String, ByVal Qualquer As String, ByVal userState As Object)
            If (Me.RetornaClientesOperationCompleted Is Nothing) Then
                Me.RetornaClientesOperationCompleted = AddressOf Me.OnRetornaClientesOperationCompleted
            End If
            Me.InvokeAsync("RetornaClientes", New Object() {CodClientes, Descricao, Qualquer}, Me.RetornaClientesOperationCompleted, userState)
        End Sub
        
        Private Sub OnRetornaClientesOperationCompleted(ByVal arg As Object)
            If (Not (Me.RetornaClientesCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent RetornaClientesCompleted(Me, New RetornaClientesCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Uploads an entire DataSet in one request body. Its schema and rows are all serialized,
        ''' so request size and upload time grow with the row count.
        ''' </summary>
        <System.Web.Services.Protocols.SoapHeaderAttribute("AuthenticationValue"),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GravaEFDICMS1300", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GravaEFDICMS1300(ByVal dsEFDCIMS As System.Data.DataSet) As String
            ' The server's answer comes back as text. Success or failure of the upload has to be
            ' read from that string, unless Invoke throws first on a fault.
            Dim results() As Object = Me.Invoke("GravaEFDICMS1300", New Object() {dsEFDCIMS})
            Return CType(results(0),String)
        End Function
        
        Public Overloads Sub GravaEFDICMS1300Async(ByVal dsEFDCIMS As System.Data.DataSet)
            Me.GravaEFDICMS1300Async(dsEFDCIMS, Nothing)
        End Sub
        
        Public Overloads Sub GravaEFDICMS1300Async(ByVal dsEFDCIMS As System.Data.DataSet, ByVal userState As Object)
            If (Me.GravaEFDICMS1300OperationCompleted Is Nothing) Then
                Me.GravaEFDICMS1300OperationCompleted = AddressOf Me.OnGravaEFDICMS1300OperationCompleted
            End If
            Me.InvokeAsync("GravaEFDICMS1300", New Object() {dsEFDCIMS}, Me.GravaEFDICMS1300OperationCompleted, userState)
        End Sub
        
        Private Sub OnGravaEFDICMS1300OperationCompleted(ByVal arg As Object)
            If (Not (Me.GravaEFDICMS1300CompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GravaEFDICMS1300Completed(Me, New GravaEFDICMS1300CompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Returns a String rather than a Boolean, so callers compare the text the server sends for
        ''' the field name, field type and user code they pass in.
        ''' </summary>
        <System.Web.Services.Protocols.SoapHeaderAttribute("AuthenticationValue"),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/VerificaPermissoesUsuario", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function VerificaPermissoesUsuario(ByVal Campo As String, ByVal TipoCampo As String, ByVal CodUsuarios As Integer) As String
            Dim results() As Object = Me.Invoke("VerificaPermissoesUsuario", New Object() {Campo, TipoCampo, CodUsuarios})
            Return CType(results(0),String)
        End Function
        
        Public Overloads Sub VerificaPermissoesUsuarioAsync(ByVal Campo As String, ByVal TipoCampo As String, ByVal CodUsuarios As Integer)
            Me.VerificaPermissoesUsuarioAsync(Campo, TipoCampo, CodUsuarios, Nothing)
        End Sub
        
        Public Overloads Sub VerificaPermissoesUsuarioAsync(ByVal Campo As String, ByVal TipoCampo As String, ByVal CodUsuarios As Integer, ByVal userState As Object)
            If (Me.VerificaPermissoesUsuarioOperationCompleted Is Nothing) Then
                Me.VerificaPermissoesUsuarioOperationCompleted = AddressOf Me.OnVerificaPermissoesUsuarioOperationCompleted
            End If
            ' The argument order Campo, TipoCampo, CodUsuarios follows the blocking method. The
            ' two strings come before the integer, unlike most other calls here.
            Me.InvokeAsync("VerificaPermissoesUsuario", New Object() {Campo, TipoCampo, CodUsuarios}, Me.VerificaPermissoesUsuarioOperationCompleted, userState)
        End Sub
        
        Private Sub OnVerificaPermissoesUsuarioOperationCompleted(ByVal arg As Object)
            If (Not (Me.VerificaPermissoesUsuarioCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent VerificaPermissoesUsuarioCompleted(Me, New VerificaPermissoesUsuarioCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Parameterless call that returns a DataTable instead of a DataSet. Only the
        ''' AuthenticationValue header and the action string identify the request.
        ''' </summary>
        <System.Web.Services.Protocols.SoapHeaderAttribute("AuthenticationValue"),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/RetornaCaixaAberto", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function RetornaCaixaAberto() As System.Data.DataTable
            ' New Object(-1) {} is a zero-length array, because an upper bound of -1 means no
            ' elements. That matches a server method with no parameters.
            Dim results() As Object = Me.Invoke("RetornaCaixaAberto", New Object(-1) {})
            ' The DataTable is rebuilt from the response's schema and data. A Nothing result stays
            ' Nothing after CType.
            Return CType(results(0),System.Data.DataTable)
        End Function
        
        Public Overloads Sub RetornaCaixaAbertoAsync()
            Me.RetornaCaixaAbertoAsync(Nothing)
        End Sub
        
        Public Overloads Sub RetornaCaixaAbertoAsync(ByVal userState As Object)
            If (Me.RetornaCaixaAbertoOperationCompleted Is Nothing) Then
                Me.RetornaCaixaAbertoOperationCompleted = AddressOf Me.OnRetornaCaixaAbertoOperationCompleted
            End If
            ' The async path sends the same empty argument array. userState is the only way to
            ' tell separate pending RetornaCaixaAberto calls apart.
            Me.InvokeAsync("RetornaCaixaAberto", New Object(-1) {}, Me.RetornaCaixaAbertoOperationCompleted, userState)
        End Sub
        
        Private Sub OnRetornaCaixaAbertoOperationCompleted(ByVal arg As Object)
            If (Not (Me.RetornaCaixaAbertoCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent RetornaCaixaAbertoCompleted(Me, New RetornaCaixaAbertoCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Sends a company code, a bank code and an opening amount, and returns the server's text
        ''' reply. Suprimento, Sangria and FecharCaixa take a CodFinanceiroBancosCaixaFechamento
        ''' integer instead, so callers must obtain that key separately.
        ''' </summary>
        <System.Web.Services.Protocols.SoapHeaderAttribute("AuthenticationValue"),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/AbrirCaixa", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function AbrirCaixa(ByVal CodEmpresas As Integer, ByVal CodBancos As Integer, ByVal Valor As Decimal) As String
            Dim results() As Object = Me.Invoke("AbrirCaixa", New Object() {CodEmpresas, CodBancos, Valor})
            Return CType(results(0),String)
        End Function
        
        Public Overloads Sub AbrirCaixaAsync(ByVal CodEmpresas As Integer, ByVal CodBancos As Integer, ByVal Valor As Decimal)
            Me.AbrirCaixaAsync(CodEmpresas, CodBancos, Valor, Nothing)
        End Sub
        
        Public Overloads Sub AbrirCaixaAsync(ByVal CodEmpresas As Integer, ByVal CodBancos As Integer, ByVal Valor As Decimal, ByVal userState As Object)
            If (Me.AbrirCaixaOperationCompleted Is Nothing) Then
                Me.AbrirCaixaOperationCompleted = AddressOf Me.OnAbrirCaixaOperationCompleted
            End If
            Me.InvokeAsync("AbrirCaixa", New Object() {CodEmpresas, CodBancos, Valor}, Me.AbrirCaixaOperationCompleted, userState)
        End Sub
        
        Private Sub OnAbrirCaixaOperationCompleted(ByVal arg As Object)
            If (Not (Me.AbrirCaixaCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent AbrirCaixaCompleted(Me, New AbrirCaixaCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Posts a movement of Valor against the register record identified by
        ''' CodFinanceiroBancosCaixaFechamento. Observacao and the TipoLancamento code go through
        ''' unchanged, and the result is text.
        ''' </summary>
        <System.Web.Services.Protocols.SoapHeaderAttribute("AuthenticationValue"),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/Suprimento", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function Suprimento(ByVal CodFinanceiroBancosCaixaFechamento As Integer, ByVal Valor As Decimal, ByVal Observacao As String, ByVal TipoLancamento As Integer) As String
            ' The four arguments are positional. Putting TipoLancamento before Observacao would
            ' fail when the value is serialized against the expected parameter types, or bind the
            ' values to the wrong fields.
            Dim results() As Object = Me.Invoke("Suprimento", New Object() {CodFinanceiroBancosCaixaFechamento, Valor, Observacao, TipoLancamento})
            Return CType(results(0),String)
        End Function
        
        Public Overloads Sub SuprimentoAsync(ByVal CodFinanceiroBancosCaixaFechamento As Integer, ByVal Valor As Decimal, ByVal Observacao As String, ByVal TipoLancamento As Integer)
            Me.SuprimentoAsync(CodFinanceiroBancosCaixaFechamento, Valor, Observacao, TipoLancamento, Nothing)
        End Sub
        
        Public Overloads Sub SuprimentoAsync(ByVal CodFinanceiroBancosCaixaFechamento As Integer, ByVal Valor As Decimal, ByVal Observacao As String, ByVal TipoLancamento As Integer, ByVal userState As Object)
            If (Me.SuprimentoOperationCompleted Is Nothing) Then
                Me.SuprimentoOperationCompleted = AddressOf Me.OnSuprimentoOperationCompleted
            End If
            Me.InvokeAsync("Suprimento", New Object() {CodFinanceiroBancosCaixaFechamento, Valor, Observacao, TipoLancamento}, Me.SuprimentoOperationCompleted, userState)
        End Sub
        
        Private Sub OnSuprimentoOperationCompleted(ByVal arg As Object)
            If (Not (Me.SuprimentoCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent SuprimentoCompleted(Me, New SuprimentoCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Extends the Suprimento argument list with a ModoImpressao value and a copy count.
        ''' ModoImpressao is serialized according to its declared type, and the copy count is sent
        ''' without validation.
        ''' </summary>
        <System.Web.Services.Protocols.SoapHeaderAttribute("AuthenticationValue"),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/Sangria", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function Sangria(ByVal CodFinanceiroBancosCaixaFechamento As Integer, ByVal Valor As Decimal, ByVal Observacao As String, ByVal TipoLancamento As Integer, ByVal ModoImpressao As ModoImpressao, ByVal numeroViasSangria As Integer) As Object
            ' Six arguments are sent in the order declared. The two trailing print-related values
            ' come after the same four that Suprimento uses.
            Dim results() As Object = Me.Invoke("Sangria", New Object() {CodFinanceiroBancosCaixaFechamento, Valor, Observacao, TipoLancamento, ModoImpressao, numeroViasSangria})
            ' The result is not cast because the return type is Object. The serializer yields
            ' whatever runtime type the response describes, so callers must check its type before
            ' using it.
            Return results(0)
        End Function
        
        Public Overloads Sub SangriaAsync(ByVal CodFinanceiroBancosCaixaFechamento As Integer, ByVal Valor As Decimal, ByVal Observacao As String, ByVal TipoLancamento As Integer, ByVal ModoImpressao As ModoImpressao, ByVal numeroViasSangria As Integer)
            Me.SangriaAsync(CodFinanceiroBancosCaixaFechamento, Valor, Observacao, TipoLancamento, ModoImpressao, numeroViasSangria, Nothing)
        End Sub
        
        Public Overloads Sub SangriaAsync(ByVal CodFinanceiroBancosCaixaFechamento As Integer, ByVal Valor As Decimal, ByVal Observacao As String, ByVal TipoLancamento As Integer, ByVal ModoImpressao As ModoImpressao, ByVal numeroViasSangria As Integer, ByVal userState As Object)
            If (Me.SangriaOperationCompleted Is Nothing) Then
                Me.SangriaOperationCompleted = AddressOf Me.OnSangriaOperationCompleted
            End If
            ' The async path passes the same six-element array. SangriaCompletedEventArgs receives
            ' the Object result unconverted inside Results.
            Me.InvokeAsync("Sangria", New Object() {CodFinanceiroBancosCaixaFechamento, Valor, Observacao, TipoLancamento, ModoImpressao, numeroViasSangria}, Me.SangriaOperationCompleted, userState)
        End Sub
        
        Private Sub OnSangriaOperationCompleted(ByVal arg As Object)
            If (Not (Me.SangriaCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent SangriaCompleted(Me, New SangriaCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Takes only the register record key and returns text. No local state changes on the
        ''' proxy, so the same instance can go on to open another register afterwards.
        ''' </summary>
        <System.Web.Services.Protocols.SoapHeaderAttribute("AuthenticationValue"),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/FecharCaixa", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function FecharCaixa(ByVal CodFinanceiroBancosCaixaFechamento As Integer) As String
            ' A failed close surfaces either as an exception from Invoke or as the returned
            ' string. Callers need to handle both.
            Dim results() As Object = Me.Invoke("FecharCaixa", New Object() {CodFinanceiroBancosCaixaFechamento})
            Return CType(results(0),String)
        End Function
        
        Public Overloads Sub FecharCaixaAsync(ByVal CodFinanceiroBancosCaixaFechamento As Integer)
            Me.FecharCaixaAsync(CodFinanceiroBancosCaixaFechamento, Nothing)
        End Sub
        
        Public Overloads Sub FecharCaixaAsync(ByVal CodFinanceiroBancosCaixaFechamento As Integer, ByVal userState As Object)
            If (Me.FecharCaixaOperationCompleted Is Nothing) Then
                Me.FecharCaixaOperationCompleted = AddressOf Me.OnFecharCaixaOperationCompleted
            End If
            Me.InvokeAsync("FecharCaixa", New Object() {CodFinanceiroBancosCaixaFechamento}, Me.FecharCaixaOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' The last of the completion callbacks, built like the others. FecharCaixaCompleted gets
        ''' the text result together with any Error or Cancelled flag from the finished request.
        ''' </summary>
        Private Sub OnFecharCaixaOperationCompleted(ByVal arg As Object)
            If (Not (Me.FecharCaixaCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent FecharCaixaCompleted(Me, New FecharCaixaCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
    End Class
    
End Namespace
