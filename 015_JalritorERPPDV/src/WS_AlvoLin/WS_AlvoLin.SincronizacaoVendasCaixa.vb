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
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapHeaderAttribute("AuthenticationValue"),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GravaSinvVenda", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GravaSinvVenda(ByVal CodEmpresas As Integer, ByVal CodClientes As Integer, ByVal DescricaoCliente As String, ByVal CNPJCPFCliente As String, ByVal CodFuncionarios As Integer, ByVal DataEmissao As String, ByVal NumeroNota As String, ByVal Serie As String, ByVal Modelo As String, ByVal Especie As String, ByVal CodNaturezaOperacao As Integer, ByVal ValorTotalProduto As String, ByVal ValorTotalServico As String, ByVal ValorTotalNota As String, ByVal DescontoValor As String, ByVal DescontoPercentual As String, ByVal AcrescimoValor As String, ByVal AcrescimoPercentual As String, ByVal ValorBaseICM As String, ByVal ValorICM As String, ByVal ValorICMIsento As String, ByVal ValorICMOutras As String, ByVal ValorISSQN As String, ByVal MensagemNota As String, ByVal CodTerminal As Integer, ByVal DataHoravenda As String, ByVal DataHoraFaturamento As String, ByVal DataHoraEntrega As String, ByVal IDVenda As String, ByVal NFeID As String, ByVal NFeProtocoloEnvio As String, ByVal NFeProtocoloCancelamento As String, ByVal NFeLote As String, ByVal NFeContingencia As Integer, ByVal NFeTipoAmbiente As String, ByVal NFeDataRecebimento As String, ByVal NFeXMLDistribuicao As String, ByVal dsPedidosItens As System.Data.DataSet, ByVal dsFormasPagamento As System.Data.DataSet, ByVal UsuarioLiberacaoLimiteCredito As String, ByVal CodUsuariosCriacao As Integer, ByVal ValorFrete As Decimal, ByVal DescricaoTransportador As String, ByVal UsuarioLiberacaoSaldoDevedor As String, ByVal CodPreVenda As Integer, ByVal dsPedidosItensLotes As System.Data.DataSet, ByVal EmailEnviado As Integer, ByVal NaoEnviaCpfCnpjSefaz As Boolean, ByVal codNumericoChaveAcesso As Integer, ByVal CFeNumero As Integer, ByVal SerieEquipamentoSat As String, ByVal CfeAssinaturaQrCode As String, ByVal CfeXml As String, ByVal CFeXmlCancelamento As String, ByVal CodFuncionariosAuxiliar As Integer, ByVal CodSincCaixaFechamento As Integer) As String
            ' Invoke matches these values to this method's parameters by position, so the array
            ' must keep exactly the order of the signature. Swapping two arguments of the same
            ' type, such as two of the String amounts, still compiles and still serializes, but
            ' each value lands in the other's element. Totals, discounts and tax values travel as
            ' text, so their number format is whatever the caller builds; only ValorFrete goes out
            ' as a Decimal. The call blocks the calling thread until the reply arrives or Timeout
            ' elapses. A SOAP fault surfaces as a SoapException and a transport failure as a
            ' WebException, never as a return value.
            Dim results() As Object = Me.Invoke("GravaSinvVenda", New Object() {CodEmpresas, CodClientes, DescricaoCliente, CNPJCPFCliente, CodFuncionarios, DataEmissao, NumeroNota, Serie, Modelo, Especie, CodNaturezaOperacao, ValorTotalProduto, ValorTotalServico, ValorTotalNota, DescontoValor, DescontoPercentual, AcrescimoValor, AcrescimoPercentual, ValorBaseICM, ValorICM, ValorICMIsento, ValorICMOutras, ValorISSQN, MensagemNota, CodTerminal, DataHoravenda, DataHoraFaturamento, DataHoraEntrega, IDVenda, NFeID, NFeProtocoloEnvio, NFeProtocoloCancelamento, NFeLote, NFeContingencia, NFeTipoAmbiente, NFeDataRecebimento, NFeXMLDistribuicao, dsPedidosItens, dsFormasPagamento, UsuarioLiberacaoLimiteCredito, CodUsuariosCriacao, ValorFrete, DescricaoTransportador, UsuarioLiberacaoSaldoDevedor, CodPreVenda, dsPedidosItensLotes, EmailEnviado, NaoEnviaCpfCnpjSefaz, codNumericoChaveAcesso, CFeNumero, SerieEquipamentoSat, CfeAssinaturaQrCode, CfeXml, CFeXmlCancelamento, CodFuncionariosAuxiliar, CodSincCaixaFechamento})
            ' results(0) holds the single return element of the wrapped response. If the reply
            ' carries that element empty or nil, the function returns Nothing, so Nothing is a
            ' possible result beside the reply text.
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Overloads Sub GravaSinvVendaAsync(ByVal CodEmpresas As Integer, ByVal CodClientes As Integer, ByVal DescricaoCliente As String, ByVal CNPJCPFCliente As String, ByVal CodFuncionarios As Integer, ByVal DataEmissao As String, ByVal NumeroNota As String, ByVal Serie As String, ByVal Modelo As String, ByVal Especie As String, ByVal CodNaturezaOperacao As Integer, ByVal ValorTotalProduto As String, ByVal ValorTotalServico As String, ByVal ValorTotalNota As String, ByVal DescontoValor As String, ByVal DescontoPercentual As String, ByVal AcrescimoValor As String, ByVal AcrescimoPercentual As String, ByVal ValorBaseICM As String, ByVal ValorICM As String, ByVal ValorICMIsento As String, ByVal ValorICMOutras As String, ByVal ValorISSQN As String, ByVal MensagemNota As String, ByVal CodTerminal As Integer, ByVal DataHoravenda As String, ByVal DataHoraFaturamento As String, ByVal DataHoraEntrega As String, ByVal IDVenda As String, ByVal NFeID As String, ByVal NFeProtocoloEnvio As String, ByVal NFeProtocoloCancelamento As String, ByVal NFeLote As String, ByVal NFeContingencia As Integer, ByVal NFeTipoAmbiente As String, ByVal NFeDataRecebimento As String, ByVal NFeXMLDistribuicao As String, ByVal dsPedidosItens As System.Data.DataSet, ByVal dsFormasPagamento As System.Data.DataSet, ByVal UsuarioLiberacaoLimiteCredito As String, ByVal CodUsuariosCriacao As Integer, ByVal ValorFrete As Decimal, ByVal DescricaoTransportador As String, ByVal UsuarioLiberacaoSaldoDevedor As String, ByVal CodPreVenda As Integer, ByVal dsPedidosItensLotes As System.Data.DataSet, ByVal EmailEnviado As Integer, ByVal NaoEnviaCpfCnpjSefaz As Boolean, ByVal codNumericoChaveAcesso As Integer, ByVal CFeNumero As Integer, ByVal SerieEquipamentoSat As String, ByVal CfeAssinaturaQrCode As String, ByVal CfeXml As String, ByVal CFeXmlCancelamento As String, ByVal CodFuncionariosAuxiliar As Integer, ByVal CodSincCaixaFechamento As Integer)
            ' Passing Nothing as userState gives every call started through this overload the same
            ' Nothing UserState in its Completed event, so overlapping calls of this operation
            ' cannot be told apart there.
            Me.GravaSinvVendaAsync(CodEmpresas, CodClientes, DescricaoCliente, CNPJCPFCliente, CodFuncionarios, DataEmissao, NumeroNota, Serie, Modelo, Especie, CodNaturezaOperacao, ValorTotalProduto, ValorTotalServico, ValorTotalNota, DescontoValor, DescontoPercentual, AcrescimoValor, AcrescimoPercentual, ValorBaseICM, ValorICM, ValorICMIsento, ValorICMOutras, ValorISSQN, MensagemNota, CodTerminal, DataHoravenda, DataHoraFaturamento, DataHoraEntrega, IDVenda, NFeID, NFeProtocoloEnvio, NFeProtocoloCancelamento, NFeLote, NFeContingencia, NFeTipoAmbiente, NFeDataRecebimento, NFeXMLDistribuicao, dsPedidosItens, dsFormasPagamento, UsuarioLiberacaoLimiteCredito, CodUsuariosCriacao, ValorFrete, DescricaoTransportador, UsuarioLiberacaoSaldoDevedor, CodPreVenda, dsPedidosItensLotes, EmailEnviado, NaoEnviaCpfCnpjSefaz, codNumericoChaveAcesso, CFeNumero, SerieEquipamentoSat, CfeAssinaturaQrCode, CfeXml, CFeXmlCancelamento, CodFuncionariosAuxiliar, CodSincCaixaFechamento, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub GravaSinvVendaAsync(ByVal CodEmpresas As Integer, ByVal CodClientes As Integer, ByVal DescricaoCliente As String, ByVal CNPJCPFCliente As String, ByVal CodFuncionarios As Integer, ByVal DataEmissao As String, ByVal NumeroNota As String, ByVal Serie As String, ByVal Modelo As String, ByVal Especie As String, ByVal CodNaturezaOperacao As Integer, ByVal ValorTotalProduto As String, ByVal ValorTotalServico As String, ByVal ValorTotalNota As String, ByVal DescontoValor As String, ByVal DescontoPercentual As String, ByVal AcrescimoValor As String, ByVal AcrescimoPercentual As String, ByVal ValorBaseICM As String, ByVal ValorICM As String, ByVal ValorICMIsento As String, ByVal ValorICMOutras As String, ByVal ValorISSQN As String, ByVal MensagemNota As String, ByVal CodTerminal As Integer, ByVal DataHoravenda As String, ByVal DataHoraFaturamento As String, ByVal DataHoraEntrega As String, ByVal IDVenda As String, ByVal NFeID As String, ByVal NFeProtocoloEnvio As String, ByVal NFeProtocoloCancelamento As String, ByVal NFeLote As String, ByVal NFeContingencia As Integer, ByVal NFeTipoAmbiente As String, ByVal NFeDataRecebimento As String, ByVal NFeXMLDistribuicao As String, ByVal dsPedidosItens As System.Data.DataSet, ByVal dsFormasPagamento As System.Data.DataSet, ByVal UsuarioLiberacaoLimiteCredito As String, ByVal CodUsuariosCriacao As Integer, ByVal ValorFrete As Decimal, ByVal DescricaoTransportador As String, ByVal UsuarioLiberacaoSaldoDevedor As String, ByVal CodPreVenda As Integer, ByVal dsPedidosItensLotes As System.Data.DataSet, ByVal EmailEnviado As Integer, ByVal NaoEnviaCpfCnpjSefaz As Boolean, ByVal codNumericoChaveAcesso As Integer, ByVal CFeNumero As Integer, ByVal SerieEquipamentoSat As String, ByVal CfeAssinaturaQrCode As String, ByVal CfeXml As String, ByVal CFeXmlCancelamento As String, ByVal CodFuncionariosAuxiliar As Integer, ByVal CodSincCaixaFechamento As Integer, ByVal userState As Object)
            ' The callback delegate is created on first use and then reused by every later
            ' asynchronous call of this operation on the same instance.
            If (Me.GravaSinvVendaOperationCompleted Is Nothing) Then
                ' AddressOf wraps the private handler in the callback type that InvokeAsync takes,
                ' a SendOrPostCallback with a single Object argument. That is why
                ' OnGravaSinvVendaOperationCompleted accepts a plain Object rather than a typed
                ' argument.
                Me.GravaSinvVendaOperationCompleted = AddressOf Me.OnGravaSinvVendaOperationCompleted
            End If
            ' InvokeAsync returns at once. The completion callback is posted through the
            ' SynchronizationContext captured when the call starts. A call started on the Windows
            ' Forms UI thread therefore raises its Completed event on that thread, and handlers
            ' may touch controls; a call started from a worker thread gives no such guarantee.
            Me.InvokeAsync("GravaSinvVenda", New Object() {CodEmpresas, CodClientes, DescricaoCliente, CNPJCPFCliente, CodFuncionarios, DataEmissao, NumeroNota, Serie, Modelo, Especie, CodNaturezaOperacao, ValorTotalProduto, ValorTotalServico, ValorTotalNota, DescontoValor, DescontoPercentual, AcrescimoValor, AcrescimoPercentual, ValorBaseICM, ValorICM, ValorICMIsento, ValorICMOutras, ValorISSQN, MensagemNota, CodTerminal, DataHoravenda, DataHoraFaturamento, DataHoraEntrega, IDVenda, NFeID, NFeProtocoloEnvio, NFeProtocoloCancelamento, NFeLote, NFeContingencia, NFeTipoAmbiente, NFeDataRecebimento, NFeXMLDistribuicao, dsPedidosItens, dsFormasPagamento, UsuarioLiberacaoLimiteCredito, CodUsuariosCriacao, ValorFrete, DescricaoTransportador, UsuarioLiberacaoSaldoDevedor, CodPreVenda, dsPedidosItensLotes, EmailEnviado, NaoEnviaCpfCnpjSefaz, codNumericoChaveAcesso, CFeNumero, SerieEquipamentoSat, CfeAssinaturaQrCode, CfeXml, CFeXmlCancelamento, CodFuncionariosAuxiliar, CodSincCaixaFechamento}, Me.GravaSinvVendaOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Runs once for each GravaSinvVenda asynchronous call that finishes, when the base class
        ''' delivers the outcome through the stored delegate. It only repackages that outcome and
        ''' raises the public event; it does nothing with the reply text itself.
        ''' </summary>
        Private Sub OnGravaSinvVendaOperationCompleted(ByVal arg As Object)
            ' GravaSinvVendaCompletedEvent is the backing field Visual Basic creates for the
            ' GravaSinvVendaCompleted event. It is Nothing while no handler is attached, and in
            ' that case the reply, including any error, is dropped here without being reported.
            If (Not (Me.GravaSinvVendaCompletedEvent) Is Nothing) Then
                ' The argument is typed Object because of the callback signature. InvokeAsync
                ' hands over an InvokeCompletedEventArgs, so this cast restores the Results array,
                ' Error, Cancelled flag and UserState that the next statement copies into the
                ' operation's own event args.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Error and Cancelled are passed on unchanged. A failed or cancelled call still
                ' arrives through this event, so a handler has to look at Error and Cancelled
                ' before it uses the result.
                RaiseEvent GravaSinvVendaCompleted(Me, New GravaSinvVendaCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapHeaderAttribute("AuthenticationValue"),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GravaSincVendaCancelada", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GravaSincVendaCancelada(ByVal idVenda As String, ByVal nfeProtocoloCancelamento As String, ByVal xmlCancelamento As String, ByVal motivo As String, ByVal denegada As Boolean, ByVal codUsuariosCriacao As Integer) As String
            ' The SoapHeader attribute above this method sends the AuthenticationValue member as a
            ' header with each call. It is read when the call is made, so a change to it affects
            ' every later call on this instance, whether synchronous or asynchronous.
            Dim results() As Object = Me.Invoke("GravaSincVendaCancelada", New Object() {idVenda, nfeProtocoloCancelamento, xmlCancelamento, motivo, denegada, codUsuariosCriacao})
            ' The reply is read exactly as in GravaSinvVenda: the single return element is taken
            ' from index 0 and converted with CType. The same Nothing result is possible here, so
            ' a caller that compares the text should test for Nothing first.
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Overloads Sub GravaSincVendaCanceladaAsync(ByVal idVenda As String, ByVal nfeProtocoloCancelamento As String, ByVal xmlCancelamento As String, ByVal motivo As String, ByVal denegada As Boolean, ByVal codUsuariosCriacao As Integer)
            ' Shorter overload for callers that do not need to tell calls apart. It supplies
            ' Nothing as userState and forwards every other value unchanged, in the same order, to
            ' the overload below. All delegate setup and the InvokeAsync call therefore live in
            ' one place.
            Me.GravaSincVendaCanceladaAsync(idVenda, nfeProtocoloCancelamento, xmlCancelamento, motivo, denegada, codUsuariosCriacao, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub GravaSincVendaCanceladaAsync(ByVal idVenda As String, ByVal nfeProtocoloCancelamento As String, ByVal xmlCancelamento As String, ByVal motivo As String, ByVal denegada As Boolean, ByVal codUsuariosCriacao As Integer, ByVal userState As Object)
            ' The field is checked before it is assigned, so one delegate instance serves this
            ' proxy for its whole lifetime instead of a new one being built for every call.
            If (Me.GravaSincVendaCanceladaOperationCompleted Is Nothing) Then
                ' Ties completion of GravaSincVendaCancelada calls to
                ' OnGravaSincVendaCanceladaOperationCompleted. If this pointed at another
                ' operation's handler, the replies would be raised through the wrong event with
                ' the wrong EventArgs type.
                Me.GravaSincVendaCanceladaOperationCompleted = AddressOf Me.OnGravaSincVendaCanceladaOperationCompleted
            End If
            ' Returns before the service answers. The userState given here comes back unchanged in
            ' the completed event, and CancelAsync on this proxy takes the same value to pick out
            ' a pending call. A call cancelled that way still completes, with Cancelled set.
            Me.InvokeAsync("GravaSincVendaCancelada", New Object() {idVenda, nfeProtocoloCancelamento, xmlCancelamento, motivo, denegada, codUsuariosCriacao}, Me.GravaSincVendaCanceladaOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Completion handler for the cancellation operation. It follows the same steps as
        ''' OnGravaSinvVendaOperationCompleted and differs only in the event it raises and the
        ''' EventArgs type it builds.
        ''' </summary>
        Private Sub OnGravaSincVendaCanceladaOperationCompleted(ByVal arg As Object)
            ' Tests the event's backing field directly. RaiseEvent already does nothing when no
            ' handler is attached, but this check also skips the cast and the EventArgs allocation
            ' in that case.
            If (Not (Me.GravaSincVendaCanceladaCompletedEvent) Is Nothing) Then
                ' The cast relies on InvokeAsync being the only caller of this handler, through
                ' the delegate stored in GravaSincVendaCanceladaOperationCompleted. Any other
                ' argument type would throw InvalidCastException here.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The request values, such as idVenda or the denegada flag, are not part of what
                ' reaches this handler; only the reply and the userState do. A caller that needs
                ' to know which sale's cancellation finished should pass that through userState.
                RaiseEvent GravaSincVendaCanceladaCompleted(Me, New GravaSincVendaCanceladaCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapHeaderAttribute("AuthenticationValue"),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GravaSincCaixaFechamento_Abertura", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GravaSincCaixaFechamento_Abertura(ByVal idGuid As String, ByVal codEmpresas As Integer, ByVal codBancos As Integer, ByVal dataAbertura As Date, ByVal horaMinAbertura As String, ByVal codUsuariosCriacao As Integer, ByVal dataCriacao As Date) As String
            ' dataAbertura and dataCriacao are serialized as full dateTime values, including their
            ' time part and, for local values, the UTC offset. The opening time is sent again as
            ' text in horaMinAbertura, and nothing here checks the two against each other.
            Dim results() As Object = Me.Invoke("GravaSincCaixaFechamento_Abertura", New Object() {idGuid, codEmpresas, codBancos, dataAbertura, horaMinAbertura, codUsuariosCriacao, dataCriacao})
            ' Returns the service's reply text for the opening record. As in the other operations
            ' it can be Nothing, and nothing in this class parses or checks the text.
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Overloads Sub GravaSincCaixaFechamento_AberturaAsync(ByVal idGuid As String, ByVal codEmpresas As Integer, ByVal codBancos As Integer, ByVal dataAbertura As Date, ByVal horaMinAbertura As String, ByVal codUsuariosCriacao As Integer, ByVal dataCriacao As Date)
            ' Forwards with Nothing as userState. The Date values pass through as given, so their
            ' Kind decides what is written. A Date built as Unspecified goes out without an
            ' offset, and one built as Utc goes out marked as UTC.
            Me.GravaSincCaixaFechamento_AberturaAsync(idGuid, codEmpresas, codBancos, dataAbertura, horaMinAbertura, codUsuariosCriacao, dataCriacao, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub GravaSincCaixaFechamento_AberturaAsync(ByVal idGuid As String, ByVal codEmpresas As Integer, ByVal codBancos As Integer, ByVal dataAbertura As Date, ByVal horaMinAbertura As String, ByVal codUsuariosCriacao As Integer, ByVal dataCriacao As Date, ByVal userState As Object)
            ' Lazy creation, as in the other async methods. The delegate is shared by every
            ' opening call made on this instance, whatever its userState.
            If (Me.GravaSincCaixaFechamento_AberturaOperationCompleted Is Nothing) Then
                Me.GravaSincCaixaFechamento_AberturaOperationCompleted = AddressOf Me.OnGravaSincCaixaFechamento_AberturaOperationCompleted
            End If
            ' The value array here must follow the same order as in the synchronous
            ' GravaSincCaixaFechamento_Abertura call; both paths go to the same operation name and
            ' are matched by position.
            Me.InvokeAsync("GravaSincCaixaFechamento_Abertura", New Object() {idGuid, codEmpresas, codBancos, dataAbertura, horaMinAbertura, codUsuariosCriacao, dataCriacao}, Me.GravaSincCaixaFechamento_AberturaOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Handler for the opening operation's asynchronous reply. It is reached only through the
        ''' delegate stored in GravaSincCaixaFechamento_AberturaOperationCompleted.
        ''' </summary>
        Private Sub OnGravaSincCaixaFechamento_AberturaOperationCompleted(ByVal arg As Object)
            ' When no handler is attached the reply is dropped, so an error from a background
            ' opening call goes unnoticed unless a caller subscribes before starting the call.
            If (Not (Me.GravaSincCaixaFechamento_AberturaCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The whole Results array is passed on rather than results(0), so the event args
                ' constructor receives the same array that the synchronous method indexes.
                RaiseEvent GravaSincCaixaFechamento_AberturaCompleted(Me, New GravaSincCaixaFechamento_AberturaCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapHeaderAttribute("AuthenticationValue"),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GravaSincCaixaFechamento_Fechamento", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GravaSincCaixaFechamento_Fechamento(ByVal codSincCaixaFechamento As Integer, ByVal status As Integer, <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ByVal dataFechamento As System.Nullable(Of Date), ByVal horaMinFechamento As String) As String
            ' IsNullable on dataFechamento makes Nothing go out as an element marked xsi:nil
            ' rather than leaving the element out, so the service receives an explicit null
            ' closing date while status and horaMinFechamento are still sent.
            Dim results() As Object = Me.Invoke("GravaSincCaixaFechamento_Fechamento", New Object() {codSincCaixaFechamento, status, dataFechamento, horaMinFechamento})
            ' The reply text comes back through the same path whether dataFechamento held a value
            ' or was Nothing. Only the request differs between those two cases.
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Overloads Sub GravaSincCaixaFechamento_FechamentoAsync(ByVal codSincCaixaFechamento As Integer, ByVal status As Integer, ByVal dataFechamento As System.Nullable(Of Date), ByVal horaMinFechamento As String)
            ' Forwards the Nullable(Of Date) unchanged, so a Nothing closing date reaches
            ' InvokeAsync as Nothing, not as a default Date.
            Me.GravaSincCaixaFechamento_FechamentoAsync(codSincCaixaFechamento, status, dataFechamento, horaMinFechamento, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub GravaSincCaixaFechamento_FechamentoAsync(ByVal codSincCaixaFechamento As Integer, ByVal status As Integer, ByVal dataFechamento As System.Nullable(Of Date), ByVal horaMinFechamento As String, ByVal userState As Object)
            ' The delegate is created once and reused. It carries no per-call data, which all
            ' travels in the value array and in userState.
            If (Me.GravaSincCaixaFechamento_FechamentoOperationCompleted Is Nothing) Then
                Me.GravaSincCaixaFechamento_FechamentoOperationCompleted = AddressOf Me.OnGravaSincCaixaFechamento_FechamentoOperationCompleted
            End If
            ' InvokeAsync finds the operation by its name. The request is therefore serialized
            ' using the synchronous method's metadata, so the IsNullable setting declared on
            ' dataFechamento there also decides how a Nothing from this path is written.
            Me.InvokeAsync("GravaSincCaixaFechamento_Fechamento", New Object() {codSincCaixaFechamento, status, dataFechamento, horaMinFechamento}, Me.GravaSincCaixaFechamento_FechamentoOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Handler for the closing operation's asynchronous reply; it raises
        ''' GravaSincCaixaFechamento_FechamentoCompleted only when that event has a handler.
        ''' </summary>
        Private Sub OnGravaSincCaixaFechamento_FechamentoOperationCompleted(ByVal arg As Object)
            If (Not (Me.GravaSincCaixaFechamento_FechamentoCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' A handler receives Error and Cancelled alongside Results and should check them
                ' first. A failed closing call still arrives here instead of throwing on the
                ' thread that started it.
                RaiseEvent GravaSincCaixaFechamento_FechamentoCompleted(Me, New GravaSincCaixaFechamento_FechamentoCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapHeaderAttribute("AuthenticationValue"),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GravaSincCaixaFechamentoLancamento", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GravaSincCaixaFechamentoLancamento(ByVal idGuid As String, ByVal codSincCaixaFechamento As Integer, ByVal data As Date, ByVal hora As String, ByVal valor As Decimal, ByVal observacao As String, ByVal tipoSangriaSuprimento As Boolean, ByVal tipoLancamento As Integer) As String
            ' valor goes out exactly as given, sign included; nothing in this method limits it to
            ' positive amounts or ties it to the kind of entry chosen by tipoSangriaSuprimento and
            ' tipoLancamento.
            Dim results() As Object = Me.Invoke("GravaSincCaixaFechamentoLancamento", New Object() {idGuid, codSincCaixaFechamento, data, hora, valor, observacao, tipoSangriaSuprimento, tipoLancamento})
            ' Returns the reply text for the cash entry, which can be Nothing as in the other
            ' operations; the amount, sign and kind of entry are sent without any local check.
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Overloads Sub GravaSincCaixaFechamentoLancamentoAsync(ByVal idGuid As String, ByVal codSincCaixaFechamento As Integer, ByVal data As Date, ByVal hora As String, ByVal valor As Decimal, ByVal observacao As String, ByVal tipoSangriaSuprimento As Boolean, ByVal tipoLancamento As Integer)
            ' Forwards with Nothing as userState. Overlapping entry calls started this way reach
            ' GravaSincCaixaFechamentoLancamentoCompleted without anything in UserState to
            ' separate them.
            Me.GravaSincCaixaFechamentoLancamentoAsync(idGuid, codSincCaixaFechamento, data, hora, valor, observacao, tipoSangriaSuprimento, tipoLancamento, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub GravaSincCaixaFechamentoLancamentoAsync(ByVal idGuid As String, ByVal codSincCaixaFechamento As Integer, ByVal data As Date, ByVal hora As String, ByVal valor As Decimal, ByVal observacao As String, ByVal tipoSangriaSuprimento As Boolean, ByVal tipoLancamento As Integer, ByVal userState As Object)
            ' Lazy delegate creation shared by all entry calls on this instance.
            If (Me.GravaSincCaixaFechamentoLancamentoOperationCompleted Is Nothing) Then
                Me.GravaSincCaixaFechamentoLancamentoOperationCompleted = AddressOf Me.OnGravaSincCaixaFechamentoLancamentoOperationCompleted
            End If
            ' The array elements are typed Object, so the compiler checks neither the order nor
            ' the type of the entries. It must list idGuid, codSincCaixaFechamento, data, hora,
            ' valor, observacao, tipoSangriaSuprimento and tipoLancamento exactly as the
            ' synchronous method does.
            Me.InvokeAsync("GravaSincCaixaFechamentoLancamento", New Object() {idGuid, codSincCaixaFechamento, data, hora, valor, observacao, tipoSangriaSuprimento, tipoLancamento}, Me.GravaSincCaixaFechamentoLancamentoOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Handler for the cash-entry operation's asynchronous reply, reached only through
        ''' GravaSincCaixaFechamentoLancamentoOperationCompleted.
        ''' </summary>
        Private Sub OnGravaSincCaixaFechamentoLancamentoOperationCompleted(ByVal arg As Object)
            If (Not (Me.GravaSincCaixaFechamentoLancamentoCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Builds GravaSincCaixaFechamentoLancamentoCompletedEventArgs from the four values
                ' InvokeAsync reported and raises the event to every attached handler.
                RaiseEvent GravaSincCaixaFechamentoLancamentoCompleted(Me, New GravaSincCaixaFechamentoLancamentoCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapHeaderAttribute("AuthenticationValue"),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GravaSincCaixaCego", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GravaSincCaixaCego(ByVal idGuid As String, ByVal codSincCaixaFechamento As Integer, ByVal codUsuarios As Integer, ByVal codBancos As Integer, ByVal codEmpresas As Integer, ByVal valorDinheiro As Decimal, ByVal valorCheque As Decimal, ByVal valorCartaoCredito As Decimal, ByVal valorCartaoDebito As Decimal, ByVal valorAPrazo As Decimal, ByVal valorPix As Decimal) As String
            ' Each payment method has its own Decimal, and a Decimal cannot be Nothing, so a
            ' method with no money counted is sent as 0 like any other amount.
            Dim results() As Object = Me.Invoke("GravaSincCaixaCego", New Object() {idGuid, codSincCaixaFechamento, codUsuarios, codBancos, codEmpresas, valorDinheiro, valorCheque, valorCartaoCredito, valorCartaoDebito, valorAPrazo, valorPix})
            ' Returns the reply text for the blind count, which may be Nothing. The six amounts
            ' are sent as given, with no total or cross-check computed here.
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Overloads Sub GravaSincCaixaCegoAsync(ByVal idGuid As String, ByVal codSincCaixaFechamento As Integer, ByVal codUsuarios As Integer, ByVal codBancos As Integer, ByVal codEmpresas As Integer, ByVal valorDinheiro As Decimal, ByVal valorCheque As Decimal, ByVal valorCartaoCredito As Decimal, ByVal valorCartaoDebito As Decimal, ByVal valorAPrazo As Decimal, ByVal valorPix As Decimal)
            ' The six amounts are consecutive Decimals, so an order slip compiles silently.
            ' Passing the cheque total first, for example, would record it as cash in
            ' valorDinheiro and move every other amount along with it.
            Me.GravaSincCaixaCegoAsync(idGuid, codSincCaixaFechamento, codUsuarios, codBancos, codEmpresas, valorDinheiro, valorCheque, valorCartaoCredito, valorCartaoDebito, valorAPrazo, valorPix, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub GravaSincCaixaCegoAsync(ByVal idGuid As String, ByVal codSincCaixaFechamento As Integer, ByVal codUsuarios As Integer, ByVal codBancos As Integer, ByVal codEmpresas As Integer, ByVal valorDinheiro As Decimal, ByVal valorCheque As Decimal, ByVal valorCartaoCredito As Decimal, ByVal valorCartaoDebito As Decimal, ByVal valorAPrazo As Decimal, ByVal valorPix As Decimal, ByVal userState As Object)
            ' Lazy delegate creation, shared by all blind-count calls on this instance.
            If (Me.GravaSincCaixaCegoOperationCompleted Is Nothing) Then
                Me.GravaSincCaixaCegoOperationCompleted = AddressOf Me.OnGravaSincCaixaCegoOperationCompleted
            End If
            ' The value array must keep the synchronous method's order, from idGuid through
            ' valorPix. Because it is typed Object, a misplaced Decimal here would not be caught
            ' by the compiler.
            Me.InvokeAsync("GravaSincCaixaCego", New Object() {idGuid, codSincCaixaFechamento, codUsuarios, codBancos, codEmpresas, valorDinheiro, valorCheque, valorCartaoCredito, valorCartaoDebito, valorAPrazo, valorPix}, Me.GravaSincCaixaCegoOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Handler for the blind-count operation's asynchronous reply; it raises
        ''' GravaSincCaixaCegoCompleted when that event has handlers.
        ''' </summary>
        Private Sub OnGravaSincCaixaCegoOperationCompleted(ByVal arg As Object)
            If (Not (Me.GravaSincCaixaCegoCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Error, Cancelled and UserState are copied unchanged, so the handler sees the
                ' same outcome the synchronous call would have thrown or returned.
                RaiseEvent GravaSincCaixaCegoCompleted(Me, New GravaSincCaixaCegoCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapHeaderAttribute("AuthenticationValue"),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/AbrirCaixaSinc", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function AbrirCaixaSinc(ByVal codEmpresas As Integer, ByVal codBancos As Integer, ByVal dataAbertura As Date, ByVal horaMinAbertura As String, ByVal valor As Decimal) As String
            ' Unlike GravaSincCaixaFechamento_Abertura, this opening call carries an amount but no
            ' idGuid, user code or creation date. The two are separate operations and do not share
            ' parameters.
            Dim results() As Object = Me.Invoke("AbrirCaixaSinc", New Object() {codEmpresas, codBancos, dataAbertura, horaMinAbertura, valor})
            ' Returns the reply text for the opening; it may be Nothing. valor is sent as a
            ' Decimal, so its precision is kept rather than passed through a text format.
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Overloads Sub AbrirCaixaSincAsync(ByVal codEmpresas As Integer, ByVal codBancos As Integer, ByVal dataAbertura As Date, ByVal horaMinAbertura As String, ByVal valor As Decimal)
            ' Forwards with Nothing as userState to the overload that sets up the callback and
            ' starts the call.
            Me.AbrirCaixaSincAsync(codEmpresas, codBancos, dataAbertura, horaMinAbertura, valor, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub AbrirCaixaSincAsync(ByVal codEmpresas As Integer, ByVal codBancos As Integer, ByVal dataAbertura As Date, ByVal horaMinAbertura As String, ByVal valor As Decimal, ByVal userState As Object)
            ' Lazy delegate creation shared by every AbrirCaixaSinc call on this instance.
            If (Me.AbrirCaixaSincOperationCompleted Is Nothing) Then
                Me.AbrirCaixaSincOperationCompleted = AddressOf Me.OnAbrirCaixaSincOperationCompleted
            End If
            ' The order must match AbrirCaixaSinc: codEmpresas, codBancos, dataAbertura,
            ' horaMinAbertura, valor. codEmpresas and codBancos are both Integers, so swapping
            ' them would open the register under the wrong company or bank without any error.
            Me.InvokeAsync("AbrirCaixaSinc", New Object() {codEmpresas, codBancos, dataAbertura, horaMinAbertura, valor}, Me.AbrirCaixaSincOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Handler for the AbrirCaixaSinc asynchronous reply, reached only through
        ''' AbrirCaixaSincOperationCompleted.
        ''' </summary>
        Private Sub OnAbrirCaixaSincOperationCompleted(ByVal arg As Object)
            If (Not (Me.AbrirCaixaSincCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Raises AbrirCaixaSincCompleted with the full outcome. With no subscriber the
                ' earlier check returns first, and the reply is lost.
                RaiseEvent AbrirCaixaSincCompleted(Me, New AbrirCaixaSincCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapHeaderAttribute("AuthenticationValue"),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/SuprimentoSinc", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function SuprimentoSinc(ByVal codFinanceiroBancosCaixaFechamento As Integer, ByVal data As Date, ByVal horaMin As String, ByVal valor As Decimal, ByVal observacao As String, ByVal tipoLancamento As Integer) As String
            ' This entry is keyed by codFinanceiroBancosCaixaFechamento, while
            ' GravaSincCaixaFechamentoLancamento is keyed by codSincCaixaFechamento. Both are
            ' plain Integers, so passing one in place of the other is not caught at compile time.
            Dim results() As Object = Me.Invoke("SuprimentoSinc", New Object() {codFinanceiroBancosCaixaFechamento, data, horaMin, valor, observacao, tipoLancamento})
            ' Returns the reply text for the addition of cash; it may be Nothing, as in the other
            ' operations.
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Overloads Sub SuprimentoSincAsync(ByVal codFinanceiroBancosCaixaFechamento As Integer, ByVal data As Date, ByVal horaMin As String, ByVal valor As Decimal, ByVal observacao As String, ByVal tipoLancamento As Integer)
            ' Forwards with Nothing as userState, keeping the parameter order of SuprimentoSinc.
            Me.SuprimentoSincAsync(codFinanceiroBancosCaixaFechamento, data, horaMin, valor, observacao, tipoLancamento, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub SuprimentoSincAsync(ByVal codFinanceiroBancosCaixaFechamento As Integer, ByVal data As Date, ByVal horaMin As String, ByVal valor As Decimal, ByVal observacao As String, ByVal tipoLancamento As Integer, ByVal userState As Object)
            ' Lazy delegate creation shared by all SuprimentoSinc calls on this instance.
            If (Me.SuprimentoSincOperationCompleted Is Nothing) Then
                Me.SuprimentoSincOperationCompleted = AddressOf Me.OnSuprimentoSincOperationCompleted
            End If
            ' The operation name passed here is what separates an addition from a withdrawal.
            ' SangriaSinc builds an identical array, so only this string selects which operation
            ' the service runs.
            Me.InvokeAsync("SuprimentoSinc", New Object() {codFinanceiroBancosCaixaFechamento, data, horaMin, valor, observacao, tipoLancamento}, Me.SuprimentoSincOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Handler for the SuprimentoSinc asynchronous reply, reached only through
        ''' SuprimentoSincOperationCompleted.
        ''' </summary>
        Private Sub OnSuprimentoSincOperationCompleted(ByVal arg As Object)
            If (Not (Me.SuprimentoSincCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Builds SuprimentoSincCompletedEventArgs from the reported outcome and raises the
                ' event. A handler must check Error and Cancelled before it reads the result.
                RaiseEvent SuprimentoSincCompleted(Me, New SuprimentoSincCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapHeaderAttribute("AuthenticationValue"),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/SangriaSinc", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function SangriaSinc(ByVal codFinanceiroBancosCaixaFechamento As Integer, ByVal data As Date, ByVal horaMin As String, ByVal valor As Decimal, ByVal observacao As String, ByVal tipoLancamento As Integer) As String
            ' SangriaSinc takes exactly the same parameters as SuprimentoSinc and differs only in
            ' the operation name. Calling the wrong one still compiles and sends a withdrawal as
            ' an addition, or the reverse.
            Dim results() As Object = Me.Invoke("SangriaSinc", New Object() {codFinanceiroBancosCaixaFechamento, data, horaMin, valor, observacao, tipoLancamento})
            ' Returns the reply text for the withdrawal. valor is sent with whatever sign the
            ' caller gave, and the operation name alone marks the entry as a withdrawal.
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Overloads Sub SangriaSincAsync(ByVal codFinanceiroBancosCaixaFechamento As Integer, ByVal data As Date, ByVal horaMin As String, ByVal valor As Decimal, ByVal observacao As String, ByVal tipoLancamento As Integer)
            ' Forwards with Nothing as userState and the same parameter order as SangriaSinc, so
            ' completions started through this overload cannot be told apart by UserState.
            Me.SangriaSincAsync(codFinanceiroBancosCaixaFechamento, data, horaMin, valor, observacao, tipoLancamento, Nothing)
        End Sub
        
    End Class
    
End Namespace
