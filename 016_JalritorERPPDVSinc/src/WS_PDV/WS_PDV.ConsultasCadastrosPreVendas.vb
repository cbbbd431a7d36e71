' Client-side SOAP calls to a remote service for lookup operations such as DadosCliente,
' RetornaAliquotas, RetornaProdutos, RetornaClientes and RetornaPreVendaItens. Each operation has
' a blocking function that passes its arguments in order to the base class Invoke and casts the
' first value of the reply. Each also has a pair of Async overloads that start the same request
' through InvokeAsync. On the Async path, every operation keeps one callback delegate, created on
' first use. That callback repackages the base class's InvokeCompletedEventArgs into the
' operation's own Completed event. Option Strict Off relaxes implicit conversions for the whole
' file, so type mistakes here show up only at run time.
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
        ''' Receives the completion object for a RelatorioHTML request and forwards it as
        ''' RelatorioHTMLCompleted. The typed event arguments are built only when a handler is
        ''' attached.
        ''' </summary>
        Private Sub OnRelatorioHTMLOperationCompleted(ByVal arg As Object)
            ' RelatorioHTMLCompletedEvent is the hidden backing delegate Visual Basic declares for
            ' the RelatorioHTMLCompleted event. When it is Nothing, no handler is listening, so
            ' the cast and the allocation below are skipped.
            If (Not (Me.RelatorioHTMLCompletedEvent) Is Nothing) Then
                ' The argument arrives typed as Object, and CType throws InvalidCastException for
                ' anything that is not InvokeCompletedEventArgs. This method is therefore only
                ' usable as an InvokeAsync completion callback.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Results holds the reply values in declaration order. Error and Cancelled let a
                ' handler tell a failed or cancelled request from a successful one. UserState
                ' hands back whatever the caller supplied when starting the request.
                RaiseEvent RelatorioHTMLCompleted(Me, New RelatorioHTMLCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Document/literal with wrapped parameters: the request body is one element named after
        ''' the operation, with one child per parameter named after that parameter. Renaming
        ''' CodClientes here would change the XML the server receives.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/DadosCliente", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function DadosCliente(ByVal CodClientes As Integer) As System.Data.DataSet
            ' Invoke looks up this method's SOAP metadata by the name string, which must match the
            ' function name. It serialises the array values against the declared parameters in
            ' order, sends the request and blocks until the reply is parsed. A SOAP fault or a
            ' transport failure surfaces here as an exception, never as a return value.
            Dim results() As Object = Me.Invoke("DadosCliente", New Object() {CodClientes})
            ' results(0) is the operation's return value. CType yields Nothing when the reply
            ' carried no DataSet, and throws when the element was read as some other type.
            Return CType(results(0),System.Data.DataSet)
        End Function
        
        ''' <summary>
        ''' Passes Nothing as userState, so DadosClienteCompleted handlers cannot use the state
        ''' object to tell several outstanding DadosCliente calls apart.
        ''' </summary>
        Public Overloads Sub DadosClienteAsync(ByVal CodClientes As Integer)
            Me.DadosClienteAsync(CodClientes, Nothing)
        End Sub
        
        ''' <summary>
        ''' Starts DadosCliente without blocking. The DataSet arrives later through
        ''' DadosClienteCompleted, together with the userState given here.
        ''' </summary>
        Public Overloads Sub DadosClienteAsync(ByVal CodClientes As Integer, ByVal userState As Object)
            ' The callback delegate is created the first time and reused on every later call. All
            ' outstanding DadosCliente requests therefore share one completion routine, and no
            ' delegate is allocated per request.
            If (Me.DadosClienteOperationCompleted Is Nothing) Then
                Me.DadosClienteOperationCompleted = AddressOf Me.OnDadosClienteOperationCompleted
            End If
            ' InvokeAsync returns at once. userState travels with the request and comes back
            ' unchanged in the completion arguments, which is how a handler matches a reply to the
            ' call that started it.
            Me.InvokeAsync("DadosCliente", New Object() {CodClientes}, Me.DadosClienteOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Completion routine for DadosClienteAsync. The first element of Results is the DataSet
        ''' the synchronous DadosCliente would have returned.
        ''' </summary>
        Private Sub OnDadosClienteOperationCompleted(ByVal arg As Object)
            If (Not (Me.DadosClienteCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' A new DadosClienteCompletedEventArgs is built for each completion, so handlers
                ' of one reply never see the values of another.
                RaiseEvent DadosClienteCompleted(Me, New DadosClienteCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' RetornaAliquotas declares no parameters, so the wrapped request is an empty element
        ''' named after the operation.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/RetornaAliquotas", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function RetornaAliquotas() As System.Data.DataSet
            ' New Object(-1) {} is a zero-length array, because Visual Basic array bounds give the
            ' highest index. This matches the empty parameter list of the signature.
            Dim results() As Object = Me.Invoke("RetornaAliquotas", New Object(-1) {})
            ' When the reply has a missing or nil return element, this is Nothing, so callers
            ' should test it before reading its tables.
            Return CType(results(0),System.Data.DataSet)
        End Function
        
        Public Overloads Sub RetornaAliquotasAsync()
            Me.RetornaAliquotasAsync(Nothing)
        End Sub
        
        ''' <summary>
        ''' Same lazy callback set-up as DadosClienteAsync, applied to the RetornaAliquotas
        ''' delegate.
        ''' </summary>
        Public Overloads Sub RetornaAliquotasAsync(ByVal userState As Object)
            If (Me.RetornaAliquotasOperationCompleted Is Nothing) Then
                Me.RetornaAliquotasOperationCompleted = AddressOf Me.OnRetornaAliquotasOperationCompleted
            End If
            ' The empty argument array must stay in step with the synchronous RetornaAliquotas. If
            ' a parameter is added to one path but not the other, the two paths send different
            ' requests.
            Me.InvokeAsync("RetornaAliquotas", New Object(-1) {}, Me.RetornaAliquotasOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Forwards a RetornaAliquotas completion as RetornaAliquotasCompleted, but only when some
        ''' handler has subscribed.
        ''' </summary>
        Private Sub OnRetornaAliquotasOperationCompleted(ByVal arg As Object)
            If (Not (Me.RetornaAliquotasCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent RetornaAliquotasCompleted(Me, New RetornaAliquotasCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Another parameterless operation. The SOAP action string must match the server's
        ''' operation exactly, or the request is rejected.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/RetornaVendedores", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function RetornaVendedores() As System.Data.DataSet
            ' Blocks the calling thread for the whole round trip. RetornaVendedoresAsync avoids
            ' that, and its completion is posted back through the synchronisation context that was
            ' current when the call started.
            Dim results() As Object = Me.Invoke("RetornaVendedores", New Object(-1) {})
            Return CType(results(0),System.Data.DataSet)
        End Function
        
        ''' <summary>
        ''' Shorthand overload: supplies Nothing as the state object.
        ''' </summary>
        Public Overloads Sub RetornaVendedoresAsync()
            Me.RetornaVendedoresAsync(Nothing)
        End Sub
        
        ''' <summary>
        ''' Starts RetornaVendedores in the background. The result is delivered only through
        ''' RetornaVendedoresCompleted.
        ''' </summary>
        Public Overloads Sub RetornaVendedoresAsync(ByVal userState As Object)
            ' The delegate is assigned once and then reused, so later calls skip the allocation.
            If (Me.RetornaVendedoresOperationCompleted Is Nothing) Then
                Me.RetornaVendedoresOperationCompleted = AddressOf Me.OnRetornaVendedoresOperationCompleted
            End If
            Me.InvokeAsync("RetornaVendedores", New Object(-1) {}, Me.RetornaVendedoresOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Completion routine for RetornaVendedores. If no handler has subscribed, the reply is
        ''' discarded without being wrapped.
        ''' </summary>
        Private Sub OnRetornaVendedoresOperationCompleted(ByVal arg As Object)
            If (Not (Me.RetornaVendedoresCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent RetornaVendedoresCompleted(Me, New RetornaVendedoresCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Single integer argument sent as the child element Cod.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/RetornaNaturezas", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function RetornaNaturezas(ByVal Cod As Integer) As System.Data.DataSet
            ' Cod is boxed into the Object array. An Integer always serialises, so there is no
            ' null case on this side, and 0 is sent as the literal value 0.
            Dim results() As Object = Me.Invoke("RetornaNaturezas", New Object() {Cod})
            Return CType(results(0),System.Data.DataSet)
        End Function
        
        ''' <summary>
        ''' Delegates to the two-argument overload with a Nothing state object.
        ''' </summary>
        Public Overloads Sub RetornaNaturezasAsync(ByVal Cod As Integer)
            Me.RetornaNaturezasAsync(Cod, Nothing)
        End Sub
        
        ''' <summary>
        ''' Non-blocking form of RetornaNaturezas. The DataSet arrives through
        ''' RetornaNaturezasCompleted.
        ''' </summary>
        Public Overloads Sub RetornaNaturezasAsync(ByVal Cod As Integer, ByVal userState As Object)
            If (Me.RetornaNaturezasOperationCompleted Is Nothing) Then
                Me.RetornaNaturezasOperationCompleted = AddressOf Me.OnRetornaNaturezasOperationCompleted
            End If
            ' The argument array here must mirror the one built by the synchronous
            ' RetornaNaturezas, so both paths send identical requests.
            Me.InvokeAsync("RetornaNaturezas", New Object() {Cod}, Me.RetornaNaturezasOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Repackages the finished RetornaNaturezas request into RetornaNaturezasCompletedEventArgs
        ''' for subscribers.
        ''' </summary>
        Private Sub OnRetornaNaturezasOperationCompleted(ByVal arg As Object)
            If (Not (Me.RetornaNaturezasCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent RetornaNaturezasCompleted(Me, New RetornaNaturezasCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Same shape as RetornaNaturezas: one integer named Cod in, one DataSet out. Only the
        ''' action string and the operation name differ.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/RetornaBandeirasCartao", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function RetornaBandeirasCartao(ByVal Cod As Integer) As System.Data.DataSet
            ' Blocking call. A network error or SOAP fault propagates to the caller as an
            ' exception.
            Dim results() As Object = Me.Invoke("RetornaBandeirasCartao", New Object() {Cod})
            Return CType(results(0),System.Data.DataSet)
        End Function
        
        Public Overloads Sub RetornaBandeirasCartaoAsync(ByVal Cod As Integer)
            Me.RetornaBandeirasCartaoAsync(Cod, Nothing)
        End Sub
        
        ''' <summary>
        ''' Starts RetornaBandeirasCartao asynchronously and reuses one completion delegate for
        ''' every such request.
        ''' </summary>
        Public Overloads Sub RetornaBandeirasCartaoAsync(ByVal Cod As Integer, ByVal userState As Object)
            If (Me.RetornaBandeirasCartaoOperationCompleted Is Nothing) Then
                Me.RetornaBandeirasCartaoOperationCompleted = AddressOf Me.OnRetornaBandeirasCartaoOperationCompleted
            End If
            Me.InvokeAsync("RetornaBandeirasCartao", New Object() {Cod}, Me.RetornaBandeirasCartaoOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Routes a RetornaBandeirasCartao completion to RetornaBandeirasCartaoCompleted handlers,
        ''' if there are any.
        ''' </summary>
        Private Sub OnRetornaBandeirasCartaoOperationCompleted(ByVal arg As Object)
            If (Not (Me.RetornaBandeirasCartaoCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent RetornaBandeirasCartaoCompleted(Me, New RetornaBandeirasCartaoCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Parameterless operation returning a DataSet, so its request body is an empty wrapper
        ''' element.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/RetornaCentrosCusto", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function RetornaCentrosCusto() As System.Data.DataSet
            ' The zero-length array means no child elements are written into the request.
            Dim results() As Object = Me.Invoke("RetornaCentrosCusto", New Object(-1) {})
            Return CType(results(0),System.Data.DataSet)
        End Function
        
        Public Overloads Sub RetornaCentrosCustoAsync()
            Me.RetornaCentrosCustoAsync(Nothing)
        End Sub
        
        ''' <summary>
        ''' Async form of RetornaCentrosCusto. The state object is returned unchanged in the
        ''' completion arguments.
        ''' </summary>
        Public Overloads Sub RetornaCentrosCustoAsync(ByVal userState As Object)
            If (Me.RetornaCentrosCustoOperationCompleted Is Nothing) Then
                Me.RetornaCentrosCustoOperationCompleted = AddressOf Me.OnRetornaCentrosCustoOperationCompleted
            End If
            Me.InvokeAsync("RetornaCentrosCusto", New Object(-1) {}, Me.RetornaCentrosCustoOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Skips building event arguments when no handler listens to RetornaCentrosCustoCompleted.
        ''' </summary>
        Private Sub OnRetornaCentrosCustoOperationCompleted(ByVal arg As Object)
            If (Not (Me.RetornaCentrosCustoCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent RetornaCentrosCustoCompleted(Me, New RetornaCentrosCustoCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Unlike most operations in this file, this one returns a String rather than a DataSet. If
        ''' the server's return type changes, the cast below fails at run time, not at compile time.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/RetornaProdutosEstoqueGradeSQL", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function RetornaProdutosEstoqueGradeSQL(ByVal CodEmpresas As Integer, ByVal CodProdutos As Integer) As String
            ' Values are matched to parameters by position, so this order must mirror the
            ' signature. Swapping the two integers would send the CodEmpresas value under the
            ' CodProdutos element and the other way round.
            Dim results() As Object = Me.Invoke("RetornaProdutosEstoqueGradeSQL", New Object() {CodEmpresas, CodProdutos})
            ' A nil or absent return element gives Nothing, not an empty string.
            Return CType(results(0),String)
        End Function
        
        Public Overloads Sub RetornaProdutosEstoqueGradeSQLAsync(ByVal CodEmpresas As Integer, ByVal CodProdutos As Integer)
            Me.RetornaProdutosEstoqueGradeSQLAsync(CodEmpresas, CodProdutos, Nothing)
        End Sub
        
        ''' <summary>
        ''' Starts RetornaProdutosEstoqueGradeSQL without blocking. The String result is read from
        ''' the completion event arguments.
        ''' </summary>
        Public Overloads Sub RetornaProdutosEstoqueGradeSQLAsync(ByVal CodEmpresas As Integer, ByVal CodProdutos As Integer, ByVal userState As Object)
            If (Me.RetornaProdutosEstoqueGradeSQLOperationCompleted Is Nothing) Then
                Me.RetornaProdutosEstoqueGradeSQLOperationCompleted = AddressOf Me.OnRetornaProdutosEstoqueGradeSQLOperationCompleted
            End If
            ' Argument order must match the synchronous call above, CodEmpresas first and
            ' CodProdutos second.
            Me.InvokeAsync("RetornaProdutosEstoqueGradeSQL", New Object() {CodEmpresas, CodProdutos}, Me.RetornaProdutosEstoqueGradeSQLOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Completion routine for the String-returning operation. Results(0) holds the same value
        ''' the blocking call returns.
        ''' </summary>
        Private Sub OnRetornaProdutosEstoqueGradeSQLOperationCompleted(ByVal arg As Object)
            If (Not (Me.RetornaProdutosEstoqueGradeSQLCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent RetornaProdutosEstoqueGradeSQLCompleted(Me, New RetornaProdutosEstoqueGradeSQLCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Twelve parameters become twelve child elements in declaration order. codTabelaPreco3
        ''' keeps its lower-case first letter on the wire. Grupos is an Object array, so each of its
        ''' elements is serialised according to its own runtime type.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/RetornaProdutos", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function RetornaProdutos(ByVal CodEmpresas As Integer, ByVal CodTabelaPreco As Integer, ByVal CodProdutos As Integer, ByVal Descricao As String, ByVal CodigoBarras As String, ByVal Referencia As String, ByVal Estoque As Boolean, ByVal CodTabelaPreco2 As Integer, ByVal codTabelaPreco3 As Integer, ByVal Grupos() As Object, ByVal ExportaBalanca As Boolean, ByVal RetornaEstoqueDisponivel As Boolean) As System.Data.DataSet
            ' All twelve values must appear here in signature order. Invoke matches them by
            ' position, so a reordering sends values under the wrong element names.
            Dim results() As Object = Me.Invoke("RetornaProdutos", New Object() {CodEmpresas, CodTabelaPreco, CodProdutos, Descricao, CodigoBarras, Referencia, Estoque, CodTabelaPreco2, codTabelaPreco3, Grupos, ExportaBalanca, RetornaEstoqueDisponivel})
            Return CType(results(0),System.Data.DataSet)
        End Function
        
        ''' <summary>
        ''' Forwards every argument unchanged, appending Nothing as the state object.
        ''' </summary>
        Public Overloads Sub RetornaProdutosAsync(ByVal CodEmpresas As Integer, ByVal CodTabelaPreco As Integer, ByVal CodProdutos As Integer, ByVal Descricao As String, ByVal CodigoBarras As String, ByVal Referencia As String, ByVal Estoque As Boolean, ByVal CodTabelaPreco2 As Integer, ByVal codTabelaPreco3 As Integer, ByVal Grupos() As Object, ByVal ExportaBalanca As Boolean, ByVal RetornaEstoqueDisponivel As Boolean)
            Me.RetornaProdutosAsync(CodEmpresas, CodTabelaPreco, CodProdutos, Descricao, CodigoBarras, Referencia, Estoque, CodTabelaPreco2, codTabelaPreco3, Grupos, ExportaBalanca, RetornaEstoqueDisponivel, Nothing)
        End Sub
        
        ''' <summary>
        ''' Non-blocking RetornaProdutos. The argument list must be kept identical to the
        ''' synchronous overload and to the array built below.
        ''' </summary>
        Public Overloads Sub RetornaProdutosAsync(ByVal CodEmpresas As Integer, ByVal CodTabelaPreco As Integer, ByVal CodProdutos As Integer, ByVal Descricao As String, ByVal CodigoBarras As String, ByVal Referencia As String, ByVal Estoque As Boolean, ByVal CodTabelaPreco2 As Integer, ByVal codTabelaPreco3 As Integer, ByVal Grupos() As Object, ByVal ExportaBalanca As Boolean, ByVal RetornaEstoqueDisponivel As Boolean, ByVal userState As Object)
            If (Me.RetornaProdutosOperationCompleted Is Nothing) Then
                Me.RetornaProdutosOperationCompleted = AddressOf Me.OnRetornaProdutosOperationCompleted
            End If
            ' Same twelve-value array as the blocking call, passed together with the shared
            ' completion delegate and the caller's state.
            Me.InvokeAsync("RetornaProdutos", New Object() {CodEmpresas, CodTabelaPreco, CodProdutos, Descricao, CodigoBarras, Referencia, Estoque, CodTabelaPreco2, codTabelaPreco3, Grupos, ExportaBalanca, RetornaEstoqueDisponivel}, Me.RetornaProdutosOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Wraps the RetornaProdutos reply in RetornaProdutosCompletedEventArgs. The product
        ''' DataSet is the first result value.
        ''' </summary>
        Private Sub OnRetornaProdutosOperationCompleted(ByVal arg As Object)
            If (Not (Me.RetornaProdutosCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent RetornaProdutosCompleted(Me, New RetornaProdutosCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' CodClientes, Descricao and Qualquer are written as child elements in this order. The two
        ''' strings are passed through as given.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/RetornaClientes", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function RetornaClientes(ByVal CodClientes As Integer, ByVal Descricao As String, ByVal Qualquer As String) As System.Data.DataSet
            ' Blocking request. The reply's first value is cast to a DataSet below.
            Dim results() As Object = Me.Invoke("RetornaClientes", New Object() {CodClientes, Descricao, Qualquer})
            Return CType(results(0),System.Data.DataSet)
        End Function
        
        Public Overloads Sub RetornaClientesAsync(ByVal CodClientes As Integer, ByVal Descricao As String, ByVal Qualquer As String)
            Me.RetornaClientesAsync(CodClientes, Descricao, Qualquer, Nothing)
        End Sub
        
        ''' <summary>
        ''' Async form of RetornaClientes. The completion delegate is created only on the first
        ''' call.
        ''' </summary>
        Public Overloads Sub RetornaClientesAsync(ByVal CodClientes As Integer, ByVal Descricao As String, ByVal Qualquer As String, ByVal userState As Object)
            If (Me.RetornaClientesOperationCompleted Is Nothing) Then
                Me.RetornaClientesOperationCompleted = AddressOf Me.OnRetornaClientesOperationCompleted
            End If
            Me.InvokeAsync("RetornaClientes", New Object() {CodClientes, Descricao, Qualquer}, Me.RetornaClientesOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Raises RetornaClientesCompleted only when a subscriber exists, passing Error and
        ''' Cancelled through so failures reach the handler.
        ''' </summary>
        Private Sub OnRetornaClientesOperationCompleted(ByVal arg As Object)
            If (Not (Me.RetornaClientesCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent RetornaClientesCompleted(Me, New RetornaClientesCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' RetornaEmpresas, RetornaBancos and RetornaCidades share one shape: an integer Cod and a
        ''' string Descricao in, a DataSet out. They differ only in operation name and action.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/RetornaEmpresas", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function RetornaEmpresas(ByVal Cod As Integer, ByVal Descricao As String) As System.Data.DataSet
            ' Cod comes first and Descricao second, mirroring the signature.
            Dim results() As Object = Me.Invoke("RetornaEmpresas", New Object() {Cod, Descricao})
            Return CType(results(0),System.Data.DataSet)
        End Function
        
        Public Overloads Sub RetornaEmpresasAsync(ByVal Cod As Integer, ByVal Descricao As String)
            Me.RetornaEmpresasAsync(Cod, Descricao, Nothing)
        End Sub
        
        ''' <summary>
        ''' Starts RetornaEmpresas in the background. The reply is delivered through
        ''' RetornaEmpresasCompleted.
        ''' </summary>
        Public Overloads Sub RetornaEmpresasAsync(ByVal Cod As Integer, ByVal Descricao As String, ByVal userState As Object)
            If (Me.RetornaEmpresasOperationCompleted Is Nothing) Then
                Me.RetornaEmpresasOperationCompleted = AddressOf Me.OnRetornaEmpresasOperationCompleted
            End If
            Me.InvokeAsync("RetornaEmpresas", New Object() {Cod, Descricao}, Me.RetornaEmpresasOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Completion routine for RetornaEmpresas, following the same null-handler check as the
        ''' other operations.
        ''' </summary>
        Private Sub OnRetornaEmpresasOperationCompleted(ByVal arg As Object)
            If (Not (Me.RetornaEmpresasCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent RetornaEmpresasCompleted(Me, New RetornaEmpresasCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Same Cod and Descricao request shape as RetornaEmpresas, sent under the RetornaBancos
        ''' action.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/RetornaBancos", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function RetornaBancos(ByVal Cod As Integer, ByVal Descricao As String) As System.Data.DataSet
            ' Blocks until the server replies or the base class raises an exception.
            Dim results() As Object = Me.Invoke("RetornaBancos", New Object() {Cod, Descricao})
            Return CType(results(0),System.Data.DataSet)
        End Function
        
        Public Overloads Sub RetornaBancosAsync(ByVal Cod As Integer, ByVal Descricao As String)
            Me.RetornaBancosAsync(Cod, Descricao, Nothing)
        End Sub
        
        ''' <summary>
        ''' Non-blocking RetornaBancos. userState identifies this request in the completion
        ''' arguments.
        ''' </summary>
        Public Overloads Sub RetornaBancosAsync(ByVal Cod As Integer, ByVal Descricao As String, ByVal userState As Object)
            If (Me.RetornaBancosOperationCompleted Is Nothing) Then
                Me.RetornaBancosOperationCompleted = AddressOf Me.OnRetornaBancosOperationCompleted
            End If
            Me.InvokeAsync("RetornaBancos", New Object() {Cod, Descricao}, Me.RetornaBancosOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Forwards the RetornaBancos completion to handlers of RetornaBancosCompleted.
        ''' </summary>
        Private Sub OnRetornaBancosOperationCompleted(ByVal arg As Object)
            If (Not (Me.RetornaBancosCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent RetornaBancosCompleted(Me, New RetornaBancosCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Same Cod and Descricao shape again, sent under the RetornaCidades action.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/RetornaCidades", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function RetornaCidades(ByVal Cod As Integer, ByVal Descricao As String) As System.Data.DataSet
            ' Argument array in signature order, Cod then Descricao.
            Dim results() As Object = Me.Invoke("RetornaCidades", New Object() {Cod, Descricao})
            Return CType(results(0),System.Data.DataSet)
        End Function
        
        Public Overloads Sub RetornaCidadesAsync(ByVal Cod As Integer, ByVal Descricao As String)
            Me.RetornaCidadesAsync(Cod, Descricao, Nothing)
        End Sub
        
        ''' <summary>
        ''' Async RetornaCidades. One completion delegate is shared by all outstanding city lookups.
        ''' </summary>
        Public Overloads Sub RetornaCidadesAsync(ByVal Cod As Integer, ByVal Descricao As String, ByVal userState As Object)
            If (Me.RetornaCidadesOperationCompleted Is Nothing) Then
                Me.RetornaCidadesOperationCompleted = AddressOf Me.OnRetornaCidadesOperationCompleted
            End If
            Me.InvokeAsync("RetornaCidades", New Object() {Cod, Descricao}, Me.RetornaCidadesOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Builds RetornaCidadesCompletedEventArgs only when someone has subscribed.
        ''' </summary>
        Private Sub OnRetornaCidadesOperationCompleted(ByVal arg As Object)
            If (Not (Me.RetornaCidadesCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent RetornaCidadesCompleted(Me, New RetornaCidadesCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Two integers are sent: CodOrdensServicosStatus first, then CodEmpresas.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/RetornaPreVendasPendentes", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function RetornaPreVendasPendentes(ByVal CodOrdensServicosStatus As Integer, ByVal CodEmpresas As Integer) As System.Data.DataSet
            ' Order matters: the first array slot fills CodOrdensServicosStatus and the second
            ' fills CodEmpresas.
            Dim results() As Object = Me.Invoke("RetornaPreVendasPendentes", New Object() {CodOrdensServicosStatus, CodEmpresas})
            Return CType(results(0),System.Data.DataSet)
        End Function
        
        Public Overloads Sub RetornaPreVendasPendentesAsync(ByVal CodOrdensServicosStatus As Integer, ByVal CodEmpresas As Integer)
            Me.RetornaPreVendasPendentesAsync(CodOrdensServicosStatus, CodEmpresas, Nothing)
        End Sub
        
        ''' <summary>
        ''' Starts RetornaPreVendasPendentes asynchronously with the caller's state object.
        ''' </summary>
        Public Overloads Sub RetornaPreVendasPendentesAsync(ByVal CodOrdensServicosStatus As Integer, ByVal CodEmpresas As Integer, ByVal userState As Object)
            If (Me.RetornaPreVendasPendentesOperationCompleted Is Nothing) Then
                Me.RetornaPreVendasPendentesOperationCompleted = AddressOf Me.OnRetornaPreVendasPendentesOperationCompleted
            End If
            Me.InvokeAsync("RetornaPreVendasPendentes", New Object() {CodOrdensServicosStatus, CodEmpresas}, Me.RetornaPreVendasPendentesOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Completion routine for RetornaPreVendasPendentes. Its Results carry the same DataSet the
        ''' blocking call returns.
        ''' </summary>
        Private Sub OnRetornaPreVendasPendentesOperationCompleted(ByVal arg As Object)
            If (Not (Me.RetornaPreVendasPendentesCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent RetornaPreVendasPendentesCompleted(Me, New RetornaPreVendasPendentesCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Mixed argument types: an integer, a string and an integer, written as CodPreVenda,
        ''' Origem and CodEmpresas.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/RetornaPreVendaItens", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function RetornaPreVendaItens(ByVal CodPreVenda As Integer, ByVal Origem As String, ByVal CodEmpresas As Integer) As System.Data.DataSet
            ' The array keeps the declared order, so Origem must stay in the middle slot.
            Dim results() As Object = Me.Invoke("RetornaPreVendaItens", New Object() {CodPreVenda, Origem, CodEmpresas})
            Return CType(results(0),System.Data.DataSet)
        End Function
        
        Public Overloads Sub RetornaPreVendaItensAsync(ByVal CodPreVenda As Integer, ByVal Origem As String, ByVal CodEmpresas As Integer)
            Me.RetornaPreVendaItensAsync(CodPreVenda, Origem, CodEmpresas, Nothing)
        End Sub
        
        ''' <summary>
        ''' Non-blocking RetornaPreVendaItens. Arguments must match the synchronous overload
        ''' exactly.
        ''' </summary>
        Public Overloads Sub RetornaPreVendaItensAsync(ByVal CodPreVenda As Integer, ByVal Origem As String, ByVal CodEmpresas As Integer, ByVal userState As Object)
            If (Me.RetornaPreVendaItensOperationCompleted Is Nothing) Then
                Me.RetornaPreVendaItensOperationCompleted = AddressOf Me.OnRetornaPreVendaItensOperationCompleted
            End If
            Me.InvokeAsync("RetornaPreVendaItens", New Object() {CodPreVenda, Origem, CodEmpresas}, Me.RetornaPreVendaItensOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Forwards RetornaPreVendaItens completions to RetornaPreVendaItensCompleted subscribers.
        ''' </summary>
        Private Sub OnRetornaPreVendaItensOperationCompleted(ByVal arg As Object)
            If (Not (Me.RetornaPreVendaItensCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent RetornaPreVendaItensCompleted(Me, New RetornaPreVendaItensCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' One integer in, CodPreVenda, and a DataSet out.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/RetornaPreVendaTitulos", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function RetornaPreVendaTitulos(ByVal CodPreVenda As Integer) As System.Data.DataSet
            ' Blocking request. Faults surface as exceptions from Invoke.
            Dim results() As Object = Me.Invoke("RetornaPreVendaTitulos", New Object() {CodPreVenda})
            Return CType(results(0),System.Data.DataSet)
        End Function
        
        Public Overloads Sub RetornaPreVendaTitulosAsync(ByVal CodPreVenda As Integer)
            Me.RetornaPreVendaTitulosAsync(CodPreVenda, Nothing)
        End Sub
        
        ''' <summary>
        ''' Starts RetornaPreVendaTitulos without blocking. The completion delegate is created
        ''' lazily.
        ''' </summary>
        Public Overloads Sub RetornaPreVendaTitulosAsync(ByVal CodPreVenda As Integer, ByVal userState As Object)
            If (Me.RetornaPreVendaTitulosOperationCompleted Is Nothing) Then
                Me.RetornaPreVendaTitulosOperationCompleted = AddressOf Me.OnRetornaPreVendaTitulosOperationCompleted
            End If
            Me.InvokeAsync("RetornaPreVendaTitulos", New Object() {CodPreVenda}, Me.RetornaPreVendaTitulosOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Wraps the RetornaPreVendaTitulos reply for its typed completion event.
        ''' </summary>
        Private Sub OnRetornaPreVendaTitulosOperationCompleted(ByVal arg As Object)
            If (Not (Me.RetornaPreVendaTitulosCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent RetornaPreVendaTitulosCompleted(Me, New RetornaPreVendaTitulosCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Returns a String rather than a DataSet, so callers receive the server's text reply
        ''' directly.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/TestaNaturezaPrazo", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function TestaNaturezaPrazo(ByVal CodNatureza As Integer) As String
            ' CodNatureza is the single child element of the wrapped request.
            Dim results() As Object = Me.Invoke("TestaNaturezaPrazo", New Object() {CodNatureza})
            ' Nothing is returned when the reply's return element is nil or missing.
            Return CType(results(0),String)
        End Function
        
        ''' <summary>
        ''' Shorthand overload: supplies Nothing as the state object.
        ''' </summary>
        Public Overloads Sub TestaNaturezaPrazoAsync(ByVal CodNatureza As Integer)
            Me.TestaNaturezaPrazoAsync(CodNatureza, Nothing)
        End Sub
        
        ''' <summary>
        ''' Starts TestaNaturezaPrazo in the background. The String result arrives through its
        ''' completion callback.
        ''' </summary>
        Public Overloads Sub TestaNaturezaPrazoAsync(ByVal CodNatureza As Integer, ByVal userState As Object)
            ' Lazily binds the completion delegate on first use, as every other Async method in
            ' this file does.
            If (Me.TestaNaturezaPrazoOperationCompleted Is Nothing) Then
                Me.TestaNaturezaPrazoOperationCompleted = AddressOf Me.OnTestaNaturezaPrazoOperationCompleted
            End If
            ' Same single-integer argument array as the synchronous TestaNaturezaPrazo, together
            ' with the shared callback and the caller's state.
            Me.InvokeAsync("TestaNaturezaPrazo", New Object() {CodNatureza}, Me.TestaNaturezaPrazoOperationCompleted, userState)
        End Sub
        
    End Class
    
End Namespace
