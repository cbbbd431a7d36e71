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
        ''' Starts the RetornaProdutos call in the background and returns at once. The result
        ''' arrives later through the RetornaProdutosCompleted event. The twelve values go into the
        ''' object array in the same order as the parameters of the service method named
        ''' "RetornaProdutos", and the base class serializes them by position. Reordering the array,
        ''' or adding a value to it, sends the wrong data to the wrong parameter. The base class
        ''' files each pending call under its userState and refuses a second call whose userState is
        ''' already pending, so give concurrent calls distinct state objects.
        ''' </summary>
        Public Overloads Sub RetornaProdutosAsync(ByVal CodEmpresas As Integer, ByVal CodTabelaPreco As Integer, ByVal CodProdutos As Integer, ByVal Descricao As String, ByVal CodigoBarras As String, ByVal Referencia As String, ByVal Estoque As Boolean, ByVal CodTabelaPreco2 As Integer, ByVal codTabelaPreco3 As Integer, ByVal RetornaEstoqueDisponivel As Boolean, ByVal LerProdutoCodigoGeradoBalanca As Boolean, ByVal codClientes As Integer, ByVal userState As Object)
            ' The completion delegate is created on the first async call and kept in the field, so
            ' later calls reuse the same instance.
            If (Me.RetornaProdutosOperationCompleted Is Nothing) Then
                Me.RetornaProdutosOperationCompleted = AddressOf Me.OnRetornaProdutosOperationCompleted
            End If
            ' InvokeAsync records the synchronization context of the calling thread, such as a
            ' Windows Forms UI thread, and posts the completion callback back to it. Event
            ' handlers therefore run on the thread that started the call, when that thread has
            ' such a context.
            Me.InvokeAsync("RetornaProdutos", New Object() {CodEmpresas, CodTabelaPreco, CodProdutos, Descricao, CodigoBarras, Referencia, Estoque, CodTabelaPreco2, codTabelaPreco3, RetornaEstoqueDisponivel, LerProdutoCodigoGeradoBalanca, codClientes}, Me.RetornaProdutosOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Runs when the background call finishes, whether it succeeded, failed or was cancelled.
        ''' The base class always passes an InvokeCompletedEventArgs in arg, so the CType cast below
        ''' relies on that.
        ''' </summary>
        Private Sub OnRetornaProdutosOperationCompleted(ByVal arg As Object)
            ' If no handler is attached, the outcome is dropped without any notice, and that
            ' includes a server fault. Subscribe before calling RetornaProdutosAsync if the result
            ' or error matters.
            If (Not (Me.RetornaProdutosCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Results, Error, Cancelled and UserState are copied unchanged into the event
                ' arguments. When the call failed, Error holds the exception and Results should
                ' not be trusted. UserState lets a handler tell which of several outstanding calls
                ' this completion belongs to.
                RaiseEvent RetornaProdutosCompleted(Me, New RetornaProdutosCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' The synchronous lot lookup blocks the calling thread until the server replies. It sends
        ''' the object held in the AuthenticationValue member as a SOAP header at the moment of the
        ''' call. Wrapped literal style places the two arguments inside one request element named
        ''' after the method. A SOAP fault from the server surfaces as an exception thrown by
        ''' Invoke, not as a special return value.
        ''' </summary>
        <System.Web.Services.Protocols.SoapHeaderAttribute("AuthenticationValue"),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/RetornaProdutosLotes", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function RetornaProdutosLotes(ByVal CodProdutos As Integer, ByVal CodEmpresas As Integer) As System.Data.DataSet
            ' The array order, product code first and company code second, must match this
            ' method's own parameter order. Here that order is the reverse of the Gertec and
            ' stock-grade calls below.
            Dim results() As Object = Me.Invoke("RetornaProdutosLotes", New Object() {CodProdutos, CodEmpresas})
            ' The reply is deserialized into an object array whose first element is the return
            ' value. If the server sends no element, CType of Nothing yields Nothing rather than
            ' throwing, so callers should check for a missing DataSet.
            Return CType(results(0),System.Data.DataSet)
        End Function
        
        ''' <summary>
        ''' Convenience overload that passes Nothing as userState. Because pending calls are keyed
        ''' by userState, a second call through this overload before the first completes is rejected
        ''' by the base class.
        ''' </summary>
        Public Overloads Sub RetornaProdutosLotesAsync(ByVal CodProdutos As Integer, ByVal CodEmpresas As Integer)
            Me.RetornaProdutosLotesAsync(CodProdutos, CodEmpresas, Nothing)
        End Sub
        
        Public Overloads Sub RetornaProdutosLotesAsync(ByVal CodProdutos As Integer, ByVal CodEmpresas As Integer, ByVal userState As Object)
            ' The delegate is created once, as in the other async methods. Every
            ' RetornaProdutosLotes completion goes through
            ' OnRetornaProdutosLotesOperationCompleted.
            If (Me.RetornaProdutosLotesOperationCompleted Is Nothing) Then
                Me.RetornaProdutosLotesOperationCompleted = AddressOf Me.OnRetornaProdutosLotesOperationCompleted
            End If
            ' Same argument order as the synchronous RetornaProdutosLotes: product code, then
            ' company code.
            Me.InvokeAsync("RetornaProdutosLotes", New Object() {CodProdutos, CodEmpresas}, Me.RetornaProdutosLotesOperationCompleted, userState)
        End Sub
        
        Private Sub OnRetornaProdutosLotesOperationCompleted(ByVal arg As Object)
            ' The completion is silently lost when nothing is subscribed to
            ' RetornaProdutosLotesCompleted.
            If (Not (Me.RetornaProdutosLotesCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The event arguments carry the raw result array. An error or a cancellation is
                ' reported through Error and Cancelled rather than being thrown here.
                RaiseEvent RetornaProdutosLotesCompleted(Me, New RetornaProdutosLotesCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Blocking call that sends a company code and a price table code and returns the server's
        ''' DataSet. It carries the same AuthenticationValue header as every operation in this
        ''' class.
        ''' </summary>
        <System.Web.Services.Protocols.SoapHeaderAttribute("AuthenticationValue"),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/RetornaProdutosGertec", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function RetornaProdutosGertec(ByVal CodEmpresas As Integer, ByVal CodTabelaPreco As Integer) As System.Data.DataSet
            ' Company code comes first and price table second. Swapping them still compiles and
            ' serializes without complaint, because both are Integer, but the server would read
            ' each value as the other parameter.
            Dim results() As Object = Me.Invoke("RetornaProdutosGertec", New Object() {CodEmpresas, CodTabelaPreco})
            ' A missing return element becomes Nothing; any other type in that slot makes CType
            ' throw InvalidCastException.
            Return CType(results(0),System.Data.DataSet)
        End Function
        
        Public Overloads Sub RetornaProdutosGertecAsync(ByVal CodEmpresas As Integer, ByVal CodTabelaPreco As Integer)
            ' Forwards with a Nothing userState, so only one such call should be pending at a time
            ' on this instance.
            Me.RetornaProdutosGertecAsync(CodEmpresas, CodTabelaPreco, Nothing)
        End Sub
        
        Public Overloads Sub RetornaProdutosGertecAsync(ByVal CodEmpresas As Integer, ByVal CodTabelaPreco As Integer, ByVal userState As Object)
            If (Me.RetornaProdutosGertecOperationCompleted Is Nothing) Then
                Me.RetornaProdutosGertecOperationCompleted = AddressOf Me.OnRetornaProdutosGertecOperationCompleted
            End If
            ' The two integers travel in the same order as in RetornaProdutosGertec. The
            ' completion goes to OnRetornaProdutosGertecOperationCompleted on the caller's
            ' synchronization context.
            Me.InvokeAsync("RetornaProdutosGertec", New Object() {CodEmpresas, CodTabelaPreco}, Me.RetornaProdutosGertecOperationCompleted, userState)
        End Sub
        
        Private Sub OnRetornaProdutosGertecOperationCompleted(ByVal arg As Object)
            ' Only raises the event when at least one handler is attached.
            If (Not (Me.RetornaProdutosGertecCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent RetornaProdutosGertecCompleted(Me, New RetornaProdutosGertecCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Sends a pre-sale code and a terminal code and returns the server's reply as a String.
        ''' The meaning of that text is decided by the server. A null or missing reply comes back as
        ''' Nothing, so compare with care.
        ''' </summary>
        <System.Web.Services.Protocols.SoapHeaderAttribute("AuthenticationValue"),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/SetaStatusEmitido", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function SetaStatusEmitido(ByVal CodPreVenda As Integer, ByVal CodTerminal As Integer) As String
            ' The order is pre-sale code, then terminal code. Both are Integer, so a swap would go
            ' unnoticed until the server acts on the wrong record.
            Dim results() As Object = Me.Invoke("SetaStatusEmitido", New Object() {CodPreVenda, CodTerminal})
            Return CType(results(0),String)
        End Function
        
        Public Overloads Sub SetaStatusEmitidoAsync(ByVal CodPreVenda As Integer, ByVal CodTerminal As Integer)
            ' Passes Nothing as userState; overlapping calls need the three-argument overload with
            ' distinct state objects.
            Me.SetaStatusEmitidoAsync(CodPreVenda, CodTerminal, Nothing)
        End Sub
        
        Public Overloads Sub SetaStatusEmitidoAsync(ByVal CodPreVenda As Integer, ByVal CodTerminal As Integer, ByVal userState As Object)
            If (Me.SetaStatusEmitidoOperationCompleted Is Nothing) Then
                Me.SetaStatusEmitidoOperationCompleted = AddressOf Me.OnSetaStatusEmitidoOperationCompleted
            End If
            ' Queues the request on a background thread and returns before the server has received
            ' it.
            Me.InvokeAsync("SetaStatusEmitido", New Object() {CodPreVenda, CodTerminal}, Me.SetaStatusEmitidoOperationCompleted, userState)
        End Sub
        
        Private Sub OnSetaStatusEmitidoOperationCompleted(ByVal arg As Object)
            ' Without a SetaStatusEmitidoCompleted subscriber, neither the returned string nor any
            ' error is seen by the caller.
            If (Not (Me.SetaStatusEmitidoCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent SetaStatusEmitidoCompleted(Me, New SetaStatusEmitidoCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Returns a Byte array for a product code. The XmlElementAttribute with base64Binary means
        ''' the bytes travel as base64 text in the SOAP body and are decoded back into raw bytes
        ''' before this method returns.
        ''' </summary>
        <System.Web.Services.Protocols.SoapHeaderAttribute("AuthenticationValue"),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/PegaImagemProduto", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function PegaImagemProduto(ByVal CodProdutos As Integer) As <System.Xml.Serialization.XmlElementAttribute(DataType:="base64Binary")> Byte()
            ' Single-element argument array; the product code is the only value sent.
            Dim results() As Object = Me.Invoke("PegaImagemProduto", New Object() {CodProdutos})
            ' If the server returns no image element, the cast yields Nothing rather than an empty
            ' array, so callers must handle both cases.
            Return CType(results(0),Byte())
        End Function
        
        Public Overloads Sub PegaImagemProdutoAsync(ByVal CodProdutos As Integer)
            ' The userState is Nothing here; to request several images at once, call the
            ' two-argument overload with a different state for each.
            Me.PegaImagemProdutoAsync(CodProdutos, Nothing)
        End Sub
        
        Public Overloads Sub PegaImagemProdutoAsync(ByVal CodProdutos As Integer, ByVal userState As Object)
            If (Me.PegaImagemProdutoOperationCompleted Is Nothing) Then
                Me.PegaImagemProdutoOperationCompleted = AddressOf Me.OnPegaImagemProdutoOperationCompleted
            End If
            ' Decoding of the base64 payload happens on the background thread before the
            ' completion is posted.
            Me.InvokeAsync("PegaImagemProduto", New Object() {CodProdutos}, Me.PegaImagemProdutoOperationCompleted, userState)
        End Sub
        
        Private Sub OnPegaImagemProdutoOperationCompleted(ByVal arg As Object)
            ' Skips the event when nobody listens, so an image fetched with no handler is
            ' discarded.
            If (Not (Me.PegaImagemProdutoCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent PegaImagemProdutoCompleted(Me, New PegaImagemProdutoCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Returns a String for a company and product pair. The content of that text comes entirely
        ''' from the server; this proxy only casts results(0) to String.
        ''' </summary>
        <System.Web.Services.Protocols.SoapHeaderAttribute("AuthenticationValue"),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/RetornaProdutosEstoqueGradeSQL", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function RetornaProdutosEstoqueGradeSQL(ByVal CodEmpresas As Integer, ByVal CodProdutos As Integer) As String
            ' The order is company code, then product code, the same as
            ' RetornaProdutosEstoqueGrade and the opposite of RetornaProdutosLotes.
            Dim results() As Object = Me.Invoke("RetornaProdutosEstoqueGradeSQL", New Object() {CodEmpresas, CodProdutos})
            Return CType(results(0),String)
        End Function
        
        Public Overloads Sub RetornaProdutosEstoqueGradeSQLAsync(ByVal CodEmpresas As Integer, ByVal CodProdutos As Integer)
            ' Forwards a Nothing userState to the full overload.
            Me.RetornaProdutosEstoqueGradeSQLAsync(CodEmpresas, CodProdutos, Nothing)
        End Sub
        
        Public Overloads Sub RetornaProdutosEstoqueGradeSQLAsync(ByVal CodEmpresas As Integer, ByVal CodProdutos As Integer, ByVal userState As Object)
            If (Me.RetornaProdutosEstoqueGradeSQLOperationCompleted Is Nothing) Then
                Me.RetornaProdutosEstoqueGradeSQLOperationCompleted = AddressOf Me.OnRetornaProdutosEstoqueGradeSQLOperationCompleted
            End If
            ' Argument order matches the synchronous RetornaProdutosEstoqueGradeSQL.
            Me.InvokeAsync("RetornaProdutosEstoqueGradeSQL", New Object() {CodEmpresas, CodProdutos}, Me.RetornaProdutosEstoqueGradeSQLOperationCompleted, userState)
        End Sub
        
        Private Sub OnRetornaProdutosEstoqueGradeSQLOperationCompleted(ByVal arg As Object)
            ' The event is raised only if RetornaProdutosEstoqueGradeSQLCompleted has a handler
            ' attached.
            If (Not (Me.RetornaProdutosEstoqueGradeSQLCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent RetornaProdutosEstoqueGradeSQLCompleted(Me, New RetornaProdutosEstoqueGradeSQLCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Same inputs as RetornaProdutosEstoqueGradeSQL, but the reply is deserialized into a
        ''' DataSet instead of a String.
        ''' </summary>
        <System.Web.Services.Protocols.SoapHeaderAttribute("AuthenticationValue"),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/RetornaProdutosEstoqueGrade", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function RetornaProdutosEstoqueGrade(ByVal CodEmpresas As Integer, ByVal CodProdutos As Integer) As System.Data.DataSet
            ' Company code first and product code second, in line with the method's parameter
            ' list.
            Dim results() As Object = Me.Invoke("RetornaProdutosEstoqueGrade", New Object() {CodEmpresas, CodProdutos})
            ' As with the other DataSet calls, a missing result gives Nothing rather than an empty
            ' DataSet.
            Return CType(results(0),System.Data.DataSet)
        End Function
        
        Public Overloads Sub RetornaProdutosEstoqueGradeAsync(ByVal CodEmpresas As Integer, ByVal CodProdutos As Integer)
            ' Forwards with a Nothing userState, which limits this instance to one such call
            ' pending at a time.
            Me.RetornaProdutosEstoqueGradeAsync(CodEmpresas, CodProdutos, Nothing)
        End Sub
        
        Public Overloads Sub RetornaProdutosEstoqueGradeAsync(ByVal CodEmpresas As Integer, ByVal CodProdutos As Integer, ByVal userState As Object)
            If (Me.RetornaProdutosEstoqueGradeOperationCompleted Is Nothing) Then
                Me.RetornaProdutosEstoqueGradeOperationCompleted = AddressOf Me.OnRetornaProdutosEstoqueGradeOperationCompleted
            End If
            ' Starts the stock-grade request without blocking. The outcome is delivered through
            ' OnRetornaProdutosEstoqueGradeOperationCompleted.
            Me.InvokeAsync("RetornaProdutosEstoqueGrade", New Object() {CodEmpresas, CodProdutos}, Me.RetornaProdutosEstoqueGradeOperationCompleted, userState)
        End Sub
        
        Private Sub OnRetornaProdutosEstoqueGradeOperationCompleted(ByVal arg As Object)
            ' Drops the completion when no handler is subscribed.
            If (Not (Me.RetornaProdutosEstoqueGradeCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent RetornaProdutosEstoqueGradeCompleted(Me, New RetornaProdutosEstoqueGradeCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Sends the SQL string to the server exactly as given, with no change on the client side,
        ''' and returns the DataSet built from the reply. Whatever text the caller builds reaches
        ''' the server unaltered.
        ''' </summary>
        <System.Web.Services.Protocols.SoapHeaderAttribute("AuthenticationValue"),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/ConsultaSQLDataset", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ConsultaSQLDataset(ByVal SQL As String) As System.Data.DataSet
            ' The single argument is the SQL text. A Nothing string is serialized as an absent or
            ' nil element by the XML serializer rather than as empty text.
            Dim results() As Object = Me.Invoke("ConsultaSQLDataset", New Object() {SQL})
            ' Gives Nothing when the server returns no DataSet element.
            Return CType(results(0),System.Data.DataSet)
        End Function
        
        Public Overloads Sub ConsultaSQLDatasetAsync(ByVal SQL As String)
            ' Forwards the SQL with a Nothing userState.
            Me.ConsultaSQLDatasetAsync(SQL, Nothing)
        End Sub
        
        Public Overloads Sub ConsultaSQLDatasetAsync(ByVal SQL As String, ByVal userState As Object)
            If (Me.ConsultaSQLDatasetOperationCompleted Is Nothing) Then
                Me.ConsultaSQLDatasetOperationCompleted = AddressOf Me.OnConsultaSQLDatasetOperationCompleted
            End If
            ' The SQL text is captured in the array now, so changing the caller's variable
            ' afterwards does not affect the request already queued.
            Me.InvokeAsync("ConsultaSQLDataset", New Object() {SQL}, Me.ConsultaSQLDatasetOperationCompleted, userState)
        End Sub
        
        Private Sub OnConsultaSQLDatasetOperationCompleted(ByVal arg As Object)
            ' Nothing is reported if ConsultaSQLDatasetCompleted has no handler.
            If (Not (Me.ConsultaSQLDatasetCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent ConsultaSQLDatasetCompleted(Me, New ConsultaSQLDatasetCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Sends a table name, a field name, an integer key and an SQL string, and returns a single
        ''' String from the server. How the server combines these four values is not visible here.
        ''' The proxy only sends them in order and casts the first result.
        ''' </summary>
        <System.Web.Services.Protocols.SoapHeaderAttribute("AuthenticationValue"),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/PegaCampo", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function PegaCampo(ByVal Tabela As String, ByVal Campo As String, ByVal Chave As Integer, ByVal SQL As String) As String
            ' The four values must stay in the order Tabela, Campo, Chave, SQL, because
            ' serialization maps array slots to parameters by position. Swapping the two leading
            ' strings would still serialize without any error.
            Dim results() As Object = Me.Invoke("PegaCampo", New Object() {Tabela, Campo, Chave, SQL})
            ' Nothing is returned when the server sends no value.
            Return CType(results(0),String)
        End Function
        
        Public Overloads Sub PegaCampoAsync(ByVal Tabela As String, ByVal Campo As String, ByVal Chave As Integer, ByVal SQL As String)
            ' Passes Nothing as userState along with the four lookup values.
            Me.PegaCampoAsync(Tabela, Campo, Chave, SQL, Nothing)
        End Sub
        
        Public Overloads Sub PegaCampoAsync(ByVal Tabela As String, ByVal Campo As String, ByVal Chave As Integer, ByVal SQL As String, ByVal userState As Object)
            If (Me.PegaCampoOperationCompleted Is Nothing) Then
                Me.PegaCampoOperationCompleted = AddressOf Me.OnPegaCampoOperationCompleted
            End If
            ' Same four-value array as the synchronous PegaCampo, queued on a background thread.
            Me.InvokeAsync("PegaCampo", New Object() {Tabela, Campo, Chave, SQL}, Me.PegaCampoOperationCompleted, userState)
        End Sub
        
        Private Sub OnPegaCampoOperationCompleted(ByVal arg As Object)
            ' Completions without a PegaCampoCompleted subscriber are discarded.
            If (Not (Me.PegaCampoCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent PegaCampoCompleted(Me, New PegaCampoCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Sends the company code, terminal code and a date as text, followed by eight Decimal
        ''' amounts. It returns the server's String reply. The date is passed as a String, so its
        ''' format is whatever the caller supplies; no parsing or checking happens here.
        ''' </summary>
        <System.Web.Services.Protocols.SoapHeaderAttribute("AuthenticationValue"),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GravaFechamentoCaixa", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GravaFechamentoCaixa(ByVal CodEmpresas As Integer, ByVal codTerminal As Integer, ByVal Data As String, ByVal ValorDinheiro As Decimal, ByVal ValorCheque As Decimal, ByVal ValorCartao As Decimal, ByVal ValorAPrazo As Decimal, ByVal ValorOutros As Decimal, ByVal ValorPagamentos As Decimal, ByVal ValorRecebimentos As Decimal, ByVal ValorDevolucoes As Decimal) As String
            ' Eleven values in parameter order. The eight Decimal amounts are all the same type,
            ' so a misplaced amount still compiles and serializes, yet it is recorded under the
            ' wrong field on the server.
            Dim results() As Object = Me.Invoke("GravaFechamentoCaixa", New Object() {CodEmpresas, codTerminal, Data, ValorDinheiro, ValorCheque, ValorCartao, ValorAPrazo, ValorOutros, ValorPagamentos, ValorRecebimentos, ValorDevolucoes})
            ' The server's reply is cast to String, and a missing reply becomes Nothing.
            Return CType(results(0),String)
        End Function
        
        Public Overloads Sub GravaFechamentoCaixaAsync(ByVal CodEmpresas As Integer, ByVal codTerminal As Integer, ByVal Data As String, ByVal ValorDinheiro As Decimal, ByVal ValorCheque As Decimal, ByVal ValorCartao As Decimal, ByVal ValorAPrazo As Decimal, ByVal ValorOutros As Decimal, ByVal ValorPagamentos As Decimal, ByVal ValorRecebimentos As Decimal, ByVal ValorDevolucoes As Decimal)
            ' Forwards all eleven values unchanged and adds a Nothing userState.
            Me.GravaFechamentoCaixaAsync(CodEmpresas, codTerminal, Data, ValorDinheiro, ValorCheque, ValorCartao, ValorAPrazo, ValorOutros, ValorPagamentos, ValorRecebimentos, ValorDevolucoes, Nothing)
        End Sub
        
        Public Overloads Sub GravaFechamentoCaixaAsync(ByVal CodEmpresas As Integer, ByVal codTerminal As Integer, ByVal Data As String, ByVal ValorDinheiro As Decimal, ByVal ValorCheque As Decimal, ByVal ValorCartao As Decimal, ByVal ValorAPrazo As Decimal, ByVal ValorOutros As Decimal, ByVal ValorPagamentos As Decimal, ByVal ValorRecebimentos As Decimal, ByVal ValorDevolucoes As Decimal, ByVal userState As Object)
            If (Me.GravaFechamentoCaixaOperationCompleted Is Nothing) Then
                Me.GravaFechamentoCaixaOperationCompleted = AddressOf Me.OnGravaFechamentoCaixaOperationCompleted
            End If
            ' The array must stay identical in order to the one built in GravaFechamentoCaixa;
            ' both feed the same server parameter list.
            Me.InvokeAsync("GravaFechamentoCaixa", New Object() {CodEmpresas, codTerminal, Data, ValorDinheiro, ValorCheque, ValorCartao, ValorAPrazo, ValorOutros, ValorPagamentos, ValorRecebimentos, ValorDevolucoes}, Me.GravaFechamentoCaixaOperationCompleted, userState)
        End Sub
        
        Private Sub OnGravaFechamentoCaixaOperationCompleted(ByVal arg As Object)
            ' Without a GravaFechamentoCaixaCompleted handler the caller never learns whether the
            ' save succeeded.
            If (Not (Me.GravaFechamentoCaixaCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GravaFechamentoCaixaCompleted(Me, New GravaFechamentoCaixaCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Sends a status code, a company code and a Boolean, and returns a DataSet of pending
        ''' pre-sales from the server. Note that the status code comes before the company code here.
        ''' </summary>
        <System.Web.Services.Protocols.SoapHeaderAttribute("AuthenticationValue"),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/RetornaPreVendasPendentes", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function RetornaPreVendasPendentes(ByVal CodOrdensServicosStatus As Integer, ByVal CodEmpresas As Integer, ByVal UsarNumeroAtendimento As Boolean) As System.Data.DataSet
            ' The order is status, company, flag. The two integers are easy to swap without any
            ' compile-time warning.
            Dim results() As Object = Me.Invoke("RetornaPreVendasPendentes", New Object() {CodOrdensServicosStatus, CodEmpresas, UsarNumeroAtendimento})
            Return CType(results(0),System.Data.DataSet)
        End Function
        
        Public Overloads Sub RetornaPreVendasPendentesAsync(ByVal CodOrdensServicosStatus As Integer, ByVal CodEmpresas As Integer, ByVal UsarNumeroAtendimento As Boolean)
            ' Forwards the three inputs with a Nothing userState.
            Me.RetornaPreVendasPendentesAsync(CodOrdensServicosStatus, CodEmpresas, UsarNumeroAtendimento, Nothing)
        End Sub
        
        Public Overloads Sub RetornaPreVendasPendentesAsync(ByVal CodOrdensServicosStatus As Integer, ByVal CodEmpresas As Integer, ByVal UsarNumeroAtendimento As Boolean, ByVal userState As Object)
            If (Me.RetornaPreVendasPendentesOperationCompleted Is Nothing) Then
                Me.RetornaPreVendasPendentesOperationCompleted = AddressOf Me.OnRetornaPreVendasPendentesOperationCompleted
            End If
            ' Queues the request with the same three-value array as the synchronous call.
            Me.InvokeAsync("RetornaPreVendasPendentes", New Object() {CodOrdensServicosStatus, CodEmpresas, UsarNumeroAtendimento}, Me.RetornaPreVendasPendentesOperationCompleted, userState)
        End Sub
        
        Private Sub OnRetornaPreVendasPendentesOperationCompleted(ByVal arg As Object)
            ' The event is raised only when a handler exists.
            If (Not (Me.RetornaPreVendasPendentesCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent RetornaPreVendasPendentesCompleted(Me, New RetornaPreVendasPendentesCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Sends a pre-sale code, an origin string and a company code, and returns a DataSet. Here
        ''' the string sits between the two integers, which differs from RetornaItensVenda.
        ''' </summary>
        <System.Web.Services.Protocols.SoapHeaderAttribute("AuthenticationValue"),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/RetornaPreVendaItens", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function RetornaPreVendaItens(ByVal CodPreVenda As Integer, ByVal Origem As String, ByVal CodEmpresas As Integer) As System.Data.DataSet
            ' The array keeps the order pre-sale code, Origem, company code, matching the
            ' parameter list above.
            Dim results() As Object = Me.Invoke("RetornaPreVendaItens", New Object() {CodPreVenda, Origem, CodEmpresas})
            Return CType(results(0),System.Data.DataSet)
        End Function
        
        Public Overloads Sub RetornaPreVendaItensAsync(ByVal CodPreVenda As Integer, ByVal Origem As String, ByVal CodEmpresas As Integer)
            ' Adds a Nothing userState and delegates to the full overload.
            Me.RetornaPreVendaItensAsync(CodPreVenda, Origem, CodEmpresas, Nothing)
        End Sub
        
        Public Overloads Sub RetornaPreVendaItensAsync(ByVal CodPreVenda As Integer, ByVal Origem As String, ByVal CodEmpresas As Integer, ByVal userState As Object)
            If (Me.RetornaPreVendaItensOperationCompleted Is Nothing) Then
                Me.RetornaPreVendaItensOperationCompleted = AddressOf Me.OnRetornaPreVendaItensOperationCompleted
            End If
            ' Background call whose result comes back through
            ' OnRetornaPreVendaItensOperationCompleted.
            Me.InvokeAsync("RetornaPreVendaItens", New Object() {CodPreVenda, Origem, CodEmpresas}, Me.RetornaPreVendaItensOperationCompleted, userState)
        End Sub
        
        Private Sub OnRetornaPreVendaItensOperationCompleted(ByVal arg As Object)
            ' The completion is ignored when RetornaPreVendaItensCompleted has no subscribers.
            If (Not (Me.RetornaPreVendaItensCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent RetornaPreVendaItensCompleted(Me, New RetornaPreVendaItensCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Sends a sale code, a company code and an origin string, and returns a DataSet. Unlike
        ''' RetornaPreVendaItens, the string comes last, so code ported between the two calls must
        ''' reorder its arguments.
        ''' </summary>
        <System.Web.Services.Protocols.SoapHeaderAttribute("AuthenticationValue"),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/RetornaItensVenda", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function RetornaItensVenda(ByVal codVenda As Integer, ByVal codEmpresas As Integer, ByVal origem As String) As System.Data.DataSet
            ' The array order is codVenda, codEmpresas, origem, the same as the parameters of this
            ' method.
            Dim results() As Object = Me.Invoke("RetornaItensVenda", New Object() {codVenda, codEmpresas, origem})
            Return CType(results(0),System.Data.DataSet)
        End Function
        
        Public Overloads Sub RetornaItensVendaAsync(ByVal codVenda As Integer, ByVal codEmpresas As Integer, ByVal origem As String)
            ' Forwards with a Nothing userState.
            Me.RetornaItensVendaAsync(codVenda, codEmpresas, origem, Nothing)
        End Sub
        
        Public Overloads Sub RetornaItensVendaAsync(ByVal codVenda As Integer, ByVal codEmpresas As Integer, ByVal origem As String, ByVal userState As Object)
            If (Me.RetornaItensVendaOperationCompleted Is Nothing) Then
                Me.RetornaItensVendaOperationCompleted = AddressOf Me.OnRetornaItensVendaOperationCompleted
            End If
            ' The same three-value array as the synchronous version, sent on a background thread.
            Me.InvokeAsync("RetornaItensVenda", New Object() {codVenda, codEmpresas, origem}, Me.RetornaItensVendaOperationCompleted, userState)
        End Sub
        
        Private Sub OnRetornaItensVendaOperationCompleted(ByVal arg As Object)
            ' Nothing is raised without a RetornaItensVendaCompleted subscriber.
            If (Not (Me.RetornaItensVendaCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent RetornaItensVendaCompleted(Me, New RetornaItensVendaCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Sends a pre-sale code and an origin string, and returns a DataSet; no company code is
        ''' sent on this call.
        ''' </summary>
        <System.Web.Services.Protocols.SoapHeaderAttribute("AuthenticationValue"),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/RetornaPreVendaTitulos", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function RetornaPreVendaTitulos(ByVal CodPreVenda As Integer, ByVal Origem As String) As System.Data.DataSet
            ' Two-element array, integer first and then the string.
            Dim results() As Object = Me.Invoke("RetornaPreVendaTitulos", New Object() {CodPreVenda, Origem})
            Return CType(results(0),System.Data.DataSet)
        End Function
        
        Public Overloads Sub RetornaPreVendaTitulosAsync(ByVal CodPreVenda As Integer, ByVal Origem As String)
            ' Passes Nothing as userState.
            Me.RetornaPreVendaTitulosAsync(CodPreVenda, Origem, Nothing)
        End Sub
        
        Public Overloads Sub RetornaPreVendaTitulosAsync(ByVal CodPreVenda As Integer, ByVal Origem As String, ByVal userState As Object)
            If (Me.RetornaPreVendaTitulosOperationCompleted Is Nothing) Then
                Me.RetornaPreVendaTitulosOperationCompleted = AddressOf Me.OnRetornaPreVendaTitulosOperationCompleted
            End If
            ' Starts the titles request without blocking the caller.
            Me.InvokeAsync("RetornaPreVendaTitulos", New Object() {CodPreVenda, Origem}, Me.RetornaPreVendaTitulosOperationCompleted, userState)
        End Sub
        
        Private Sub OnRetornaPreVendaTitulosOperationCompleted(ByVal arg As Object)
            ' Only subscribed handlers see the result.
            If (Not (Me.RetornaPreVendaTitulosCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent RetornaPreVendaTitulosCompleted(Me, New RetornaPreVendaTitulosCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Sends a client code and returns the server's DataSet. It uses the same authentication
        ''' header and wrapped literal encoding as the other operations.
        ''' </summary>
        <System.Web.Services.Protocols.SoapHeaderAttribute("AuthenticationValue"),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/DadosCliente", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function DadosCliente(ByVal CodClientes As Integer) As System.Data.DataSet
            ' Single-element argument array holding the client code.
            Dim results() As Object = Me.Invoke("DadosCliente", New Object() {CodClientes})
            ' The result is Nothing if the server returns no DataSet element.
            Return CType(results(0),System.Data.DataSet)
        End Function
        
        Public Overloads Sub DadosClienteAsync(ByVal CodClientes As Integer)
            ' Forwards the client code with a Nothing userState to the two-argument overload, so
            ' only one pending call of this kind is possible per instance through this path.
            Me.DadosClienteAsync(CodClientes, Nothing)
        End Sub
        
    End Class
    
End Namespace
