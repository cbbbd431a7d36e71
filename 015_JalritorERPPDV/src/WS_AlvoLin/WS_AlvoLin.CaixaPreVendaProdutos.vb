' Calls a remote SOAP service for a point-of-sale system. Its operations record cash withdrawals
' and blind cash-count entries, close the till, cancel sales, and save pre-sales, orders and
' production runs; others fetch series, groups and products by barcode, kit or search filters.
' Each operation has a blocking function that passes its arguments to Invoke and casts the first
' value returned. Its asynchronous overloads pass the same argument list to InvokeAsync instead.
' Each operation keeps one completion delegate in a field, created on first use, which unwraps the
' InvokeCompletedEventArgs and raises that operation's typed completed event. InvokeAsync finds
' serialization details by the method-name string, so each async call depends on a function of
' exactly that name carrying the SOAP attributes.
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
        ''' Starts the SangriaSinc request without blocking the caller. The six values must follow
        ''' the service's parameter order. userState comes back unchanged in the completed event, so
        ''' a caller with several withdrawals in flight can match each result to its request.
        ''' </summary>
        Public Overloads Sub SangriaSincAsync(ByVal codFinanceiroBancosCaixaFechamento As Integer, ByVal data As Date, ByVal horaMin As String, ByVal valor As Decimal, ByVal observacao As String, ByVal tipoLancamento As Integer, ByVal userState As Object)
            ' The completion delegate is built the first time any SangriaSinc async call runs on
            ' this proxy instance, then reused by every later call instead of being allocated
            ' again.
            If (Me.SangriaSincOperationCompleted Is Nothing) Then
                Me.SangriaSincOperationCompleted = AddressOf Me.OnSangriaSincOperationCompleted
            End If
            ' InvokeAsync takes the operation name as a string and looks up the SOAP method of
            ' that name on this class for its action, namespaces and parameter names. Renaming
            ' that method without updating this string fails at run time, not at compile time.
            Me.InvokeAsync("SangriaSinc", New Object() {codFinanceiroBancosCaixaFechamento, data, horaMin, valor, observacao, tipoLancamento}, Me.SangriaSincOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Receives control when the async request ends, whether it succeeds, faults or is
        ''' cancelled. The Object argument is the InvokeCompletedEventArgs that InvokeAsync hands to
        ''' its callback.
        ''' </summary>
        Private Sub OnSangriaSincOperationCompleted(ByVal arg As Object)
            ' Tests the event's hidden backing field so the typed argument object is built only
            ' when a handler is attached. With no subscriber, the outcome, including any error, is
            ' dropped without notice.
            If (Not (Me.SangriaSincCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Copies the results, error, cancellation flag and caller state into the typed
                ' arguments. When Error is set the call produced no usable result, so handlers
                ' must check Error and Cancelled before reading the result.
                RaiseEvent SangriaSincCompleted(Me, New SangriaSincCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Sends one MV_LancamentosCaixaCego object and returns the service's string reply. The
        ''' header attribute puts the value held in the AuthenticationValue member into the SOAP
        ''' envelope of every request. The wrapped literal style makes the object a single child of
        ''' a request element named after the operation.
        ''' </summary>
        <System.Web.Services.Protocols.SoapHeaderAttribute("AuthenticationValue"),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GravarLancamentoCaixaCegoSinc", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GravarLancamentoCaixaCegoSinc(ByVal mv_LancamentoCaixaCego As MV_LancamentosCaixaCego) As String
            ' Invoke blocks the calling thread until the reply or a fault arrives. A SOAP fault or
            ' a transport failure surfaces as an exception here, not as a return value, so callers
            ' must catch it.
            Dim results() As Object = Me.Invoke("GravarLancamentoCaixaCegoSinc", New Object() {mv_LancamentoCaixaCego})
            ' The service's return value is element zero of the results array. Out parameters
            ' would follow it, and this signature declares none.
            Return CType(results(0),String)
        End Function
        
        ''' <summary>
        ''' Forwards with a Nothing state object, so several concurrent calls made through this
        ''' overload cannot be told apart by UserState in the completed event.
        ''' </summary>
        Public Overloads Sub GravarLancamentoCaixaCegoSincAsync(ByVal mv_LancamentoCaixaCego As MV_LancamentosCaixaCego)
            Me.GravarLancamentoCaixaCegoSincAsync(mv_LancamentoCaixaCego, Nothing)
        End Sub
        
        ''' <summary>
        ''' Creates the completion delegate on first use and reuses it afterwards, as every
        ''' operation in this class does.
        ''' </summary>
        Public Overloads Sub GravarLancamentoCaixaCegoSincAsync(ByVal mv_LancamentoCaixaCego As MV_LancamentosCaixaCego, ByVal userState As Object)
            If (Me.GravarLancamentoCaixaCegoSincOperationCompleted Is Nothing) Then
                Me.GravarLancamentoCaixaCegoSincOperationCompleted = AddressOf Me.OnGravarLancamentoCaixaCegoSincOperationCompleted
            End If
            ' The one-element array must match the parameter list of
            ' GravarLancamentoCaixaCegoSinc, because the serializer pairs values with that
            ' method's parameters by position.
            Me.InvokeAsync("GravarLancamentoCaixaCegoSinc", New Object() {mv_LancamentoCaixaCego}, Me.GravarLancamentoCaixaCegoSincOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Converts the framework's completion arguments into this operation's event. Nothing is
        ''' raised when no handler is attached.
        ''' </summary>
        Private Sub OnGravarLancamentoCaixaCegoSincOperationCompleted(ByVal arg As Object)
            If (Not (Me.GravarLancamentoCaixaCegoSincCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GravarLancamentoCaixaCegoSincCompleted(Me, New GravarLancamentoCaixaCegoSincCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Closes a till session by sending its code, a date and a separate hour-and-minute string.
        ''' The time travels as text, so its format is whatever the caller builds and the service
        ''' must accept. The reply is a string.
        ''' </summary>
        <System.Web.Services.Protocols.SoapHeaderAttribute("AuthenticationValue"),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/FecharCaixaSinc", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function FecharCaixaSinc(ByVal CodFinanceiroBancosCaixaFechamento As Integer, ByVal data As Date, ByVal horaMin As String) As String
            ' The array is typed Object, so the compiler cannot catch values placed in the wrong
            ' order. A mismatch only shows up during serialization or as wrong data on the server.
            Dim results() As Object = Me.Invoke("FecharCaixaSinc", New Object() {CodFinanceiroBancosCaixaFechamento, data, horaMin})
            ' When the reply element carries no value, results(0) is Nothing, and CType passes
            ' that through as a Nothing string.
            Return CType(results(0),String)
        End Function
        
        ''' <summary>
        ''' Forwards the three values with no state object.
        ''' </summary>
        Public Overloads Sub FecharCaixaSincAsync(ByVal CodFinanceiroBancosCaixaFechamento As Integer, ByVal data As Date, ByVal horaMin As String)
            Me.FecharCaixaSincAsync(CodFinanceiroBancosCaixaFechamento, data, horaMin, Nothing)
        End Sub
        
        ''' <summary>
        ''' Queues the close request without blocking and reuses the operation's cached completion
        ''' delegate after its first creation.
        ''' </summary>
        Public Overloads Sub FecharCaixaSincAsync(ByVal CodFinanceiroBancosCaixaFechamento As Integer, ByVal data As Date, ByVal horaMin As String, ByVal userState As Object)
            If (Me.FecharCaixaSincOperationCompleted Is Nothing) Then
                Me.FecharCaixaSincOperationCompleted = AddressOf Me.OnFecharCaixaSincOperationCompleted
            End If
            Me.InvokeAsync("FecharCaixaSinc", New Object() {CodFinanceiroBancosCaixaFechamento, data, horaMin}, Me.FecharCaixaSincOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Raises FecharCaixaSincCompleted only when a handler is subscribed, wrapping the result,
        ''' error, cancellation flag and caller state.
        ''' </summary>
        Private Sub OnFecharCaixaSincOperationCompleted(ByVal arg As Object)
            If (Not (Me.FecharCaixaSincCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent FecharCaixaSincCompleted(Me, New FecharCaixaSincCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Sends a sale cancellation and returns the service's string reply synchronously. The
        ''' values are company, date, amount, client, reason text and employee code.
        ''' </summary>
        <System.Web.Services.Protocols.SoapHeaderAttribute("AuthenticationValue"),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GravaCancelamentoVenda", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GravaCancelamentoVenda(ByVal CodEmpresas As Integer, ByVal Data As Date, ByVal Valor As Decimal, ByVal CodClientes As Integer, ByVal Motivo As String, ByVal CodFuncionarios As Integer) As String
            ' The six values are boxed in declaration order. Valor stays a Decimal on the wire,
            ' since XmlSerializer writes Decimal as xs:decimal, so no rounding of the amount
            ' occurs in transit.
            Dim results() As Object = Me.Invoke("GravaCancelamentoVenda", New Object() {CodEmpresas, Data, Valor, CodClientes, Motivo, CodFuncionarios})
            Return CType(results(0),String)
        End Function
        
        ''' <summary>
        ''' Forwards all six values with a Nothing state object.
        ''' </summary>
        Public Overloads Sub GravaCancelamentoVendaAsync(ByVal CodEmpresas As Integer, ByVal Data As Date, ByVal Valor As Decimal, ByVal CodClientes As Integer, ByVal Motivo As String, ByVal CodFuncionarios As Integer)
            Me.GravaCancelamentoVendaAsync(CodEmpresas, Data, Valor, CodClientes, Motivo, CodFuncionarios, Nothing)
        End Sub
        
        ''' <summary>
        ''' Starts the cancellation request asynchronously, filling the completion delegate field
        ''' only if it is still empty.
        ''' </summary>
        Public Overloads Sub GravaCancelamentoVendaAsync(ByVal CodEmpresas As Integer, ByVal Data As Date, ByVal Valor As Decimal, ByVal CodClientes As Integer, ByVal Motivo As String, ByVal CodFuncionarios As Integer, ByVal userState As Object)
            If (Me.GravaCancelamentoVendaOperationCompleted Is Nothing) Then
                Me.GravaCancelamentoVendaOperationCompleted = AddressOf Me.OnGravaCancelamentoVendaOperationCompleted
            End If
            Me.InvokeAsync("GravaCancelamentoVenda", New Object() {CodEmpresas, Data, Valor, CodClientes, Motivo, CodFuncionarios}, Me.GravaCancelamentoVendaOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Builds GravaCancelamentoVendaCompletedEventArgs from the framework's result only when a
        ''' handler is listening.
        ''' </summary>
        Private Sub OnGravaCancelamentoVendaOperationCompleted(ByVal arg As Object)
            If (Not (Me.GravaCancelamentoVendaCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GravaCancelamentoVendaCompleted(Me, New GravaCancelamentoVendaCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Requests a series string for the given operation-nature code and company code. The two
        ''' integers become separate child elements of the request in the order shown.
        ''' </summary>
        <System.Web.Services.Protocols.SoapHeaderAttribute("AuthenticationValue"),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/RetornaSerie", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function RetornaSerie(ByVal CodNaturezaOperacao As Integer, ByVal CodEmpresa As Integer) As String
            ' Both arguments are Integer, so swapping them in this array would compile and
            ' serialize without complaint and query the wrong series.
            Dim results() As Object = Me.Invoke("RetornaSerie", New Object() {CodNaturezaOperacao, CodEmpresa})
            Return CType(results(0),String)
        End Function
        
        ''' <summary>
        ''' Forwards both codes with no state object.
        ''' </summary>
        Public Overloads Sub RetornaSerieAsync(ByVal CodNaturezaOperacao As Integer, ByVal CodEmpresa As Integer)
            Me.RetornaSerieAsync(CodNaturezaOperacao, CodEmpresa, Nothing)
        End Sub
        
        ''' <summary>
        ''' Starts the series lookup asynchronously, reusing the cached completion delegate after
        ''' the first call.
        ''' </summary>
        Public Overloads Sub RetornaSerieAsync(ByVal CodNaturezaOperacao As Integer, ByVal CodEmpresa As Integer, ByVal userState As Object)
            If (Me.RetornaSerieOperationCompleted Is Nothing) Then
                Me.RetornaSerieOperationCompleted = AddressOf Me.OnRetornaSerieOperationCompleted
            End If
            Me.InvokeAsync("RetornaSerie", New Object() {CodNaturezaOperacao, CodEmpresa}, Me.RetornaSerieOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Raises RetornaSerieCompleted with the reply string, error, cancellation flag and state,
        ''' only when subscribed.
        ''' </summary>
        Private Sub OnRetornaSerieOperationCompleted(ByVal arg As Object)
            If (Not (Me.RetornaSerieCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent RetornaSerieCompleted(Me, New RetornaSerieCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Saves a pre-sale in one round trip of 28 values, including three DataSets for items,
        ''' instalments and lots. XmlSerializer writes each DataSet with its schema inside the
        ''' request body, so long item lists produce large requests and slow calls.
        ''' </summary>
        <System.Web.Services.Protocols.SoapHeaderAttribute("AuthenticationValue"),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GravaPreVenda", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GravaPreVenda(ByVal CodEmpresas As Integer, ByVal DataEmissao As Date, ByVal CodClientes As Integer, ByVal CodTerminal As Integer, ByVal CodVendedores As Integer, ByVal CodPreVenda As Integer, ByVal NumeroControle As String, ByVal Observacoes As String, ByVal codNaturezaOperacao As Integer, ByVal dsItens As System.Data.DataSet, ByVal dsParcelas As System.Data.DataSet, ByVal Imprime As Boolean, ByVal Origem As String, ByVal dsLotes As System.Data.DataSet, ByVal DescricaoConsumidorFinal As String, ByVal CPFCNPJConsumidorFinal As String, ByVal ValorFrete As Decimal, ByVal CodStatusPreVenda As String, ByVal FormasPagamento As Integer, ByVal CodCondicoes As Integer, ByVal ValorDesconto As Decimal, ByVal PercentualDesconto As Decimal, ByVal ValorAcrescimo As Decimal, ByVal PercentualAcrescimo As Decimal, ByVal ValorDescontoPromocoes As Decimal, ByVal mobile As Boolean, ByVal codCondicoesPagamento As Integer, ByVal CodVendedorAuxiliar As Integer) As String
            ' The 28 values must keep exactly the signature's order. Values of the same type can
            ' be swapped by mistake with no compile or serialization error, and the service then
            ' receives wrong data. For example, swapping ValorDesconto and ValorAcrescimo would
            ' record a discount of 5 as a surcharge of 5.
            Dim results() As Object = Me.Invoke("GravaPreVenda", New Object() {CodEmpresas, DataEmissao, CodClientes, CodTerminal, CodVendedores, CodPreVenda, NumeroControle, Observacoes, codNaturezaOperacao, dsItens, dsParcelas, Imprime, Origem, dsLotes, DescricaoConsumidorFinal, CPFCNPJConsumidorFinal, ValorFrete, CodStatusPreVenda, FormasPagamento, CodCondicoes, ValorDesconto, PercentualDesconto, ValorAcrescimo, PercentualAcrescimo, ValorDescontoPromocoes, mobile, codCondicoesPagamento, CodVendedorAuxiliar})
            ' Returns the service's reply string from element zero, or Nothing if the reply
            ' element was empty.
            Return CType(results(0),String)
        End Function
        
        ''' <summary>
        ''' Forwards all 28 values with a Nothing state object.
        ''' </summary>
        Public Overloads Sub GravaPreVendaAsync(ByVal CodEmpresas As Integer, ByVal DataEmissao As Date, ByVal CodClientes As Integer, ByVal CodTerminal As Integer, ByVal CodVendedores As Integer, ByVal CodPreVenda As Integer, ByVal NumeroControle As String, ByVal Observacoes As String, ByVal codNaturezaOperacao As Integer, ByVal dsItens As System.Data.DataSet, ByVal dsParcelas As System.Data.DataSet, ByVal Imprime As Boolean, ByVal Origem As String, ByVal dsLotes As System.Data.DataSet, ByVal DescricaoConsumidorFinal As String, ByVal CPFCNPJConsumidorFinal As String, ByVal ValorFrete As Decimal, ByVal CodStatusPreVenda As String, ByVal FormasPagamento As Integer, ByVal CodCondicoes As Integer, ByVal ValorDesconto As Decimal, ByVal PercentualDesconto As Decimal, ByVal ValorAcrescimo As Decimal, ByVal PercentualAcrescimo As Decimal, ByVal ValorDescontoPromocoes As Decimal, ByVal mobile As Boolean, ByVal codCondicoesPagamento As Integer, ByVal CodVendedorAuxiliar As Integer)
            Me.GravaPreVendaAsync(CodEmpresas, DataEmissao, CodClientes, CodTerminal, CodVendedores, CodPreVenda, NumeroControle, Observacoes, codNaturezaOperacao, dsItens, dsParcelas, Imprime, Origem, dsLotes, DescricaoConsumidorFinal, CPFCNPJConsumidorFinal, ValorFrete, CodStatusPreVenda, FormasPagamento, CodCondicoes, ValorDesconto, PercentualDesconto, ValorAcrescimo, PercentualAcrescimo, ValorDescontoPromocoes, mobile, codCondicoesPagamento, CodVendedorAuxiliar, Nothing)
        End Sub
        
        ''' <summary>
        ''' Starts the pre-sale save asynchronously. The DataSets are read when the request is
        ''' serialized, so callers should not change them until the completed event fires.
        ''' </summary>
        Public Overloads Sub GravaPreVendaAsync(ByVal CodEmpresas As Integer, ByVal DataEmissao As Date, ByVal CodClientes As Integer, ByVal CodTerminal As Integer, ByVal CodVendedores As Integer, ByVal CodPreVenda As Integer, ByVal NumeroControle As String, ByVal Observacoes As String, ByVal codNaturezaOperacao As Integer, ByVal dsItens As System.Data.DataSet, ByVal dsParcelas As System.Data.DataSet, ByVal Imprime As Boolean, ByVal Origem As String, ByVal dsLotes As System.Data.DataSet, ByVal DescricaoConsumidorFinal As String, ByVal CPFCNPJConsumidorFinal As String, ByVal ValorFrete As Decimal, ByVal CodStatusPreVenda As String, ByVal FormasPagamento As Integer, ByVal CodCondicoes As Integer, ByVal ValorDesconto As Decimal, ByVal PercentualDesconto As Decimal, ByVal ValorAcrescimo As Decimal, ByVal PercentualAcrescimo As Decimal, ByVal ValorDescontoPromocoes As Decimal, ByVal mobile As Boolean, ByVal codCondicoesPagamento As Integer, ByVal CodVendedorAuxiliar As Integer, ByVal userState As Object)
            If (Me.GravaPreVendaOperationCompleted Is Nothing) Then
                Me.GravaPreVendaOperationCompleted = AddressOf Me.OnGravaPreVendaOperationCompleted
            End If
            ' Must mirror the array in GravaPreVenda element for element. Adding a parameter means
            ' changing the function signature, both async overloads and both arrays together.
            Me.InvokeAsync("GravaPreVenda", New Object() {CodEmpresas, DataEmissao, CodClientes, CodTerminal, CodVendedores, CodPreVenda, NumeroControle, Observacoes, codNaturezaOperacao, dsItens, dsParcelas, Imprime, Origem, dsLotes, DescricaoConsumidorFinal, CPFCNPJConsumidorFinal, ValorFrete, CodStatusPreVenda, FormasPagamento, CodCondicoes, ValorDesconto, PercentualDesconto, ValorAcrescimo, PercentualAcrescimo, ValorDescontoPromocoes, mobile, codCondicoesPagamento, CodVendedorAuxiliar}, Me.GravaPreVendaOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Raises GravaPreVendaCompleted only when a handler is attached. Otherwise the reply and
        ''' any error are discarded.
        ''' </summary>
        Private Sub OnGravaPreVendaOperationCompleted(ByVal arg As Object)
            If (Not (Me.GravaPreVendaCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GravaPreVendaCompleted(Me, New GravaPreVendaCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Saves an order with 17 values, including the order type as a single Char, a freight
        ''' amount and one DataSet of items, and returns the service's string reply.
        ''' </summary>
        <System.Web.Services.Protocols.SoapHeaderAttribute("AuthenticationValue"),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GravaPedido", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GravaPedido(ByVal CodEmpresas As Integer, ByVal CodPedidos As Integer, ByVal Numero As Integer, ByVal DataEmissao As Date, ByVal TipoPedido As Char, ByVal Status As Integer, ByVal CodClientes As Integer, ByVal CodNaturezaOperacao As Integer, ByVal CodFuncionarios As Integer, ByVal Observacoes As String, ByVal NumeroOrigem As String, ByVal CodBancos As Integer, ByVal TipoFrete As Integer, ByVal ValorFrete As Decimal, ByVal TipoEntrega As Integer, ByVal dsItens As System.Data.DataSet, ByVal CodCondicoes As Integer) As String
            ' Several Integer codes sit next to each other here (status, client, nature, employee,
            ' bank, freight type, delivery type). Their positions must match the signature,
            ' because a swap among them goes unnoticed until the server stores the wrong codes.
            Dim results() As Object = Me.Invoke("GravaPedido", New Object() {CodEmpresas, CodPedidos, Numero, DataEmissao, TipoPedido, Status, CodClientes, CodNaturezaOperacao, CodFuncionarios, Observacoes, NumeroOrigem, CodBancos, TipoFrete, ValorFrete, TipoEntrega, dsItens, CodCondicoes})
            ' Element zero holds the reply string, and a Nothing element becomes a Nothing return.
            Return CType(results(0),String)
        End Function
        
        ''' <summary>
        ''' Forwards the 17 order values with no state object.
        ''' </summary>
        Public Overloads Sub GravaPedidoAsync(ByVal CodEmpresas As Integer, ByVal CodPedidos As Integer, ByVal Numero As Integer, ByVal DataEmissao As Date, ByVal TipoPedido As Char, ByVal Status As Integer, ByVal CodClientes As Integer, ByVal CodNaturezaOperacao As Integer, ByVal CodFuncionarios As Integer, ByVal Observacoes As String, ByVal NumeroOrigem As String, ByVal CodBancos As Integer, ByVal TipoFrete As Integer, ByVal ValorFrete As Decimal, ByVal TipoEntrega As Integer, ByVal dsItens As System.Data.DataSet, ByVal CodCondicoes As Integer)
            Me.GravaPedidoAsync(CodEmpresas, CodPedidos, Numero, DataEmissao, TipoPedido, Status, CodClientes, CodNaturezaOperacao, CodFuncionarios, Observacoes, NumeroOrigem, CodBancos, TipoFrete, ValorFrete, TipoEntrega, dsItens, CodCondicoes, Nothing)
        End Sub
        
        ''' <summary>
        ''' Starts the order save asynchronously, reusing the cached completion delegate after its
        ''' first creation.
        ''' </summary>
        Public Overloads Sub GravaPedidoAsync(ByVal CodEmpresas As Integer, ByVal CodPedidos As Integer, ByVal Numero As Integer, ByVal DataEmissao As Date, ByVal TipoPedido As Char, ByVal Status As Integer, ByVal CodClientes As Integer, ByVal CodNaturezaOperacao As Integer, ByVal CodFuncionarios As Integer, ByVal Observacoes As String, ByVal NumeroOrigem As String, ByVal CodBancos As Integer, ByVal TipoFrete As Integer, ByVal ValorFrete As Decimal, ByVal TipoEntrega As Integer, ByVal dsItens As System.Data.DataSet, ByVal CodCondicoes As Integer, ByVal userState As Object)
            If (Me.GravaPedidoOperationCompleted Is Nothing) Then
                Me.GravaPedidoOperationCompleted = AddressOf Me.OnGravaPedidoOperationCompleted
            End If
            Me.InvokeAsync("GravaPedido", New Object() {CodEmpresas, CodPedidos, Numero, DataEmissao, TipoPedido, Status, CodClientes, CodNaturezaOperacao, CodFuncionarios, Observacoes, NumeroOrigem, CodBancos, TipoFrete, ValorFrete, TipoEntrega, dsItens, CodCondicoes}, Me.GravaPedidoOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Builds GravaPedidoCompletedEventArgs only when a handler is subscribed.
        ''' </summary>
        Private Sub OnGravaPedidoOperationCompleted(ByVal arg As Object)
            If (Not (Me.GravaPedidoCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GravaPedidoCompleted(Me, New GravaPedidoCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Saves a production record with 16 values. origem is an OrigemProducoes value, which
        ''' XmlSerializer writes by member name, so renaming a member changes what the service
        ''' receives. The three date values are strings whose format rests entirely with the caller.
        ''' </summary>
        <System.Web.Services.Protocols.SoapHeaderAttribute("AuthenticationValue"),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GravaProducao", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GravaProducao(ByVal origem As OrigemProducoes, ByVal cod As Integer, ByVal edit As Boolean, ByVal codEmpresas As Integer, ByVal codClientes As Integer, ByVal codProducoesStatus As Integer, ByVal dataPrevisao As String, ByVal codProdutos As Integer, ByVal quantidade As Decimal, ByVal lote As String, ByVal observacao As String, ByVal dataAbertura As String, ByVal dataFechamento As String, ByVal numeroControle As String, ByVal codFuncionarios As Integer, ByVal dsProducaoComponentes As System.Data.DataSet) As String
            ' Components travel as a DataSet in the final position. Positions of the string dates
            ' dataPrevisao, dataAbertura and dataFechamento must not be exchanged, since all are
            ' String and the compiler cannot tell them apart.
            Dim results() As Object = Me.Invoke("GravaProducao", New Object() {origem, cod, edit, codEmpresas, codClientes, codProducoesStatus, dataPrevisao, codProdutos, quantidade, lote, observacao, dataAbertura, dataFechamento, numeroControle, codFuncionarios, dsProducaoComponentes})
            ' Returns the reply string from element zero.
            Return CType(results(0),String)
        End Function
        
        ''' <summary>
        ''' Forwards the 16 production values with a Nothing state object.
        ''' </summary>
        Public Overloads Sub GravaProducaoAsync(ByVal origem As OrigemProducoes, ByVal cod As Integer, ByVal edit As Boolean, ByVal codEmpresas As Integer, ByVal codClientes As Integer, ByVal codProducoesStatus As Integer, ByVal dataPrevisao As String, ByVal codProdutos As Integer, ByVal quantidade As Decimal, ByVal lote As String, ByVal observacao As String, ByVal dataAbertura As String, ByVal dataFechamento As String, ByVal numeroControle As String, ByVal codFuncionarios As Integer, ByVal dsProducaoComponentes As System.Data.DataSet)
            Me.GravaProducaoAsync(origem, cod, edit, codEmpresas, codClientes, codProducoesStatus, dataPrevisao, codProdutos, quantidade, lote, observacao, dataAbertura, dataFechamento, numeroControle, codFuncionarios, dsProducaoComponentes, Nothing)
        End Sub
        
        ''' <summary>
        ''' Starts the production save asynchronously, creating the completion delegate only on the
        ''' first call.
        ''' </summary>
        Public Overloads Sub GravaProducaoAsync(ByVal origem As OrigemProducoes, ByVal cod As Integer, ByVal edit As Boolean, ByVal codEmpresas As Integer, ByVal codClientes As Integer, ByVal codProducoesStatus As Integer, ByVal dataPrevisao As String, ByVal codProdutos As Integer, ByVal quantidade As Decimal, ByVal lote As String, ByVal observacao As String, ByVal dataAbertura As String, ByVal dataFechamento As String, ByVal numeroControle As String, ByVal codFuncionarios As Integer, ByVal dsProducaoComponentes As System.Data.DataSet, ByVal userState As Object)
            If (Me.GravaProducaoOperationCompleted Is Nothing) Then
                Me.GravaProducaoOperationCompleted = AddressOf Me.OnGravaProducaoOperationCompleted
            End If
            Me.InvokeAsync("GravaProducao", New Object() {origem, cod, edit, codEmpresas, codClientes, codProducoesStatus, dataPrevisao, codProdutos, quantidade, lote, observacao, dataAbertura, dataFechamento, numeroControle, codFuncionarios, dsProducaoComponentes}, Me.GravaProducaoOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Raises GravaProducaoCompleted with the reply, error, cancellation flag and state only
        ''' when a handler is attached.
        ''' </summary>
        Private Sub OnGravaProducaoOperationCompleted(ByVal arg As Object)
            If (Not (Me.GravaProducaoCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GravaProducaoCompleted(Me, New GravaProducaoCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Fetches a DataSet with no arguments. The request element is sent empty apart from the
        ''' authentication header.
        ''' </summary>
        <System.Web.Services.Protocols.SoapHeaderAttribute("AuthenticationValue"),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/RetornaGrupos", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function RetornaGrupos() As System.Data.DataSet
            ' New Object(-1) {} declares an array whose upper bound is -1, which in VB means zero
            ' elements, so no parameter elements are written.
            Dim results() As Object = Me.Invoke("RetornaGrupos", New Object(-1) {})
            ' Casts element zero to DataSet. If the reply carries no data set, the cast yields
            ' Nothing, so callers must test for it before reading tables.
            Return CType(results(0),System.Data.DataSet)
        End Function
        
        ''' <summary>
        ''' Forwards with no state object.
        ''' </summary>
        Public Overloads Sub RetornaGruposAsync()
            Me.RetornaGruposAsync(Nothing)
        End Sub
        
        ''' <summary>
        ''' Starts the group lookup asynchronously with the same empty argument array as the
        ''' blocking call.
        ''' </summary>
        Public Overloads Sub RetornaGruposAsync(ByVal userState As Object)
            If (Me.RetornaGruposOperationCompleted Is Nothing) Then
                Me.RetornaGruposOperationCompleted = AddressOf Me.OnRetornaGruposOperationCompleted
            End If
            Me.InvokeAsync("RetornaGrupos", New Object(-1) {}, Me.RetornaGruposOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Raises RetornaGruposCompleted only when subscribed, carrying the DataSet result or the
        ''' error.
        ''' </summary>
        Private Sub OnRetornaGruposOperationCompleted(ByVal arg As Object)
            If (Not (Me.RetornaGruposCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent RetornaGruposCompleted(Me, New RetornaGruposCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Looks up product data by a barcode string and returns the service's DataSet. The string
        ''' is sent as-is, so any trimming or padding must be done by the caller.
        ''' </summary>
        <System.Web.Services.Protocols.SoapHeaderAttribute("AuthenticationValue"),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/BuscaCodigodeBarras", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function BuscaCodigodeBarras(ByVal CodigoBarras As String) As System.Data.DataSet
            ' The single barcode value becomes one child element of the request.
            Dim results() As Object = Me.Invoke("BuscaCodigodeBarras", New Object() {CodigoBarras})
            ' Casts element zero to DataSet. A Nothing reply element yields Nothing.
            Return CType(results(0),System.Data.DataSet)
        End Function
        
        ''' <summary>
        ''' Forwards the barcode with a Nothing state object.
        ''' </summary>
        Public Overloads Sub BuscaCodigodeBarrasAsync(ByVal CodigoBarras As String)
            Me.BuscaCodigodeBarrasAsync(CodigoBarras, Nothing)
        End Sub
        
        ''' <summary>
        ''' Starts the barcode lookup asynchronously, reusing the cached completion delegate.
        ''' </summary>
        Public Overloads Sub BuscaCodigodeBarrasAsync(ByVal CodigoBarras As String, ByVal userState As Object)
            If (Me.BuscaCodigodeBarrasOperationCompleted Is Nothing) Then
                Me.BuscaCodigodeBarrasOperationCompleted = AddressOf Me.OnBuscaCodigodeBarrasOperationCompleted
            End If
            Me.InvokeAsync("BuscaCodigodeBarras", New Object() {CodigoBarras}, Me.BuscaCodigodeBarrasOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Raises BuscaCodigodeBarrasCompleted with the lookup result only when a handler is
        ''' listening.
        ''' </summary>
        Private Sub OnBuscaCodigodeBarrasOperationCompleted(ByVal arg As Object)
            If (Not (Me.BuscaCodigodeBarrasCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent BuscaCodigodeBarrasCompleted(Me, New BuscaCodigodeBarrasCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Requests kit components for a product code, price-table code and Decimal quantity,
        ''' returning them as a DataSet.
        ''' </summary>
        <System.Web.Services.Protocols.SoapHeaderAttribute("AuthenticationValue"),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/RetornaProdutosKit", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function RetornaProdutosKit(ByVal CodProdutos As Integer, ByVal CodTabelaPreco As Integer, ByVal Quantidade As Decimal) As System.Data.DataSet
            ' The order is product, price table, quantity. The first two are both Integer, so
            ' exchanging them would pass compilation and serialization unnoticed.
            Dim results() As Object = Me.Invoke("RetornaProdutosKit", New Object() {CodProdutos, CodTabelaPreco, Quantidade})
            ' Casts element zero to DataSet. A Nothing reply element yields Nothing.
            Return CType(results(0),System.Data.DataSet)
        End Function
        
        ''' <summary>
        ''' Forwards the three values with no state object.
        ''' </summary>
        Public Overloads Sub RetornaProdutosKitAsync(ByVal CodProdutos As Integer, ByVal CodTabelaPreco As Integer, ByVal Quantidade As Decimal)
            Me.RetornaProdutosKitAsync(CodProdutos, CodTabelaPreco, Quantidade, Nothing)
        End Sub
        
        ''' <summary>
        ''' Starts the kit lookup asynchronously, creating the completion delegate only once.
        ''' </summary>
        Public Overloads Sub RetornaProdutosKitAsync(ByVal CodProdutos As Integer, ByVal CodTabelaPreco As Integer, ByVal Quantidade As Decimal, ByVal userState As Object)
            If (Me.RetornaProdutosKitOperationCompleted Is Nothing) Then
                Me.RetornaProdutosKitOperationCompleted = AddressOf Me.OnRetornaProdutosKitOperationCompleted
            End If
            Me.InvokeAsync("RetornaProdutosKit", New Object() {CodProdutos, CodTabelaPreco, Quantidade}, Me.RetornaProdutosKitOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Raises RetornaProdutosKitCompleted only when subscribed.
        ''' </summary>
        Private Sub OnRetornaProdutosKitOperationCompleted(ByVal arg As Object)
            If (Not (Me.RetornaProdutosKitCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent RetornaProdutosKitCompleted(Me, New RetornaProdutosKitCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Searches products with twelve filters and returns a DataSet: company, three price-table
        ''' codes, product code, text filters for description, barcode and reference, three Boolean
        ''' switches and a client code.
        ''' </summary>
        <System.Web.Services.Protocols.SoapHeaderAttribute("AuthenticationValue"),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/RetornaProdutos", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function RetornaProdutos(ByVal CodEmpresas As Integer, ByVal CodTabelaPreco As Integer, ByVal CodProdutos As Integer, ByVal Descricao As String, ByVal CodigoBarras As String, ByVal Referencia As String, ByVal Estoque As Boolean, ByVal CodTabelaPreco2 As Integer, ByVal codTabelaPreco3 As Integer, ByVal RetornaEstoqueDisponivel As Boolean, ByVal LerProdutoCodigoGeradoBalanca As Boolean, ByVal codClientes As Integer) As System.Data.DataSet
            ' The three Booleans sit at positions 7, 10 and 11 (Estoque, RetornaEstoqueDisponivel,
            ' LerProdutoCodigoGeradoBalanca). Exchanging any two would compile and serialize fine
            ' but silently change what the service is asked to do.
            Dim results() As Object = Me.Invoke("RetornaProdutos", New Object() {CodEmpresas, CodTabelaPreco, CodProdutos, Descricao, CodigoBarras, Referencia, Estoque, CodTabelaPreco2, codTabelaPreco3, RetornaEstoqueDisponivel, LerProdutoCodigoGeradoBalanca, codClientes})
            ' Casts element zero to DataSet. A Nothing reply element yields Nothing, so check
            ' before reading tables.
            Return CType(results(0),System.Data.DataSet)
        End Function
        
        ''' <summary>
        ''' Forwards all twelve search values with a Nothing state object, so concurrent searches
        ''' started this way cannot be distinguished by UserState.
        ''' </summary>
        Public Overloads Sub RetornaProdutosAsync(ByVal CodEmpresas As Integer, ByVal CodTabelaPreco As Integer, ByVal CodProdutos As Integer, ByVal Descricao As String, ByVal CodigoBarras As String, ByVal Referencia As String, ByVal Estoque As Boolean, ByVal CodTabelaPreco2 As Integer, ByVal codTabelaPreco3 As Integer, ByVal RetornaEstoqueDisponivel As Boolean, ByVal LerProdutoCodigoGeradoBalanca As Boolean, ByVal codClientes As Integer)
            Me.RetornaProdutosAsync(CodEmpresas, CodTabelaPreco, CodProdutos, Descricao, CodigoBarras, Referencia, Estoque, CodTabelaPreco2, codTabelaPreco3, RetornaEstoqueDisponivel, LerProdutoCodigoGeradoBalanca, codClientes, Nothing)
        End Sub
        
    End Class
    
End Namespace
