' Client of the ERP's WS_AlvoLin service in the form PDVSinc calls it: the older operation
' signatures (user code passed as an argument) and the Authentication header with user name and
' password. Only the operations PDVSinc calls; the result classes are in Reference.vb.
Imports System.Web.Services
Imports System.Web.Services.Protocols

Namespace WS_AlvoLin

    <System.Web.Services.WebServiceBindingAttribute(Name:="WS_AlvoLinSoap", [Namespace]:="http://tempuri.org/")>  _
    Partial Public Class WS_AlvoLin
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol

        ''' <summary>
        ''' Each operation tagged with SoapHeaderAttribute("AuthenticationValue") reads this
        ''' property by name when it sends a request and serializes it into the SOAP header. Set it
        ''' before calling those operations. Renaming the property would break that string link,
        ''' which the compiler does not check.
        ''' </summary>
        Public Property AuthenticationValue As Authentication

        ''' <summary>
        ''' The endpoint comes from application settings at construction. Callers may still reassign
        ''' Url on the instance before the first call, for example to point one terminal at a
        ''' different server.
        ''' </summary>
        Public Sub New()
            MyBase.New
            ' Url is inherited from the SOAP client base class, and every Invoke and InvokeAsync
            ' call on this instance posts to it.
            Me.Url = My.MySettings.Default.Jalritor_ERP_PDVSinc_WS_AlvoLin_WS_AlvoLin
        End Sub

        ''' <summary>
        ''' This is the only operation here without the SoapHeaderAttribute, so it is sent without
        ''' the Authentication header. It can therefore be called before AuthenticationValue has
        ''' been filled in.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/VerificaConexao", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function VerificaConexao() As Boolean
            ' New Object(-1) {} is an empty array, meaning the operation takes no parameters.
            ' Invoke returns the response values, and element 0 is the operation's return value.
            ' CType of a Nothing result to Boolean gives False.
            Dim results() As Object = Me.Invoke("VerificaConexao", New Object(-1) {})
            Return CType(results(0), Boolean)
        End Function

        ''' <summary>
        ''' Raised only from the callback given to InvokeAsync in VerificarModuloAtivoAsync.
        ''' Handlers read the result and any error from the event arguments instead of catching an
        ''' exception.
        ''' </summary>
        Public Event VerificarModuloAtivoCompleted As System.EventHandler(Of VerificarModuloAtivoCompletedEventArgs)

        ''' <summary>
        ''' Document/literal with the Wrapped style means the arguments are sent as child elements
        ''' of one element named after the operation. Their element names come from the parameter
        ''' names, so renaming a parameter changes the message.
        ''' </summary>
        <System.Web.Services.Protocols.SoapHeaderAttribute("AuthenticationValue"),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/VerificarModuloAtivo", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function VerificarModuloAtivo(ByVal modulo As Integer) As Boolean
            ' Invoke blocks until the response arrives. A SOAP fault from the server surfaces here
            ' as a thrown exception, so callers must handle failures around each call.
            Dim results() As Object = Me.Invoke("VerificarModuloAtivo", New Object() {modulo})
            Return CType(results(0), Boolean)
        End Function

        ''' <summary>
        ''' This method returns immediately. The result arrives later through
        ''' VerificarModuloAtivoCompleted, and userState is handed back unchanged in the event
        ''' arguments so the caller can match a completion to its request.
        ''' </summary>
        Public Sub VerificarModuloAtivoAsync(ByVal modulo As Integer, Optional ByVal userState As Object = Nothing)
            Me.InvokeAsync("VerificarModuloAtivo", New Object() {modulo}, Sub(arg)
                                                                             ' InvokeAsync passes the callback a plain Object, so
                                                                             ' it is cast to InvokeCompletedEventArgs to reach
                                                                             ' the results, the error and the cancellation flag.
                                                                             Dim invokeArgs = CType(arg, System.Web.Services.Protocols.InvokeCompletedEventArgs)
                                                                             ' Results, Error, Cancelled and UserState are copied
                                                                             ' one-to-one into the typed arguments. When Error is
                                                                             ' set, the event is still raised, and the handler
                                                                             ' must check Error before reading the result.
                                                                             RaiseEvent VerificarModuloAtivoCompleted(Me, New VerificarModuloAtivoCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
                                                                         End Sub, userState)
        End Sub

        ''' <summary>
        ''' The SQL text is sent as a plain string argument. The server runs it and replies with a
        ''' table.
        ''' </summary>
        <System.Web.Services.Protocols.SoapHeaderAttribute("AuthenticationValue"),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GeraTabelaWeb", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GeraTabelaWeb(ByVal SQL As String) As System.Data.DataTable
            Dim results() As Object = Me.Invoke("GeraTabelaWeb", New Object() {SQL})
            ' The reply is deserialized into a DataTable. If the response element is empty, the
            ' cast yields Nothing, so callers should test for it before reading rows.
            Return CType(results(0), System.Data.DataTable)
        End Function

        ''' <summary>
        ''' This operation takes 47 positional arguments. Dates and times are passed as strings, so
        ''' their format is whatever the caller builds and the server parses; nothing is validated
        ''' here.
        ''' </summary>
        <System.Web.Services.Protocols.SoapHeaderAttribute("AuthenticationValue"),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GravaCupomNFCe", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GravaCupomNFCe(ByVal CodEmpresas As Integer, ByVal CodClientes As Integer, ByVal DescricaoCliente As String, ByVal CNPJCPFCliente As String, ByVal DataEmissao As String, ByVal HoraEmissao As String, ByVal NumeroNota As String, ByVal Serie As String, ByVal CodNaturezaOperacao As Integer, ByVal DataSaida As String, ByVal HoraSaida As String, ByVal Especie As String, ByVal CodFuncionarios As Integer, ByVal DescontoValor As Decimal, ByVal AcrescimoValor As Decimal, ByVal MensagemNota As String, ByVal CodTerminal As Integer, ByVal CodPreVenda As String, ByVal dsItens As System.Data.DataSet, ByVal dsFormasPagamento As System.Data.DataSet, ByVal Origem As String, ByVal DataHoraVenda As String, ByVal DataHoraFaturamento As String, ByVal DataHoraEntrega As String, ByVal GerarNFCe As Boolean, ByVal NFeID As String, ByVal NFeProtocoloEnvio As String, ByVal NFeProtocoloCancelamento As String, ByVal NFeLote As String, ByVal NFeContingencia As String, ByVal NFeTipoAmbiente As String, ByVal NFeDataRecebimento As String, ByVal NFeXMLDistribuicao As String, ByVal dsItensLote As System.Data.DataSet, ByVal SincronizaCupom As Boolean, ByVal NaoBloquearVendaTitulosAtrasados As Boolean, ByVal CodUsuario As Integer, ByVal ValorFrete As Decimal, ByVal Transportador As String, ByVal ValidaPrecoMinimo As Boolean, ByVal VendaInterestadualRetiradaPresencial As Boolean, ByVal IDValePresente As String, ByVal OrigemNotaMobile As Boolean, ByVal CodECF As Integer, ByVal CCF As Integer, ByVal enviaEmail As Boolean, ByVal EmailEnviado As Integer) As String
            ' The array order must match the signature exactly, because Invoke maps values to
            ' message elements by position. When adding a parameter, insert it at the same index
            ' in both places, or values will shift into the wrong fields.
            Dim results() As Object = Me.Invoke("GravaCupomNFCe", New Object() {CodEmpresas, CodClientes, DescricaoCliente, CNPJCPFCliente, DataEmissao, HoraEmissao, NumeroNota, Serie, CodNaturezaOperacao, DataSaida, HoraSaida, Especie, CodFuncionarios, DescontoValor, AcrescimoValor, MensagemNota, CodTerminal, CodPreVenda, dsItens, dsFormasPagamento, Origem, DataHoraVenda, DataHoraFaturamento, DataHoraEntrega, GerarNFCe, NFeID, NFeProtocoloEnvio, NFeProtocoloCancelamento, NFeLote, NFeContingencia, NFeTipoAmbiente, NFeDataRecebimento, NFeXMLDistribuicao, dsItensLote, SincronizaCupom, NaoBloquearVendaTitulosAtrasados, CodUsuario, ValorFrete, Transportador, ValidaPrecoMinimo, VendaInterestadualRetiradaPresencial, IDValePresente, OrigemNotaMobile, CodECF, CCF, enviaEmail, EmailEnviado})
            Return CType(results(0), String)
        End Function

        ''' <summary>
        ''' Unlike GravaCupomNFCe, the totals, discounts and tax values here are Strings,
        ''' NFeContingencia is an Integer and CodPreVenda is an Integer. Values from one operation
        ''' cannot be passed to the other without conversion.
        ''' </summary>
        <System.Web.Services.Protocols.SoapHeaderAttribute("AuthenticationValue"),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GravaSinvVenda", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GravaSinvVenda(ByVal CodEmpresas As Integer, ByVal CodClientes As Integer, ByVal DescricaoCliente As String, ByVal CNPJCPFCliente As String, ByVal CodFuncionarios As Integer, ByVal DataEmissao As String, ByVal NumeroNota As String, ByVal Serie As String, ByVal Modelo As String, ByVal Especie As String, ByVal CodNaturezaOperacao As Integer, ByVal ValorTotalProduto As String, ByVal ValorTotalServico As String, ByVal ValorTotalNota As String, ByVal DescontoValor As String, ByVal DescontoPercentual As String, ByVal AcrescimoValor As String, ByVal AcrescimoPercentual As String, ByVal ValorBaseICM As String, ByVal ValorICM As String, ByVal ValorICMIsento As String, ByVal ValorICMOutras As String, ByVal ValorISSQN As String, ByVal MensagemNota As String, ByVal CodTerminal As Integer, ByVal DataHoravenda As String, ByVal DataHoraFaturamento As String, ByVal DataHoraEntrega As String, ByVal IDVenda As String, ByVal NFeID As String, ByVal NFeProtocoloEnvio As String, ByVal NFeProtocoloCancelamento As String, ByVal NFeLote As String, ByVal NFeContingencia As Integer, ByVal NFeTipoAmbiente As String, ByVal NFeDataRecebimento As String, ByVal NFeXMLDistribuicao As String, ByVal dsPedidosItens As System.Data.DataSet, ByVal dsFormasPagamento As System.Data.DataSet, ByVal UsuarioLiberacaoLimiteCredito As String, ByVal CodUsuariosCriacao As Integer, ByVal ValorFrete As Decimal, ByVal DescricaoTransportador As String, ByVal UsuarioLiberacaoSaldoDevedor As String, ByVal CodPreVenda As Integer, ByVal dsPedidosItensLotes As System.Data.DataSet, ByVal EmailEnviado As Integer) As String
            ' The same positional rule applies: each value's index in this array fixes which
            ' message element it fills.
            Dim results() As Object = Me.Invoke("GravaSinvVenda", New Object() {CodEmpresas, CodClientes, DescricaoCliente, CNPJCPFCliente, CodFuncionarios, DataEmissao, NumeroNota, Serie, Modelo, Especie, CodNaturezaOperacao, ValorTotalProduto, ValorTotalServico, ValorTotalNota, DescontoValor, DescontoPercentual, AcrescimoValor, AcrescimoPercentual, ValorBaseICM, ValorICM, ValorICMIsento, ValorICMOutras, ValorISSQN, MensagemNota, CodTerminal, DataHoravenda, DataHoraFaturamento, DataHoraEntrega, IDVenda, NFeID, NFeProtocoloEnvio, NFeProtocoloCancelamento, NFeLote, NFeContingencia, NFeTipoAmbiente, NFeDataRecebimento, NFeXMLDistribuicao, dsPedidosItens, dsFormasPagamento, UsuarioLiberacaoLimiteCredito, CodUsuariosCriacao, ValorFrete, DescricaoTransportador, UsuarioLiberacaoSaldoDevedor, CodPreVenda, dsPedidosItensLotes, EmailEnviado})
            Return CType(results(0), String)
        End Function

        ''' <summary>
        ''' DataEmissao is a real Date here rather than a string, so the XML serializer writes it in
        ''' the standard dateTime format.
        ''' </summary>
        <System.Web.Services.Protocols.SoapHeaderAttribute("AuthenticationValue"),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GravaPreVenda", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GravaPreVenda(ByVal CodEmpresas As Integer, ByVal DataEmissao As Date, ByVal CodClientes As Integer, ByVal CodTerminal As Integer, ByVal CodVendedores As Integer, ByVal CodPreVenda As Integer, ByVal NumeroControle As String, ByVal Observacoes As String, ByVal codNaturezaOperacao As Integer, ByVal dsItens As System.Data.DataSet, ByVal dsParcelas As System.Data.DataSet, ByVal Imprime As Boolean, ByVal Origem As String, ByVal dsLotes As System.Data.DataSet, ByVal DescricaoConsumidorFinal As String, ByVal CPFCNPJConsumidorFinal As String, ByVal CodUsuario As Integer, ByVal ValorFrete As Decimal, ByVal CodStatusPreVenda As String, ByVal FormasPagamento As Integer, ByVal CodCondicoes As Integer, ByVal ValorDesconto As Decimal, ByVal PercentualDesconto As Decimal, ByVal ValorAcrescimo As Decimal, ByVal PercentualAcrescimo As Decimal, ByVal ValorDescontoPromocoes As Decimal) As String
            ' The DataSets for items, installments and lots are serialized whole into the request,
            ' so large sets grow the message accordingly.
            Dim results() As Object = Me.Invoke("GravaPreVenda", New Object() {CodEmpresas, DataEmissao, CodClientes, CodTerminal, CodVendedores, CodPreVenda, NumeroControle, Observacoes, codNaturezaOperacao, dsItens, dsParcelas, Imprime, Origem, dsLotes, DescricaoConsumidorFinal, CPFCNPJConsumidorFinal, CodUsuario, ValorFrete, CodStatusPreVenda, FormasPagamento, CodCondicoes, ValorDesconto, PercentualDesconto, ValorAcrescimo, PercentualAcrescimo, ValorDescontoPromocoes})
            Return CType(results(0), String)
        End Function

        ''' <summary>
        ''' TipoPedido is a Char, and the XML serializer writes a Char as its numeric character
        ''' code, not as a one-letter string.
        ''' </summary>
        <System.Web.Services.Protocols.SoapHeaderAttribute("AuthenticationValue"),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GravaPedido", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GravaPedido(ByVal CodEmpresas As Integer, ByVal CodPedidos As Integer, ByVal Numero As Integer, ByVal DataEmissao As Date, ByVal TipoPedido As Char, ByVal Status As Integer, ByVal CodClientes As Integer, ByVal CodNaturezaOperacao As Integer, ByVal CodFuncionarios As Integer, ByVal Observacoes As String, ByVal NumeroOrigem As String, ByVal CodBancos As Integer, ByVal TipoFrete As Integer, ByVal ValorFrete As Decimal, ByVal TipoEntrega As Integer, ByVal dsItens As System.Data.DataSet, ByVal CodCondicoes As Integer, ByVal CodUsuario As Integer) As String
            ' The 18 values follow the signature order one-for-one.
            Dim results() As Object = Me.Invoke("GravaPedido", New Object() {CodEmpresas, CodPedidos, Numero, DataEmissao, TipoPedido, Status, CodClientes, CodNaturezaOperacao, CodFuncionarios, Observacoes, NumeroOrigem, CodBancos, TipoFrete, ValorFrete, TipoEntrega, dsItens, CodCondicoes, CodUsuario})
            Return CType(results(0), String)
        End Function

        ''' <summary>
        ''' The whole DataSet is sent together with the user code in a single request.
        ''' </summary>
        <System.Web.Services.Protocols.SoapHeaderAttribute("AuthenticationValue"),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GravaItensPreVenda", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GravaItensPreVenda(ByVal ds As System.Data.DataSet, ByVal CodUsuario As Integer) As String
            ' The returned string is passed to the caller unchanged; any meaning it carries is
            ' decided by the server.
            Dim results() As Object = Me.Invoke("GravaItensPreVenda", New Object() {ds, CodUsuario})
            Return CType(results(0), String)
        End Function
    End Class

    ''' <summary>
    ''' The XmlType and XmlRoot namespaces must match the service's header element, or the server
    ''' will not recognize the header. IsNullable False means the serializer never writes this
    ''' header as an xsi:nil element.
    ''' </summary>
    <System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tempuri.org/"),  _
     System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://tempuri.org/", IsNullable:=False)>  _
    Public Class Authentication
        Inherits System.Web.Services.Protocols.SoapHeader
        ''' <summary>
        ''' Both values travel as ordinary element text inside the header, so the scheme of Url
        ''' decides whether they are encrypted in transit.
        ''' </summary>
        Public Property UserName As String
        Public Property Password As String
    End Class

End Namespace
