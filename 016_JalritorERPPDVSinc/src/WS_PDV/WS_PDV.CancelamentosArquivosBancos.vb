' Client-side SOAP proxy calls for a point-of-sale service, covering title removal, coupon and
' pre-sale cancellation, pre-sale saving, connection and clock checks, event logging, file and
' image transfer, billing due dates, bank balances and transfers, and HTML reports. Each operation
' follows one shape: a blocking function packs its arguments into an object array in declared
' order, hands it to the inherited Invoke, and casts element 0 of the reply. A short async
' overload forwards a Nothing userState to a fuller one, which lazily stores a callback delegate
' in a per-operation field and starts InvokeAsync. When the reply arrives, the matching private
' handler wraps the base InvokeCompletedEventArgs in an operation-specific args object and raises
' that operation's Completed event. The delegate fields and events are instance state of this
' partial class, so every call made through one proxy object shares them.
Imports System.ComponentModel
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace WS_PDV
    
    Partial Public Class WS_PDV
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
        
        ''' <summary>
        ''' Runs when an asynchronous GravaTitulo call finishes and turns the untyped completion
        ''' argument into the typed event that callers subscribe to.
        ''' </summary>
        Private Sub OnGravaTituloOperationCompleted(ByVal arg As Object)
            ' GravaTituloCompletedEvent is the hidden backing field Visual Basic creates for the
            ' GravaTituloCompleted event. It is Nothing while no handler is attached, so with no
            ' subscribers the result, error and cancellation flag are dropped without notice.
            If (Not (Me.GravaTituloCompletedEvent) Is Nothing) Then
                ' The base class passes an InvokeCompletedEventArgs as arg; the direct CType would
                ' throw InvalidCastException if any other object arrived.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Error and Cancelled travel with the results rather than being thrown, so a
                ' subscriber has to check them before trusting the returned value; UserState is
                ' the object the caller gave the Async overload, or Nothing.
                RaiseEvent GravaTituloCompleted(Me, New GravaTituloCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/ExcluiTitulo", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ExcluiTitulo(ByVal Cod As Integer, ByVal Valor As Decimal, ByVal Numero As String, ByVal codTerminal As Integer) As String
            ' Invoke finds this method's SOAP metadata by the name ExcluiTitulo, serializes the
            ' array entries position by position against the declared parameters, sends the
            ' request and blocks the calling thread until the reply is read. A SOAP fault from the
            ' service surfaces as a SoapException, and a network failure as a WebException.
            Dim results() As Object = Me.Invoke("ExcluiTitulo", New Object() {Cod, Valor, Numero, codTerminal})
            ' Element 0 of the results holds the return value. If it were Nothing, CType would
            ' give back a Nothing string instead of raising an error, so callers should allow for
            ' that.
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Overloads Sub ExcluiTituloAsync(ByVal Cod As Integer, ByVal Valor As Decimal, ByVal Numero As String, ByVal codTerminal As Integer)
            ' With Nothing as userState, the completed event gives the subscriber no state object
            ' to tell this ExcluiTitulo call apart from another pending one.
            Me.ExcluiTituloAsync(Cod, Valor, Numero, codTerminal, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub ExcluiTituloAsync(ByVal Cod As Integer, ByVal Valor As Decimal, ByVal Numero As String, ByVal codTerminal As Integer, ByVal userState As Object)
            ' The callback delegate is created on the first async call and then reused, so later
            ' ExcluiTitulo calls on the same proxy share one delegate instance.
            If (Me.ExcluiTituloOperationCompleted Is Nothing) Then
                Me.ExcluiTituloOperationCompleted = AddressOf Me.OnExcluiTituloOperationCompleted
            End If
            ' InvokeAsync returns at once while the request runs in the background.
            ' OnExcluiTituloOperationCompleted is then posted through the synchronization context
            ' that was current when the call started, which in a Windows Forms client is the UI
            ' thread. The argument array must match the blocking version's order.
            Me.InvokeAsync("ExcluiTitulo", New Object() {Cod, Valor, Numero, codTerminal}, Me.ExcluiTituloOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Same adapter as the other completion handlers, producing ExcluiTituloCompletedEventArgs
        ''' from the full Results array.
        ''' </summary>
        Private Sub OnExcluiTituloOperationCompleted(ByVal arg As Object)
            ' With no ExcluiTituloCompleted subscriber, a failed removal goes unreported, because
            ' the Error in the base args is never looked at.
            If (Not (Me.ExcluiTituloCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent ExcluiTituloCompleted(Me, New ExcluiTituloCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/CancelaCupom", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function CancelaCupom(ByVal CodEmpresas As Integer, ByVal NumeroCupom As Integer, ByVal Serie As String, ByVal CodTerminal As Integer, ByVal Acao As Integer) As String
            ' The five values are sent in this exact order: CodEmpresas, NumeroCupom, Serie,
            ' CodTerminal, Acao. Swapping two Integer parameters in the signature without swapping
            ' them here would still compile, but the values would travel under the wrong element
            ' names. For example, coupon 1234 would be sent as CodEmpresas.
            Dim results() As Object = Me.Invoke("CancelaCupom", New Object() {CodEmpresas, NumeroCupom, Serie, CodTerminal, Acao})
            ' The service's answer comes back as plain text; nothing here inspects it, so the
            ' caller decides whether it means success.
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Overloads Sub CancelaCupomAsync(ByVal CodEmpresas As Integer, ByVal NumeroCupom As Integer, ByVal Serie As String, ByVal CodTerminal As Integer, ByVal Acao As Integer)
            ' Convenience overload: it only supplies Nothing as userState and otherwise defers to
            ' the full CancelaCupomAsync.
            Me.CancelaCupomAsync(CodEmpresas, NumeroCupom, Serie, CodTerminal, Acao, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub CancelaCupomAsync(ByVal CodEmpresas As Integer, ByVal NumeroCupom As Integer, ByVal Serie As String, ByVal CodTerminal As Integer, ByVal Acao As Integer, ByVal userState As Object)
            ' Lazy initialization of the delegate field. If two threads race here, each may assign
            ' an equivalent delegate, which does no harm because both point at the same handler.
            If (Me.CancelaCupomOperationCompleted Is Nothing) Then
                Me.CancelaCupomOperationCompleted = AddressOf Me.OnCancelaCupomOperationCompleted
            End If
            ' Because this call does not block, several cancellations can be pending at once; a
            ' distinct userState per call is how the completed event can be matched back to the
            ' coupon it concerns.
            Me.InvokeAsync("CancelaCupom", New Object() {CodEmpresas, NumeroCupom, Serie, CodTerminal, Acao}, Me.CancelaCupomOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Raises CancelaCupomCompleted with the outcome of an asynchronous coupon cancellation.
        ''' </summary>
        Private Sub OnCancelaCupomOperationCompleted(ByVal arg As Object)
            If (Not (Me.CancelaCupomCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Subscribers run in the context InvokeAsync captured, so a handler may touch UI
                ' controls directly when the call began on the UI thread.
                RaiseEvent CancelaCupomCompleted(Me, New CancelaCupomCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/CancelaPreVenda", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function CancelaPreVenda(ByVal CodPreVenda As Integer) As String
            ' A single Integer is wrapped in a one-element array; Invoke maps it to the
            ' CodPreVenda element inside the CancelaPreVenda wrapper element.
            Dim results() As Object = Me.Invoke("CancelaPreVenda", New Object() {CodPreVenda})
            ' The reply string is returned exactly as the service sent it, with no trimming or
            ' validation.
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Overloads Sub CancelaPreVendaAsync(ByVal CodPreVenda As Integer)
            ' Forwards with Nothing so that callers who do not need correlation can use the
            ' shorter signature.
            Me.CancelaPreVendaAsync(CodPreVenda, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub CancelaPreVendaAsync(ByVal CodPreVenda As Integer, ByVal userState As Object)
            ' CancelaPreVendaOperationCompleted stays Nothing until the first async cancellation
            ' on this instance.
            If (Me.CancelaPreVendaOperationCompleted Is Nothing) Then
                Me.CancelaPreVendaOperationCompleted = AddressOf Me.OnCancelaPreVendaOperationCompleted
            End If
            ' Cancellation of a pending request is possible through the inherited CancelAsync
            ' using the same userState. The handler then sees Cancelled set to True instead of a
            ' result.
            Me.InvokeAsync("CancelaPreVenda", New Object() {CodPreVenda}, Me.CancelaPreVendaOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Completion adapter for CancelaPreVenda; it does nothing unless CancelaPreVendaCompleted
        ''' has a handler.
        ''' </summary>
        Private Sub OnCancelaPreVendaOperationCompleted(ByVal arg As Object)
            If (Not (Me.CancelaPreVendaCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent CancelaPreVendaCompleted(Me, New CancelaPreVendaCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GravaPreVenda", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GravaPreVenda(ByVal codEmpresas As Integer, ByVal DataEmissao As Date, ByVal CodClientes As Integer, ByVal CodTerminal As Integer, ByVal codVendedores As Integer, ByVal codPreVenda As Integer, ByVal NumeroControle As String, ByVal Observacoes As String, ByVal codNaturezaOperacao As Integer, ByVal dsItens As System.Data.DataSet, ByVal dsParcelas As System.Data.DataSet, ByVal codCentrosCusto As Integer, ByVal Imprime As Boolean, ByVal Origem As String, ByVal DescricaoConsumidorFinal As String, ByVal CPFCNPJConsumidorFinal As String) As String
            ' GravaPreVenda sends 16 values, and the array must list all of them in signature
            ' order. The two DataSet parameters, dsItens and dsParcelas, are written into the SOAP
            ' body through the DataSet's own XML serialization, so their tables travel as nested
            ' XML rather than as references. DataEmissao goes out as an XML dateTime value, and
            ' Imprime as true or false.
            Dim results() As Object = Me.Invoke("GravaPreVenda", New Object() {codEmpresas, DataEmissao, CodClientes, CodTerminal, codVendedores, codPreVenda, NumeroControle, Observacoes, codNaturezaOperacao, dsItens, dsParcelas, codCentrosCusto, Imprime, Origem, DescricaoConsumidorFinal, CPFCNPJConsumidorFinal})
            ' The saved pre-sale's outcome comes back as a string; a caller that needs a number
            ' from it must parse it itself.
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Overloads Sub GravaPreVendaAsync(ByVal codEmpresas As Integer, ByVal DataEmissao As Date, ByVal CodClientes As Integer, ByVal CodTerminal As Integer, ByVal codVendedores As Integer, ByVal codPreVenda As Integer, ByVal NumeroControle As String, ByVal Observacoes As String, ByVal codNaturezaOperacao As Integer, ByVal dsItens As System.Data.DataSet, ByVal dsParcelas As System.Data.DataSet, ByVal codCentrosCusto As Integer, ByVal Imprime As Boolean, ByVal Origem As String, ByVal DescricaoConsumidorFinal As String, ByVal CPFCNPJConsumidorFinal As String)
            ' Same 16 arguments plus a Nothing state; adding a parameter to the service means
            ' changing this forwarding list, the full overload and its array together.
            Me.GravaPreVendaAsync(codEmpresas, DataEmissao, CodClientes, CodTerminal, codVendedores, codPreVenda, NumeroControle, Observacoes, codNaturezaOperacao, dsItens, dsParcelas, codCentrosCusto, Imprime, Origem, DescricaoConsumidorFinal, CPFCNPJConsumidorFinal, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub GravaPreVendaAsync(ByVal codEmpresas As Integer, ByVal DataEmissao As Date, ByVal CodClientes As Integer, ByVal CodTerminal As Integer, ByVal codVendedores As Integer, ByVal codPreVenda As Integer, ByVal NumeroControle As String, ByVal Observacoes As String, ByVal codNaturezaOperacao As Integer, ByVal dsItens As System.Data.DataSet, ByVal dsParcelas As System.Data.DataSet, ByVal codCentrosCusto As Integer, ByVal Imprime As Boolean, ByVal Origem As String, ByVal DescricaoConsumidorFinal As String, ByVal CPFCNPJConsumidorFinal As String, ByVal userState As Object)
            ' The delegate field is per operation, so GravaPreVenda completions never reach
            ' another operation's handler.
            If (Me.GravaPreVendaOperationCompleted Is Nothing) Then
                Me.GravaPreVendaOperationCompleted = AddressOf Me.OnGravaPreVendaOperationCompleted
            End If
            ' The DataSets are serialized only when the background request is built, so changing
            ' them right after this call returns may alter what is sent.
            Me.InvokeAsync("GravaPreVenda", New Object() {codEmpresas, DataEmissao, CodClientes, CodTerminal, codVendedores, codPreVenda, NumeroControle, Observacoes, codNaturezaOperacao, dsItens, dsParcelas, codCentrosCusto, Imprime, Origem, DescricaoConsumidorFinal, CPFCNPJConsumidorFinal}, Me.GravaPreVendaOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Turns the base completion data for GravaPreVenda into GravaPreVendaCompletedEventArgs
        ''' and raises the event.
        ''' </summary>
        Private Sub OnGravaPreVendaOperationCompleted(ByVal arg As Object)
            If (Not (Me.GravaPreVendaCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' When Error is set, Results carries no usable return value, so a subscriber
                ' should check Error before reading anything derived from Results.
                RaiseEvent GravaPreVendaCompleted(Me, New GravaPreVendaCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/VerificaConexao", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function VerificaConexao() As Boolean
            ' New Object(-1) {} is an array whose upper bound is -1, so it has zero elements and
            ' the request wrapper carries no child elements.
            Dim results() As Object = Me.Invoke("VerificaConexao", New Object(-1) {})
            ' If results(0) were Nothing, CType would give False, so a missing value and a real
            ' False look the same to the caller. A failed connection surfaces as an exception from
            ' Invoke rather than as False.
            Return CType(results(0),Boolean)
        End Function
        
        '''<remarks/>
        Public Overloads Sub VerificaConexaoAsync()
            ' Starts the connection check without a correlation object.
            Me.VerificaConexaoAsync(Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub VerificaConexaoAsync(ByVal userState As Object)
            ' Created once and reused for every later VerificaConexaoAsync call on this proxy.
            If (Me.VerificaConexaoOperationCompleted Is Nothing) Then
                Me.VerificaConexaoOperationCompleted = AddressOf Me.OnVerificaConexaoOperationCompleted
            End If
            ' The empty argument array matches the parameterless signature; passing any element
            ' would not match the method's metadata.
            Me.InvokeAsync("VerificaConexao", New Object(-1) {}, Me.VerificaConexaoOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Completion adapter for VerificaConexao. Without a subscriber, both a True reply and a
        ''' failure are silently discarded.
        ''' </summary>
        Private Sub OnVerificaConexaoOperationCompleted(ByVal arg As Object)
            If (Not (Me.VerificaConexaoCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent VerificaConexaoCompleted(Me, New VerificaConexaoCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/VerificaDataHora", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function VerificaDataHora() As Date
            ' No arguments are sent; the server's date and time come back as an XML dateTime and
            ' are read into a Date.
            Dim results() As Object = Me.Invoke("VerificaDataHora", New Object(-1) {})
            ' CType of Nothing to Date yields #1/1/0001 12:00:00 AM# (Date.MinValue), so a caller
            ' seeing that value has no real server time.
            Return CType(results(0),Date)
        End Function
        
        '''<remarks/>
        Public Overloads Sub VerificaDataHoraAsync()
            ' Nothing is passed as state, so the VerificaDataHoraCompleted subscriber gets
            ' UserState = Nothing.
            Me.VerificaDataHoraAsync(Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub VerificaDataHoraAsync(ByVal userState As Object)
            ' Same lazy delegate setup as the other operations; the field is never reset to
            ' Nothing afterwards.
            If (Me.VerificaDataHoraOperationCompleted Is Nothing) Then
                Me.VerificaDataHoraOperationCompleted = AddressOf Me.OnVerificaDataHoraOperationCompleted
            End If
            ' The time is read on the server when the request arrives, so by the time the event
            ' fires it is already behind by the round-trip delay.
            Me.InvokeAsync("VerificaDataHora", New Object(-1) {}, Me.VerificaDataHoraOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Raises VerificaDataHoraCompleted when a background clock query ends.
        ''' </summary>
        Private Sub OnVerificaDataHoraOperationCompleted(ByVal arg As Object)
            If (Not (Me.VerificaDataHoraCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent VerificaDataHoraCompleted(Me, New VerificaDataHoraCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GravaEvento", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GravaEvento(ByVal Texto As String) As String
            ' Texto is sent as a string element; characters such as < and & are escaped by the XML
            ' serializer. For example, "a < b" goes out as "a &lt; b" and is restored on the
            ' server.
            Dim results() As Object = Me.Invoke("GravaEvento", New Object() {Texto})
            ' The reply is passed through unchanged as a string.
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Overloads Sub GravaEventoAsync(ByVal Texto As String)
            ' Fire-and-forget use is possible here: with no GravaEventoCompleted handler, the
            ' result and any error are dropped.
            Me.GravaEventoAsync(Texto, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub GravaEventoAsync(ByVal Texto As String, ByVal userState As Object)
            ' The delegate is bound to this proxy instance, so logging calls on different proxies
            ' use separate delegates.
            If (Me.GravaEventoOperationCompleted Is Nothing) Then
                Me.GravaEventoOperationCompleted = AddressOf Me.OnGravaEventoOperationCompleted
            End If
            ' Texto is captured in the argument array now, so a later change to the caller's
            ' variable does not affect what is sent.
            Me.InvokeAsync("GravaEvento", New Object() {Texto}, Me.GravaEventoOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Wraps the GravaEvento completion data for subscribers.
        ''' </summary>
        Private Sub OnGravaEventoOperationCompleted(ByVal arg As Object)
            If (Not (Me.GravaEventoCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GravaEventoCompleted(Me, New GravaEventoCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/PegaArquivo", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function PegaArquivo(ByVal Arquivo As String) As clsArquivo
            ' Arquivo names the file to fetch and goes as a single string element.
            Dim results() As Object = Me.Invoke("PegaArquivo", New Object() {Arquivo})
            ' clsArquivo is rebuilt by XmlSerializer from the response element, so only its public
            ' read/write members come back filled in. If the element is absent, results(0) is
            ' Nothing and so is the return value.
            Return CType(results(0),clsArquivo)
        End Function
        
        '''<remarks/>
        Public Overloads Sub PegaArquivoAsync(ByVal Arquivo As String)
            ' Starts the file fetch with no state object.
            Me.PegaArquivoAsync(Arquivo, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub PegaArquivoAsync(ByVal Arquivo As String, ByVal userState As Object)
            ' Lazy setup of PegaArquivoOperationCompleted, in the same way as for every other
            ' operation in this class.
            If (Me.PegaArquivoOperationCompleted Is Nothing) Then
                Me.PegaArquivoOperationCompleted = AddressOf Me.OnPegaArquivoOperationCompleted
            End If
            ' The whole reply, including the file content inside clsArquivo, is held in memory
            ' before the completed event fires.
            Me.InvokeAsync("PegaArquivo", New Object() {Arquivo}, Me.PegaArquivoOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Raises PegaArquivoCompleted; a subscriber should check Error and Cancelled before using
        ''' the returned clsArquivo.
        ''' </summary>
        Private Sub OnPegaArquivoOperationCompleted(ByVal arg As Object)
            If (Not (Me.PegaArquivoCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent PegaArquivoCompleted(Me, New PegaArquivoCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/PegaImagemProduto", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function PegaImagemProduto(ByVal CodProdutos As Integer) As clsArquivo
            ' Asks for a product image by its Integer code; the reply is the same clsArquivo type
            ' PegaArquivo returns.
            Dim results() As Object = Me.Invoke("PegaImagemProduto", New Object() {CodProdutos})
            ' A product without an image can only be recognized by how the service fills
            ' clsArquivo. If the element is missing, the cast yields Nothing.
            Return CType(results(0),clsArquivo)
        End Function
        
        '''<remarks/>
        Public Overloads Sub PegaImagemProdutoAsync(ByVal CodProdutos As Integer)
            ' Forwards with a Nothing state; when images for several products are requested in
            ' parallel, use the fuller overload with the product code as userState to tell the
            ' replies apart.
            Me.PegaImagemProdutoAsync(CodProdutos, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub PegaImagemProdutoAsync(ByVal CodProdutos As Integer, ByVal userState As Object)
            ' Delegate created once per proxy and reused for every later image request.
            If (Me.PegaImagemProdutoOperationCompleted Is Nothing) Then
                Me.PegaImagemProdutoOperationCompleted = AddressOf Me.OnPegaImagemProdutoOperationCompleted
            End If
            ' The request runs in the background; the image data arrives in
            ' PegaImagemProductoCompleted only after the whole response has been read.
            Me.InvokeAsync("PegaImagemProduto", New Object() {CodProdutos}, Me.PegaImagemProdutoOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Wraps the PegaImagemProduto completion data into PegaImagemProdutoCompletedEventArgs.
        ''' </summary>
        Private Sub OnPegaImagemProdutoOperationCompleted(ByVal arg As Object)
            If (Not (Me.PegaImagemProdutoCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent PegaImagemProdutoCompleted(Me, New PegaImagemProdutoCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/UploadArquivo", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function UploadArquivo(ByVal Arquivo As String, ByVal CaminhoSalvar As String, <System.Xml.Serialization.XmlElementAttribute(DataType:="base64Binary")> ByVal objFile() As Byte) As String
            ' objFile is carried as base64 text because of the base64Binary data type on the
            ' parameter. Every 3 bytes become 4 characters, so a 3,000-byte file adds about 4,000
            ' characters to the request, and the whole array must be in memory at once.
            Dim results() As Object = Me.Invoke("UploadArquivo", New Object() {Arquivo, CaminhoSalvar, objFile})
            ' The service's reply to the upload comes back as a string and is not checked here.
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Overloads Sub UploadArquivoAsync(ByVal Arquivo As String, ByVal CaminhoSalvar As String, ByVal objFile() As Byte)
            ' Starts the upload with no state object; the byte array is referenced, not copied,
            ' until the request is serialized.
            Me.UploadArquivoAsync(Arquivo, CaminhoSalvar, objFile, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub UploadArquivoAsync(ByVal Arquivo As String, ByVal CaminhoSalvar As String, ByVal objFile() As Byte, ByVal userState As Object)
            ' Same lazy delegate setup as for the other operations.
            If (Me.UploadArquivoOperationCompleted Is Nothing) Then
                Me.UploadArquivoOperationCompleted = AddressOf Me.OnUploadArquivoOperationCompleted
            End If
            ' Arquivo, CaminhoSalvar and objFile keep the blocking version's order, so the file
            ' name, the destination path and the content map to the same elements.
            Me.InvokeAsync("UploadArquivo", New Object() {Arquivo, CaminhoSalvar, objFile}, Me.UploadArquivoOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Raises UploadArquivoCompleted; a large upload that times out shows up here as an Error
        ''' rather than a thrown exception.
        ''' </summary>
        Private Sub OnUploadArquivoOperationCompleted(ByVal arg As Object)
            If (Not (Me.UploadArquivoCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent UploadArquivoCompleted(Me, New UploadArquivoCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/PegaVencimentoFaturamento", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function PegaVencimentoFaturamento(ByVal DataEmissao As Date, ByVal CodClientes As Integer) As String
            ' DataEmissao goes out as an XML dateTime and CodClientes as an int; the computed due
            ' date comes back as text, not as a Date.
            Dim results() As Object = Me.Invoke("PegaVencimentoFaturamento", New Object() {DataEmissao, CodClientes})
            ' Because the return type is String, any date in it has to be parsed by the caller
            ' using whatever format the service uses.
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Overloads Sub PegaVencimentoFaturamentoAsync(ByVal DataEmissao As Date, ByVal CodClientes As Integer)
            ' Nothing is passed as state; the caller then cannot tell which client a
            ' PegaVencimentoFaturamentoCompleted event belongs to if several are pending.
            Me.PegaVencimentoFaturamentoAsync(DataEmissao, CodClientes, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub PegaVencimentoFaturamentoAsync(ByVal DataEmissao As Date, ByVal CodClientes As Integer, ByVal userState As Object)
            ' Lazily assigns the callback used for every asynchronous due-date query on this
            ' proxy.
            If (Me.PegaVencimentoFaturamentoOperationCompleted Is Nothing) Then
                Me.PegaVencimentoFaturamentoOperationCompleted = AddressOf Me.OnPegaVencimentoFaturamentoOperationCompleted
            End If
            ' Both values are captured when this line runs, so a later change to the caller's
            ' variables has no effect on the request.
            Me.InvokeAsync("PegaVencimentoFaturamento", New Object() {DataEmissao, CodClientes}, Me.PegaVencimentoFaturamentoOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Wraps the base completion data into PegaVencimentoFaturamentoCompletedEventArgs.
        ''' </summary>
        Private Sub OnPegaVencimentoFaturamentoOperationCompleted(ByVal arg As Object)
            If (Not (Me.PegaVencimentoFaturamentoCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent PegaVencimentoFaturamentoCompleted(Me, New PegaVencimentoFaturamentoCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/RetornaSenhaFuncionario", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function RetornaSenhaFuncionario(ByVal CodFuncionarios As Integer) As String
            ' CodFuncionarios is the only argument; the returned string is handed to the caller
            ' exactly as received.
            Dim results() As Object = Me.Invoke("RetornaSenhaFuncionario", New Object() {CodFuncionarios})
            ' A missing return element yields Nothing rather than an empty string.
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Overloads Sub RetornaSenhaFuncionarioAsync(ByVal CodFuncionarios As Integer)
            ' Forwards with a Nothing state object.
            Me.RetornaSenhaFuncionarioAsync(CodFuncionarios, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub RetornaSenhaFuncionarioAsync(ByVal CodFuncionarios As Integer, ByVal userState As Object)
            ' The delegate field is created on first use and reused afterwards.
            If (Me.RetornaSenhaFuncionarioOperationCompleted Is Nothing) Then
                Me.RetornaSenhaFuncionarioOperationCompleted = AddressOf Me.OnRetornaSenhaFuncionarioOperationCompleted
            End If
            ' The argument array matches the blocking version's one-element array.
            Me.InvokeAsync("RetornaSenhaFuncionario", New Object() {CodFuncionarios}, Me.RetornaSenhaFuncionarioOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Raises RetornaSenhaFuncionarioCompleted when the background call ends.
        ''' </summary>
        Private Sub OnRetornaSenhaFuncionarioOperationCompleted(ByVal arg As Object)
            If (Not (Me.RetornaSenhaFuncionarioCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent RetornaSenhaFuncionarioCompleted(Me, New RetornaSenhaFuncionarioCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/PegaSaldoBanco", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function PegaSaldoBanco(ByVal CodBancos As Integer, ByVal Data As String) As Decimal
            ' Data is sent as a String, not a Date, so the date format is whatever the caller
            ' builds; nothing here converts or checks it.
            Dim results() As Object = Me.Invoke("PegaSaldoBanco", New Object() {CodBancos, Data})
            ' The balance comes back as a Decimal; CType of Nothing would give 0D, which cannot be
            ' told apart from a real zero balance.
            Return CType(results(0),Decimal)
        End Function
        
        '''<remarks/>
        Public Overloads Sub PegaSaldoBancoAsync(ByVal CodBancos As Integer, ByVal Data As String)
            ' Starts the balance query with no correlation object.
            Me.PegaSaldoBancoAsync(CodBancos, Data, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub PegaSaldoBancoAsync(ByVal CodBancos As Integer, ByVal Data As String, ByVal userState As Object)
            ' Same lazy delegate setup as the other operations.
            If (Me.PegaSaldoBancoOperationCompleted Is Nothing) Then
                Me.PegaSaldoBancoOperationCompleted = AddressOf Me.OnPegaSaldoBancoOperationCompleted
            End If
            ' When balances for several banks are fetched at once, passing the CodBancos value as
            ' userState lets the event handler match each balance to its bank.
            Me.InvokeAsync("PegaSaldoBanco", New Object() {CodBancos, Data}, Me.PegaSaldoBancoOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Wraps the PegaSaldoBanco completion data into PegaSaldoBancoCompletedEventArgs.
        ''' </summary>
        Private Sub OnPegaSaldoBancoOperationCompleted(ByVal arg As Object)
            If (Not (Me.PegaSaldoBancoCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent PegaSaldoBancoCompleted(Me, New PegaSaldoBancoCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/TransferenciaEntreBancos", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function TransferenciaEntreBancos(ByVal CodBancosOrigem As Integer, ByVal codBancosDestino As Integer, ByVal Valor As Decimal, ByVal Data As String, ByVal CodTerminal As Integer) As String
            ' Origin and destination codes come first and then Valor; swapping CodBancosOrigem and
            ' codBancosDestino in the array would send the money in the opposite direction under
            ' the same compiled signature. Data is sent as text.
            Dim results() As Object = Me.Invoke("TransferenciaEntreBancos", New Object() {CodBancosOrigem, codBancosDestino, Valor, Data, CodTerminal})
            ' The transfer's outcome is returned as a string that the caller must interpret.
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Overloads Sub TransferenciaEntreBancosAsync(ByVal CodBancosOrigem As Integer, ByVal codBancosDestino As Integer, ByVal Valor As Decimal, ByVal Data As String, ByVal CodTerminal As Integer)
            ' Forwards with Nothing. A retry after a timeout can repeat the transfer, because this
            ' proxy sends each call as a new request.
            Me.TransferenciaEntreBancosAsync(CodBancosOrigem, codBancosDestino, Valor, Data, CodTerminal, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub TransferenciaEntreBancosAsync(ByVal CodBancosOrigem As Integer, ByVal codBancosDestino As Integer, ByVal Valor As Decimal, ByVal Data As String, ByVal CodTerminal As Integer, ByVal userState As Object)
            ' The delegate is created once per proxy instance.
            If (Me.TransferenciaEntreBancosOperationCompleted Is Nothing) Then
                Me.TransferenciaEntreBancosOperationCompleted = AddressOf Me.OnTransferenciaEntreBancosOperationCompleted
            End If
            ' The five values keep the blocking version's order; keep the two lists in step when
            ' changing parameters.
            Me.InvokeAsync("TransferenciaEntreBancos", New Object() {CodBancosOrigem, codBancosDestino, Valor, Data, CodTerminal}, Me.TransferenciaEntreBancosOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Raises TransferenciaEntreBancosCompleted; when Error is set, the event alone does not
        ''' show whether the server applied the transfer.
        ''' </summary>
        Private Sub OnTransferenciaEntreBancosOperationCompleted(ByVal arg As Object)
            If (Not (Me.TransferenciaEntreBancosCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent TransferenciaEntreBancosCompleted(Me, New TransferenciaEntreBancosCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/RelatorioHTML", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function RelatorioHTML(ByVal SQL As String, ByVal Titulo As String, ByVal Orientacao As String, ByVal strVet As String, ByVal Borda As Integer, ByVal codTerminal As Integer, ByVal strVetRodape As String) As String
            ' Seven values go out in order: SQL, Titulo, Orientacao, strVet, Borda, codTerminal,
            ' strVetRodape. All strings are XML-escaped, so SQL containing < or & reaches the
            ' server unchanged.
            Dim results() As Object = Me.Invoke("RelatorioHTML", New Object() {SQL, Titulo, Orientacao, strVet, Borda, codTerminal, strVetRodape})
            ' The report is returned as one HTML string; its size is limited only by what the
            ' service sends.
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Overloads Sub RelatorioHTMLAsync(ByVal SQL As String, ByVal Titulo As String, ByVal Orientacao As String, ByVal strVet As String, ByVal Borda As Integer, ByVal codTerminal As Integer, ByVal strVetRodape As String)
            ' Forwards with Nothing as the state object.
            Me.RelatorioHTMLAsync(SQL, Titulo, Orientacao, strVet, Borda, codTerminal, strVetRodape, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub RelatorioHTMLAsync(ByVal SQL As String, ByVal Titulo As String, ByVal Orientacao As String, ByVal strVet As String, ByVal Borda As Integer, ByVal codTerminal As Integer, ByVal strVetRodape As String, ByVal userState As Object)
            ' Lazy setup of the RelatorioHTML callback delegate, which is reused by every later
            ' report request on this proxy.
            If (Me.RelatorioHTMLOperationCompleted Is Nothing) Then
                Me.RelatorioHTMLOperationCompleted = AddressOf Me.OnRelatorioHTMLOperationCompleted
            End If
            ' The report is built in the background and delivered through the
            ' RelatorioHTMLCompleted path once the whole HTML reply has been read.
            Me.InvokeAsync("RelatorioHTML", New Object() {SQL, Titulo, Orientacao, strVet, Borda, codTerminal, strVetRodape}, Me.RelatorioHTMLOperationCompleted, userState)
        End Sub
        
    End Class
    
End Namespace
