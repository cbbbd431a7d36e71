Imports System.ComponentModel
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace WS_AlvoLin
    
    Partial Public Class WS_AlvoLin
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
        
        ''' <summary>
        ''' Calls a remote SOAP web service on behalf of the point-of-sale client. Each remote
        ''' operation gets a blocking function that hands its arguments to Invoke and casts the
        ''' first returned value. It also gets two Async overloads that start InvokeAsync and later
        ''' reach a private callback, which raises the matching Completed event. Each operation has
        ''' its own callback delegate field, created on the first async call and reused afterwards.
        ''' The private callback here, like every other one, does nothing unless a handler is
        ''' attached to its event; if one is, it repackages the framework's InvokeCompletedEventArgs
        ''' into the operation's own event-args type.
        ''' </summary>
        Private Sub OnPegaPrecoMinimoProdutoOperationCompleted(ByVal arg As Object)
            If (Not (Me.PegaPrecoMinimoProdutoCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent PegaPrecoMinimoProdutoCompleted(Me, New PegaPrecoMinimoProdutoCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' The attribute fixes the SOAP action and the request and response namespaces, and uses
        ''' wrapped literal style. In that style the request body is one element named after the
        ''' operation, holding one child element per parameter. The SoapHeader attribute makes the
        ''' proxy send the member named AuthenticationValue as a SOAP header on every call, so that
        ''' member must be set before the first call. The function blocks the calling thread until
        ''' the response arrives or the request fails.
        ''' </summary>
        <System.Web.Services.Protocols.SoapHeaderAttribute("AuthenticationValue"),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/CarregaDadosPosicaoCliente", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function CarregaDadosPosicaoCliente(ByVal CodClientes As Integer) As System.Data.DataTable
            ' Invoke finds this method's metadata by the name string, so the string must match the
            ' function name exactly. The array must list the arguments in the same order as the
            ' function's parameters. A SOAP fault from the server surfaces here as an exception,
            ' and nothing is returned.
            Dim results() As Object = Me.Invoke("CarregaDadosPosicaoCliente", New Object() {CodClientes})
            ' In wrapped style, results(0) holds the operation's return value. If the server
            ' returns an empty result, the Nothing passes through the cast unchanged. Any other
            ' type raises InvalidCastException.
            Return CType(results(0),System.Data.DataTable)
        End Function
        
        ''' <summary>
        ''' This overload passes Nothing as userState. The call can then only be told apart from
        ''' others by the order in which events arrive, and it cannot be cancelled by key.
        ''' </summary>
        Public Overloads Sub CarregaDadosPosicaoClienteAsync(ByVal CodClientes As Integer)
            Me.CarregaDadosPosicaoClienteAsync(CodClientes, Nothing)
        End Sub
        
        ''' <summary>
        ''' A non-Nothing userState comes back unchanged in the Completed event args. It also serves
        ''' as the key that the base class's CancelAsync uses to find this pending call.
        ''' </summary>
        Public Overloads Sub CarregaDadosPosicaoClienteAsync(ByVal CodClientes As Integer, ByVal userState As Object)
            ' The callback delegate is created lazily and kept in its field, so repeated async
            ' calls reuse one delegate instead of allocating a new one each time.
            If (Me.CarregaDadosPosicaoClienteOperationCompleted Is Nothing) Then
                Me.CarregaDadosPosicaoClienteOperationCompleted = AddressOf Me.OnCarregaDadosPosicaoClienteOperationCompleted
            End If
            ' InvokeAsync returns at once. The callback runs later through the synchronization
            ' context captured at this call, which in a Windows Forms app is the UI thread that
            ' started the call.
            Me.InvokeAsync("CarregaDadosPosicaoCliente", New Object() {CodClientes}, Me.CarregaDadosPosicaoClienteOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' This runs when the async call ends, whether it succeeded, failed or was cancelled. All
        ''' three outcomes arrive through the same argument.
        ''' </summary>
        Private Sub OnCarregaDadosPosicaoClienteOperationCompleted(ByVal arg As Object)
            ' Without a subscriber, the result or error of the call is dropped here and no
            ' exception reaches the caller.
            If (Not (Me.CarregaDadosPosicaoClienteCompletedEvent) Is Nothing) Then
                ' The base class always passes an InvokeCompletedEventArgs boxed as Object, so
                ' this cast matches what InvokeAsync delivers.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Results holds the same array the synchronous path reads from, so the event args
                ' expose the value that results(0) would have held. Error, Cancelled and UserState
                ' are forwarded unchanged.
                RaiseEvent CarregaDadosPosicaoClienteCompleted(Me, New CarregaDadosPosicaoClienteCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' The SQL text travels to the server as one string element, unchanged by this client. The
        ''' server's reply comes back deserialized as a DataTable.
        ''' </summary>
        <System.Web.Services.Protocols.SoapHeaderAttribute("AuthenticationValue"),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GeraTabelaWeb", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GeraTabelaWeb(ByVal SQL As String) As System.Data.DataTable
            ' The string is packed as the single element of the argument array. A Nothing string
            ' is still sent, in the form the XmlSerializer gives a null string.
            Dim results() As Object = Me.Invoke("GeraTabelaWeb", New Object() {SQL})
            Return CType(results(0),System.Data.DataTable)
        End Function
        
        Public Overloads Sub GeraTabelaWebAsync(ByVal SQL As String)
            Me.GeraTabelaWebAsync(SQL, Nothing)
        End Sub
        
        ''' <summary>
        ''' Two overlapping calls started with Nothing as userState raise their Completed events
        ''' separately. Only a distinct userState lets a handler tell which query a result belongs
        ''' to.
        ''' </summary>
        Public Overloads Sub GeraTabelaWebAsync(ByVal SQL As String, ByVal userState As Object)
            If (Me.GeraTabelaWebOperationCompleted Is Nothing) Then
                Me.GeraTabelaWebOperationCompleted = AddressOf Me.OnGeraTabelaWebOperationCompleted
            End If
            Me.InvokeAsync("GeraTabelaWeb", New Object() {SQL}, Me.GeraTabelaWebOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' The args type is built from the same four fields as in the other callbacks. This keeps
        ''' every Completed event shaped the same way for handlers.
        ''' </summary>
        Private Sub OnGeraTabelaWebOperationCompleted(ByVal arg As Object)
            If (Not (Me.GeraTabelaWebCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GeraTabelaWebCompleted(Me, New GeraTabelaWebCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' This operation returns a Boolean rather than a table or string, so the cast in the
        ''' synchronous function differs from the others.
        ''' </summary>
        <System.Web.Services.Protocols.SoapHeaderAttribute("AuthenticationValue"),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/VerificaFormaPagamentoPix", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function VerificaFormaPagamentoPix(ByVal CodNotas As Integer) As Boolean
            Dim results() As Object = Me.Invoke("VerificaFormaPagamentoPix", New Object() {CodNotas})
            ' In VB, CType of Nothing to Boolean yields False rather than throwing. An empty
            ' result therefore reads as False, the same as an explicit negative answer.
            Return CType(results(0),Boolean)
        End Function
        
        Public Overloads Sub VerificaFormaPagamentoPixAsync(ByVal CodNotas As Integer)
            Me.VerificaFormaPagamentoPixAsync(CodNotas, Nothing)
        End Sub
        
        ''' <summary>
        ''' The Integer argument is boxed into the Object array. A value type can never be Nothing
        ''' on the wire, unlike the string and object operations.
        ''' </summary>
        Public Overloads Sub VerificaFormaPagamentoPixAsync(ByVal CodNotas As Integer, ByVal userState As Object)
            If (Me.VerificaFormaPagamentoPixOperationCompleted Is Nothing) Then
                Me.VerificaFormaPagamentoPixOperationCompleted = AddressOf Me.OnVerificaFormaPagamentoPixOperationCompleted
            End If
            Me.InvokeAsync("VerificaFormaPagamentoPix", New Object() {CodNotas}, Me.VerificaFormaPagamentoPixOperationCompleted, userState)
        End Sub
        
        Private Sub OnVerificaFormaPagamentoPixOperationCompleted(ByVal arg As Object)
            If (Not (Me.VerificaFormaPagamentoPixCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent VerificaFormaPagamentoPixCompleted(Me, New VerificaFormaPagamentoPixCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' In wrapped style the child element takes its name from the parameter name. Here that is
        ''' codNotas, with a lower-case first letter, while VerificaFormaPagamentoPix uses CodNotas.
        ''' XML names are case-sensitive, so renaming either parameter changes the request the
        ''' server receives.
        ''' </summary>
        <System.Web.Services.Protocols.SoapHeaderAttribute("AuthenticationValue"),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/RealizaDevolucaoPix", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function RealizaDevolucaoPix(ByVal codNotas As Integer) As String
            Dim results() As Object = Me.Invoke("RealizaDevolucaoPix", New Object() {codNotas})
            ' A Nothing string passes through CType unchanged. The caller must therefore tell an
            ' empty reply apart from an empty string itself.
            Return CType(results(0),String)
        End Function
        
        Public Overloads Sub RealizaDevolucaoPixAsync(ByVal codNotas As Integer)
            Me.RealizaDevolucaoPixAsync(codNotas, Nothing)
        End Sub
        
        ''' <summary>
        ''' Like every async start here, this one stores the callback in its own field. Operations
        ''' never share a delegate, so each one raises only its own Completed event.
        ''' </summary>
        Public Overloads Sub RealizaDevolucaoPixAsync(ByVal codNotas As Integer, ByVal userState As Object)
            If (Me.RealizaDevolucaoPixOperationCompleted Is Nothing) Then
                Me.RealizaDevolucaoPixOperationCompleted = AddressOf Me.OnRealizaDevolucaoPixOperationCompleted
            End If
            Me.InvokeAsync("RealizaDevolucaoPix", New Object() {codNotas}, Me.RealizaDevolucaoPixOperationCompleted, userState)
        End Sub
        
        Private Sub OnRealizaDevolucaoPixOperationCompleted(ByVal arg As Object)
            If (Not (Me.RealizaDevolucaoPixCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent RealizaDevolucaoPixCompleted(Me, New RealizaDevolucaoPixCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' The object argument is turned into XML by the XmlSerializer, which writes its public
        ''' fields and read-write properties. Adding, renaming or removing such a member changes the
        ''' message sent to the server.
        ''' </summary>
        <System.Web.Services.Protocols.SoapHeaderAttribute("AuthenticationValue"),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/AtualizarDadosCFe", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function AtualizarDadosCFe(ByVal dadosCfe As DadosAtualizarCfe) As String
            ' The complex argument is passed by reference inside the array. Serialization reads
            ' its state at the moment Invoke runs.
            Dim results() As Object = Me.Invoke("AtualizarDadosCFe", New Object() {dadosCfe})
            Return CType(results(0),String)
        End Function
        
        Public Overloads Sub AtualizarDadosCFeAsync(ByVal dadosCfe As DadosAtualizarCfe)
            Me.AtualizarDadosCFeAsync(dadosCfe, Nothing)
        End Sub
        
        ''' <summary>
        ''' In the async path the argument is serialized on the request path after this call
        ''' returns. If the caller changes the object right after starting the call, that change may
        ''' reach the server.
        ''' </summary>
        Public Overloads Sub AtualizarDadosCFeAsync(ByVal dadosCfe As DadosAtualizarCfe, ByVal userState As Object)
            If (Me.AtualizarDadosCFeOperationCompleted Is Nothing) Then
                Me.AtualizarDadosCFeOperationCompleted = AddressOf Me.OnAtualizarDadosCFeOperationCompleted
            End If
            Me.InvokeAsync("AtualizarDadosCFe", New Object() {dadosCfe}, Me.AtualizarDadosCFeOperationCompleted, userState)
        End Sub
        
        Private Sub OnAtualizarDadosCFeOperationCompleted(ByVal arg As Object)
            If (Not (Me.AtualizarDadosCFeCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent AtualizarDadosCFeCompleted(Me, New AtualizarDadosCFeCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' This is the only operation here with two parameters of different kinds, an Object array
        ''' and an Integer. The Invoke array must keep them in that order.
        ''' </summary>
        <System.Web.Services.Protocols.SoapHeaderAttribute("AuthenticationValue"),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/QuerySQLAtualizaSituacaoTitulosHSVP", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function QuerySQLAtualizaSituacaoTitulosHSVP(ByVal codClientes() As Object, ByVal codSituacaoTitulo As Integer) As String
            ' The client-code array travels as one argument. Each element is written by the
            ' XmlSerializer using its runtime type, so the elements should be types the serializer
            ' can handle as Object.
            Dim results() As Object = Me.Invoke("QuerySQLAtualizaSituacaoTitulosHSVP", New Object() {codClientes, codSituacaoTitulo})
            Return CType(results(0),String)
        End Function
        
        Public Overloads Sub QuerySQLAtualizaSituacaoTitulosHSVPAsync(ByVal codClientes() As Object, ByVal codSituacaoTitulo As Integer)
            Me.QuerySQLAtualizaSituacaoTitulosHSVPAsync(codClientes, codSituacaoTitulo, Nothing)
        End Sub
        
        ''' <summary>
        ''' The userState comes last after both operation arguments. Swapping the array order in the
        ''' InvokeAsync call would send the Integer in the array's place.
        ''' </summary>
        Public Overloads Sub QuerySQLAtualizaSituacaoTitulosHSVPAsync(ByVal codClientes() As Object, ByVal codSituacaoTitulo As Integer, ByVal userState As Object)
            If (Me.QuerySQLAtualizaSituacaoTitulosHSVPOperationCompleted Is Nothing) Then
                Me.QuerySQLAtualizaSituacaoTitulosHSVPOperationCompleted = AddressOf Me.OnQuerySQLAtualizaSituacaoTitulosHSVPOperationCompleted
            End If
            Me.InvokeAsync("QuerySQLAtualizaSituacaoTitulosHSVP", New Object() {codClientes, codSituacaoTitulo}, Me.QuerySQLAtualizaSituacaoTitulosHSVPOperationCompleted, userState)
        End Sub
        
        Private Sub OnQuerySQLAtualizaSituacaoTitulosHSVPOperationCompleted(ByVal arg As Object)
            If (Not (Me.QuerySQLAtualizaSituacaoTitulosHSVPCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent QuerySQLAtualizaSituacaoTitulosHSVPCompleted(Me, New QuerySQLAtualizaSituacaoTitulosHSVPCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' The record argument is serialized from its public members in the same way as the CFe
        ''' data object. The server's string reply is returned without any check.
        ''' </summary>
        <System.Web.Services.Protocols.SoapHeaderAttribute("AuthenticationValue"),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GravarLancamentoCaixaCego", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GravarLancamentoCaixaCego(ByVal mv_LancamentoCaixaCego As MV_LancamentosCaixaCego) As String
            Dim results() As Object = Me.Invoke("GravarLancamentoCaixaCego", New Object() {mv_LancamentoCaixaCego})
            Return CType(results(0),String)
        End Function
        
        Public Overloads Sub GravarLancamentoCaixaCegoAsync(ByVal mv_LancamentoCaixaCego As MV_LancamentosCaixaCego)
            Me.GravarLancamentoCaixaCegoAsync(mv_LancamentoCaixaCego, Nothing)
        End Sub
        
        ''' <summary>
        ''' Retrying a failed async save means calling this again with the same record. The client
        ''' itself keeps no memory of earlier attempts.
        ''' </summary>
        Public Overloads Sub GravarLancamentoCaixaCegoAsync(ByVal mv_LancamentoCaixaCego As MV_LancamentosCaixaCego, ByVal userState As Object)
            If (Me.GravarLancamentoCaixaCegoOperationCompleted Is Nothing) Then
                Me.GravarLancamentoCaixaCegoOperationCompleted = AddressOf Me.OnGravarLancamentoCaixaCegoOperationCompleted
            End If
            Me.InvokeAsync("GravarLancamentoCaixaCego", New Object() {mv_LancamentoCaixaCego}, Me.GravarLancamentoCaixaCegoOperationCompleted, userState)
        End Sub
        
        Private Sub OnGravarLancamentoCaixaCegoOperationCompleted(ByVal arg As Object)
            If (Not (Me.GravarLancamentoCaixaCegoCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GravarLancamentoCaixaCegoCompleted(Me, New GravarLancamentoCaixaCegoCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' The Integer identifier is the whole request. The reply table's columns are whatever the
        ''' server sends, since the cast checks only the DataTable type.
        ''' </summary>
        <System.Web.Services.Protocols.SoapHeaderAttribute("AuthenticationValue"),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/RetornaCaixaCego", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function RetornaCaixaCego(ByVal codCaixa As Integer) As System.Data.DataTable
            Dim results() As Object = Me.Invoke("RetornaCaixaCego", New Object() {codCaixa})
            Return CType(results(0),System.Data.DataTable)
        End Function
        
        Public Overloads Sub RetornaCaixaCegoAsync(ByVal codCaixa As Integer)
            Me.RetornaCaixaCegoAsync(codCaixa, Nothing)
        End Sub
        
        ''' <summary>
        ''' If the same non-Nothing userState is reused while an earlier call with it is still
        ''' pending, the base class rejects the new call instead of queuing it.
        ''' </summary>
        Public Overloads Sub RetornaCaixaCegoAsync(ByVal codCaixa As Integer, ByVal userState As Object)
            If (Me.RetornaCaixaCegoOperationCompleted Is Nothing) Then
                Me.RetornaCaixaCegoOperationCompleted = AddressOf Me.OnRetornaCaixaCegoOperationCompleted
            End If
            Me.InvokeAsync("RetornaCaixaCego", New Object() {codCaixa}, Me.RetornaCaixaCegoOperationCompleted, userState)
        End Sub
        
        Private Sub OnRetornaCaixaCegoOperationCompleted(ByVal arg As Object)
            If (Not (Me.RetornaCaixaCegoCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent RetornaCaixaCegoCompleted(Me, New RetornaCaixaCegoCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' The action URI, the operation name and the function name all contain a non-ASCII
        ''' character. The string passed to Invoke must match the function name byte for byte, so
        ''' the source file must keep its encoding.
        ''' </summary>
        <System.Web.Services.Protocols.SoapHeaderAttribute("AuthenticationValue"),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/PesquisaCaixaLançamento", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function PesquisaCaixaLançamento(ByVal codCaixa As Integer) As System.Data.DataTable
            ' The name lookup here depends on the exact spelling, including the cedilla. A
            ' plain-ASCII spelling would fail to find this method's metadata.
            Dim results() As Object = Me.Invoke("PesquisaCaixaLançamento", New Object() {codCaixa})
            Return CType(results(0),System.Data.DataTable)
        End Function
        
        Public Overloads Sub PesquisaCaixaLançamentoAsync(ByVal codCaixa As Integer)
            Me.PesquisaCaixaLançamentoAsync(codCaixa, Nothing)
        End Sub
        
        ''' <summary>
        ''' The handler field and the callback method carry the same accented name. Renaming one
        ''' without the others breaks the AddressOf binding at compile time.
        ''' </summary>
        Public Overloads Sub PesquisaCaixaLançamentoAsync(ByVal codCaixa As Integer, ByVal userState As Object)
            If (Me.PesquisaCaixaLançamentoOperationCompleted Is Nothing) Then
                Me.PesquisaCaixaLançamentoOperationCompleted = AddressOf Me.OnPesquisaCaixaLançamentoOperationCompleted
            End If
            Me.InvokeAsync("PesquisaCaixaLançamento", New Object() {codCaixa}, Me.PesquisaCaixaLançamentoOperationCompleted, userState)
        End Sub
        
        Private Sub OnPesquisaCaixaLançamentoOperationCompleted(ByVal arg As Object)
            If (Not (Me.PesquisaCaixaLançamentoCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent PesquisaCaixaLançamentoCompleted(Me, New PesquisaCaixaLançamentoCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' This operation returns a whole DataSet rather than a single table, so the reply can hold
        ''' several related tables. The products argument is a single string, not an array.
        ''' </summary>
        <System.Web.Services.Protocols.SoapHeaderAttribute("AuthenticationValue"),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/RetornaRegrasPromocoes", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function RetornaRegrasPromocoes(ByVal CodEmpresas As Integer, ByVal CodProdutos As String) As System.Data.DataSet
            ' The company code goes first and the product string second, matching the parameter
            ' order the proxy's metadata expects.
            Dim results() As Object = Me.Invoke("RetornaRegrasPromocoes", New Object() {CodEmpresas, CodProdutos})
            Return CType(results(0),System.Data.DataSet)
        End Function
        
        Public Overloads Sub RetornaRegrasPromocoesAsync(ByVal CodEmpresas As Integer, ByVal CodProdutos As String)
            Me.RetornaRegrasPromocoesAsync(CodEmpresas, CodProdutos, Nothing)
        End Sub
        
        ''' <summary>
        ''' Unlike the single-argument operations, this overload forwards two operation arguments
        ''' before the userState.
        ''' </summary>
        Public Overloads Sub RetornaRegrasPromocoesAsync(ByVal CodEmpresas As Integer, ByVal CodProdutos As String, ByVal userState As Object)
            If (Me.RetornaRegrasPromocoesOperationCompleted Is Nothing) Then
                Me.RetornaRegrasPromocoesOperationCompleted = AddressOf Me.OnRetornaRegrasPromocoesOperationCompleted
            End If
            Me.InvokeAsync("RetornaRegrasPromocoes", New Object() {CodEmpresas, CodProdutos}, Me.RetornaRegrasPromocoesOperationCompleted, userState)
        End Sub
        
        Private Sub OnRetornaRegrasPromocoesOperationCompleted(ByVal arg As Object)
            If (Not (Me.RetornaRegrasPromocoesCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent RetornaRegrasPromocoesCompleted(Me, New RetornaRegrasPromocoesCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' The result is returned as a String. Any parsing into a date or number is left to the
        ''' caller.
        ''' </summary>
        <System.Web.Services.Protocols.SoapHeaderAttribute("AuthenticationValue"),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/RetornaValidadeCertificado", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function RetornaValidadeCertificado(ByVal CodEmpresas As Integer) As String
            Dim results() As Object = Me.Invoke("RetornaValidadeCertificado", New Object() {CodEmpresas})
            Return CType(results(0),String)
        End Function
        
        Public Overloads Sub RetornaValidadeCertificadoAsync(ByVal CodEmpresas As Integer)
            Me.RetornaValidadeCertificadoAsync(CodEmpresas, Nothing)
        End Sub
        
        Public Overloads Sub RetornaValidadeCertificadoAsync(ByVal CodEmpresas As Integer, ByVal userState As Object)
            If (Me.RetornaValidadeCertificadoOperationCompleted Is Nothing) Then
                Me.RetornaValidadeCertificadoOperationCompleted = AddressOf Me.OnRetornaValidadeCertificadoOperationCompleted
            End If
            Me.InvokeAsync("RetornaValidadeCertificado", New Object() {CodEmpresas}, Me.RetornaValidadeCertificadoOperationCompleted, userState)
        End Sub
        
        Private Sub OnRetornaValidadeCertificadoOperationCompleted(ByVal arg As Object)
            If (Not (Me.RetornaValidadeCertificadoCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent RetornaValidadeCertificadoCompleted(Me, New RetornaValidadeCertificadoCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' This operation takes no arguments. The wrapped request element is still sent, with no
        ''' child elements.
        ''' </summary>
        <System.Web.Services.Protocols.SoapHeaderAttribute("AuthenticationValue"),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/VerificaLicenca", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function VerificaLicenca() As String
            ' New Object(-1) {} creates an empty array, which matches the zero parameters of this
            ' method. Passing Nothing instead of an empty array would not describe an empty
            ' argument list.
            Dim results() As Object = Me.Invoke("VerificaLicenca", New Object(-1) {})
            Return CType(results(0),String)
        End Function
        
        Public Overloads Sub VerificaLicencaAsync()
            Me.VerificaLicencaAsync(Nothing)
        End Sub
        
        Public Overloads Sub VerificaLicencaAsync(ByVal userState As Object)
            If (Me.VerificaLicencaOperationCompleted Is Nothing) Then
                Me.VerificaLicencaOperationCompleted = AddressOf Me.OnVerificaLicencaOperationCompleted
            End If
            ' The async path also sends the empty argument array, so both paths produce the same
            ' request.
            Me.InvokeAsync("VerificaLicenca", New Object(-1) {}, Me.VerificaLicencaOperationCompleted, userState)
        End Sub
        
        Private Sub OnVerificaLicencaOperationCompleted(ByVal arg As Object)
            If (Not (Me.VerificaLicencaCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent VerificaLicencaCompleted(Me, New VerificaLicencaCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' A DataSet argument is serialized as XML and carries its own schema, so the server can
        ''' rebuild the tables, columns and row states from the message alone.
        ''' </summary>
        <System.Web.Services.Protocols.SoapHeaderAttribute("AuthenticationValue"),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GravaItensPreVenda", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GravaItensPreVenda(ByVal ds As System.Data.DataSet) As String
            ' The whole DataSet is sent in one request. Large sets make a proportionally large
            ' SOAP message and a longer blocking call.
            Dim results() As Object = Me.Invoke("GravaItensPreVenda", New Object() {ds})
            Return CType(results(0),String)
        End Function
        
        Public Overloads Sub GravaItensPreVendaAsync(ByVal ds As System.Data.DataSet)
            Me.GravaItensPreVendaAsync(ds, Nothing)
        End Sub
        
        Public Overloads Sub GravaItensPreVendaAsync(ByVal ds As System.Data.DataSet, ByVal userState As Object)
            If (Me.GravaItensPreVendaOperationCompleted Is Nothing) Then
                Me.GravaItensPreVendaOperationCompleted = AddressOf Me.OnGravaItensPreVendaOperationCompleted
            End If
            Me.InvokeAsync("GravaItensPreVenda", New Object() {ds}, Me.GravaItensPreVendaOperationCompleted, userState)
        End Sub
        
        Private Sub OnGravaItensPreVendaOperationCompleted(ByVal arg As Object)
            If (Not (Me.GravaItensPreVendaCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GravaItensPreVendaCompleted(Me, New GravaItensPreVendaCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' The identifier goes over as a String, and the code comes back as a String. Neither value
        ''' is checked or converted on this side.
        ''' </summary>
        <System.Web.Services.Protocols.SoapHeaderAttribute("AuthenticationValue"),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/RetornaCodValePresente", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function RetornaCodValePresente(ByVal IdValePresente As String) As String
            Dim results() As Object = Me.Invoke("RetornaCodValePresente", New Object() {IdValePresente})
            Return CType(results(0),String)
        End Function
        
        Public Overloads Sub RetornaCodValePresenteAsync(ByVal IdValePresente As String)
            Me.RetornaCodValePresenteAsync(IdValePresente, Nothing)
        End Sub
        
        ''' <summary>
        ''' The completed event for this lookup carries the code in its Results array at index 0,
        ''' the same slot the synchronous function reads.
        ''' </summary>
        Public Overloads Sub RetornaCodValePresenteAsync(ByVal IdValePresente As String, ByVal userState As Object)
            If (Me.RetornaCodValePresenteOperationCompleted Is Nothing) Then
                Me.RetornaCodValePresenteOperationCompleted = AddressOf Me.OnRetornaCodValePresenteOperationCompleted
            End If
            Me.InvokeAsync("RetornaCodValePresente", New Object() {IdValePresente}, Me.RetornaCodValePresenteOperationCompleted, userState)
        End Sub
        
        Private Sub OnRetornaCodValePresenteOperationCompleted(ByVal arg As Object)
            If (Not (Me.RetornaCodValePresenteCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent RetornaCodValePresenteCompleted(Me, New RetornaCodValePresenteCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' This takes an Integer code, while RetornaCodValePresente takes a string identifier. The
        ''' reply is a String whose meaning is decided by the server.
        ''' </summary>
        <System.Web.Services.Protocols.SoapHeaderAttribute("AuthenticationValue"),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/VerificaValePresente", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function VerificaValePresente(ByVal Cod As Integer) As String
            Dim results() As Object = Me.Invoke("VerificaValePresente", New Object() {Cod})
            Return CType(results(0),String)
        End Function
        
        Public Overloads Sub VerificaValePresenteAsync(ByVal Cod As Integer)
            Me.VerificaValePresenteAsync(Cod, Nothing)
        End Sub
        
        ''' <summary>
        ''' The callback field is assigned once per proxy instance. A second proxy instance keeps
        ''' its own field and its own delegate.
        ''' </summary>
        Public Overloads Sub VerificaValePresenteAsync(ByVal Cod As Integer, ByVal userState As Object)
            If (Me.VerificaValePresenteOperationCompleted Is Nothing) Then
                Me.VerificaValePresenteOperationCompleted = AddressOf Me.OnVerificaValePresenteOperationCompleted
            End If
            ' The Integer code is boxed into the argument array. Completion is reported through
            ' the callback bound to this operation's field.
            Me.InvokeAsync("VerificaValePresente", New Object() {Cod}, Me.VerificaValePresenteOperationCompleted, userState)
        End Sub
        
    End Class
    
End Namespace
