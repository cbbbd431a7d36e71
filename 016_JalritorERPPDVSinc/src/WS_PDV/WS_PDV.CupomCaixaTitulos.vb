' Client-side SOAP proxy operations that let a point-of-sale terminal record sales receipts,
' cancellations, cash-account movements and titles on a remote web service. Each operation has a
' blocking function that calls Invoke and unwraps the first result. It also has a pair of Async
' overloads, where the shorter one forwards Nothing as userState to the longer one. The longer
' overload lazily caches a completion delegate in a per-operation field and starts InvokeAsync
' with it. The matching private On...OperationCompleted handler then turns the base class's
' InvokeCompletedEventArgs into a typed event for subscribers. Endpoint URL, timeout and
' credentials are properties of the SoapHttpClientProtocol instance, so all calls made through one
' instance share them.
Option Strict Off
Option Explicit On

Imports System
Imports System.ComponentModel
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace WS_PDV
    
    Partial Public Class WS_PDV
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
        
        '''<remarks/>
        Public Event VerificaAtualizacoesCompleted As VerificaAtualizacoesCompletedEventHandler
        
        '''<remarks/>
        Public Event ExcluiPreVendaAutomaticaCompleted As ExcluiPreVendaAutomaticaCompletedEventHandler
        
        '''<remarks/>
        Public Event RetornaRegrasPromocoesCompleted As RetornaRegrasPromocoesCompletedEventHandler
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GravaCupomPDV", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GravaCupomPDV(ByVal Empresa As Integer, ByVal Cliente As Integer, ByVal DataEmissao As String, ByVal NumeroNota As String, ByVal Serie As String, ByVal Natureza As Integer, ByVal DataSaida As String, ByVal HoraSaida As String, ByVal Especie As String, ByVal ValorTotalProduto As String, ByVal ValorTotalServico As String, ByVal ValorTotalNota As String, ByVal Vendedor As Integer, ByVal VendedorSuplente As Integer, ByVal ValorFrete As String, ByVal CodTransportadores As Integer, ByVal ValorDesconto As String, ByVal PercentualDesconto As String, ByVal ValorAcrescimo As String, ByVal PercentualAcrescimo As String, ByVal ValorDespesas As String, ByVal CodBancos As String, ByVal CodPlanoContas As String, ByVal MensagemNota As String, ByVal codTerminal As Integer, ByVal codPreVenda As String, ByVal dsItens As System.Data.DataSet, ByVal dsParcelas As System.Data.DataSet, ByVal codCentrosCusto As Integer, ByVal UsuarioLiberacao As String, ByVal SenhaLiberacao As String, ByVal RetornaNumeroNota As Boolean, ByVal dsServicos As System.Data.DataSet, ByVal ValorIRRF As Decimal, ByVal Origem As String, ByVal PercentualComissaoNota As String, ByVal DataHoraVenda As String, ByVal DataHoraFaturamento As String, ByVal DataHoraEntrega As String, ByVal IDVenda As String, ByVal CodClientesInscricoes As Integer, ByVal Cancelamento As Boolean, ByVal DescricaoCliente As String, ByVal CNPJCPFCliente As String, ByVal EmissaoPropria As String) As String
            ' Invoke finds the SOAP description of this method by the name string, so the string
            ' must equal the method name exactly. The array elements are matched to the declared
            ' parameters by position, so they must stay in signature order or values land in the
            ' wrong SOAP elements. The call blocks until the response arrives and throws on a SOAP
            ' fault or transport error. Amounts such as ValorTotalNota are Strings, so the proxy
            ' sends whatever text the caller formatted, e.g. "1234,56" stays "1234,56". The three
            ' DataSets are written into the request as XML.
            Dim results() As Object = Me.Invoke("GravaCupomPDV", New Object() {Empresa, Cliente, DataEmissao, NumeroNota, Serie, Natureza, DataSaida, HoraSaida, Especie, ValorTotalProduto, ValorTotalServico, ValorTotalNota, Vendedor, VendedorSuplente, ValorFrete, CodTransportadores, ValorDesconto, PercentualDesconto, ValorAcrescimo, PercentualAcrescimo, ValorDespesas, CodBancos, CodPlanoContas, MensagemNota, codTerminal, codPreVenda, dsItens, dsParcelas, codCentrosCusto, UsuarioLiberacao, SenhaLiberacao, RetornaNumeroNota, dsServicos, ValorIRRF, Origem, PercentualComissaoNota, DataHoraVenda, DataHoraFaturamento, DataHoraEntrega, IDVenda, CodClientesInscricoes, Cancelamento, DescricaoCliente, CNPJCPFCliente, EmissaoPropria})
            ' With the wrapped document style the response carries one return element, so
            ' results(0) is the service's reply. If that element is empty or nil the value is
            ' Nothing, and CType passes Nothing through rather than throwing.
            Return CType(results(0), String)
        End Function
        
        '''<remarks/>
        Public Overloads Sub GravaCupomPDVAsync(ByVal Empresa As Integer, ByVal Cliente As Integer, ByVal DataEmissao As String, ByVal NumeroNota As String, ByVal Serie As String, ByVal Natureza As Integer, ByVal DataSaida As String, ByVal HoraSaida As String, ByVal Especie As String, ByVal ValorTotalProduto As String, ByVal ValorTotalServico As String, ByVal ValorTotalNota As String, ByVal Vendedor As Integer, ByVal VendedorSuplente As Integer, ByVal ValorFrete As String, ByVal CodTransportadores As Integer, ByVal ValorDesconto As String, ByVal PercentualDesconto As String, ByVal ValorAcrescimo As String, ByVal PercentualAcrescimo As String, ByVal ValorDespesas As String, ByVal CodBancos As String, ByVal CodPlanoContas As String, ByVal MensagemNota As String, ByVal codTerminal As Integer, ByVal codPreVenda As String, ByVal dsItens As System.Data.DataSet, ByVal dsParcelas As System.Data.DataSet, ByVal codCentrosCusto As Integer, ByVal UsuarioLiberacao As String, ByVal SenhaLiberacao As String, ByVal RetornaNumeroNota As Boolean, ByVal dsServicos As System.Data.DataSet, ByVal ValorIRRF As Decimal, ByVal Origem As String, ByVal PercentualComissaoNota As String, ByVal DataHoraVenda As String, ByVal DataHoraFaturamento As String, ByVal DataHoraEntrega As String, ByVal IDVenda As String, ByVal CodClientesInscricoes As Integer, ByVal Cancelamento As Boolean, ByVal DescricaoCliente As String, ByVal CNPJCPFCliente As String, ByVal EmissaoPropria As String)
            ' Passing Nothing as userState means handlers cannot tell this completion apart from
            ' other GravaCupomPDV completions by its state; callers running several at once should
            ' use the next overload with a distinct object.
            Me.GravaCupomPDVAsync(Empresa, Cliente, DataEmissao, NumeroNota, Serie, Natureza, DataSaida, HoraSaida, Especie, ValorTotalProduto, ValorTotalServico, ValorTotalNota, Vendedor, VendedorSuplente, ValorFrete, CodTransportadores, ValorDesconto, PercentualDesconto, ValorAcrescimo, PercentualAcrescimo, ValorDespesas, CodBancos, CodPlanoContas, MensagemNota, codTerminal, codPreVenda, dsItens, dsParcelas, codCentrosCusto, UsuarioLiberacao, SenhaLiberacao, RetornaNumeroNota, dsServicos, ValorIRRF, Origem, PercentualComissaoNota, DataHoraVenda, DataHoraFaturamento, DataHoraEntrega, IDVenda, CodClientesInscricoes, Cancelamento, DescricaoCliente, CNPJCPFCliente, EmissaoPropria, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub GravaCupomPDVAsync(ByVal Empresa As Integer, ByVal Cliente As Integer, ByVal DataEmissao As String, ByVal NumeroNota As String, ByVal Serie As String, ByVal Natureza As Integer, ByVal DataSaida As String, ByVal HoraSaida As String, ByVal Especie As String, ByVal ValorTotalProduto As String, ByVal ValorTotalServico As String, ByVal ValorTotalNota As String, ByVal Vendedor As Integer, ByVal VendedorSuplente As Integer, ByVal ValorFrete As String, ByVal CodTransportadores As Integer, ByVal ValorDesconto As String, ByVal PercentualDesconto As String, ByVal ValorAcrescimo As String, ByVal PercentualAcrescimo As String, ByVal ValorDespesas As String, ByVal CodBancos As String, ByVal CodPlanoContas As String, ByVal MensagemNota As String, ByVal codTerminal As Integer, ByVal codPreVenda As String, ByVal dsItens As System.Data.DataSet, ByVal dsParcelas As System.Data.DataSet, ByVal codCentrosCusto As Integer, ByVal UsuarioLiberacao As String, ByVal SenhaLiberacao As String, ByVal RetornaNumeroNota As Boolean, ByVal dsServicos As System.Data.DataSet, ByVal ValorIRRF As Decimal, ByVal Origem As String, ByVal PercentualComissaoNota As String, ByVal DataHoraVenda As String, ByVal DataHoraFaturamento As String, ByVal DataHoraEntrega As String, ByVal IDVenda As String, ByVal CodClientesInscricoes As Integer, ByVal Cancelamento As Boolean, ByVal DescricaoCliente As String, ByVal CNPJCPFCliente As String, ByVal EmissaoPropria As String, ByVal userState As Object)
            ' The completion delegate is created on first use and then reused by every later call
            ' on this instance, so only the first asynchronous call allocates it.
            If (Me.GravaCupomPDVOperationCompleted Is Nothing) Then
                Me.GravaCupomPDVOperationCompleted = AddressOf Me.OnGravaCupomPDVOperationCompleted
            End If
            ' InvokeAsync returns at once while the base class performs the request in the
            ' background. When it ends, the base class runs the cached callback through the
            ' synchronization context current at this point, so a call started on a UI thread
            ' raises its Completed event on that thread. A non-Nothing userState must differ from
            ' the state of every call still pending, because the base class tracks outstanding
            ' operations by it and rejects duplicates.
            Me.InvokeAsync("GravaCupomPDV", New Object() {Empresa, Cliente, DataEmissao, NumeroNota, Serie, Natureza, DataSaida, HoraSaida, Especie, ValorTotalProduto, ValorTotalServico, ValorTotalNota, Vendedor, VendedorSuplente, ValorFrete, CodTransportadores, ValorDesconto, PercentualDesconto, ValorAcrescimo, PercentualAcrescimo, ValorDespesas, CodBancos, CodPlanoContas, MensagemNota, codTerminal, codPreVenda, dsItens, dsParcelas, codCentrosCusto, UsuarioLiberacao, SenhaLiberacao, RetornaNumeroNota, dsServicos, ValorIRRF, Origem, PercentualComissaoNota, DataHoraVenda, DataHoraFaturamento, DataHoraEntrega, IDVenda, CodClientesInscricoes, Cancelamento, DescricaoCliente, CNPJCPFCliente, EmissaoPropria}, Me.GravaCupomPDVOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Runs once per finished asynchronous GravaCupomPDV call, whether it succeeded, raised a
        ''' fault or was cancelled.
        ''' </summary>
        Private Sub OnGravaCupomPDVOperationCompleted(ByVal arg As Object)
            ' GravaCupomPDVCompletedEvent is the backing field Visual Basic creates for the
            ' GravaCupomPDVCompleted event, and it is Nothing while no handler is attached. In
            ' that case the outcome, including any error, is discarded without notice.
            If (Not (Me.GravaCupomPDVCompletedEvent) Is Nothing) Then
                ' The base class passes its InvokeCompletedEventArgs boxed as Object, and this
                ' cast recovers Results, Error, Cancelled and UserState from it.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Results is forwarded as the whole response array together with the error and
                ' cancellation flags. A handler should therefore look at Error and Cancelled
                ' before relying on any returned value.
                RaiseEvent GravaCupomPDVCompleted(Me, New GravaCupomPDVCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/AtualizaCupomPDV", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function AtualizaCupomPDV(ByVal Empresa As Integer, ByVal Cliente As Integer, ByVal DataEmissao As String, ByVal NumeroNota As String, ByVal Serie As String, ByVal Natureza As Integer, ByVal DataSaida As String, ByVal HoraSaida As String, ByVal Especie As String, ByVal ValorTotalProduto As String, ByVal ValorTotalServico As String, ByVal ValorTotalNota As String, ByVal Vendedor As Integer, ByVal VendedorSuplente As Integer, ByVal ValorFrete As String, ByVal CodTransportadores As Integer, ByVal ValorDesconto As String, ByVal PercentualDesconto As String, ByVal ValorAcrescimo As String, ByVal PercentualAcrescimo As String, ByVal ValorDespesas As String, ByVal CodBancos As String, ByVal CodPlanoContas As String, ByVal MensagemNota As String, ByVal codTerminal As Integer, ByVal codPreVenda As String, ByVal dsItens As System.Data.DataSet, ByVal dsParcelas As System.Data.DataSet, ByVal codCentrosCusto As Integer, ByVal UsuarioLiberacao As String, ByVal SenhaLiberacao As String, ByVal RetornaNumeroNota As Boolean, ByVal dsServicos As System.Data.DataSet, ByVal ValorIRRF As Decimal, ByVal Origem As String, ByVal PercentualComissaoNota As String, ByVal DataHoraVenda As String, ByVal DataHoraFaturamento As String, ByVal DataHoraEntrega As String, ByVal CodClientesInscricoes As Integer, ByVal DescricaoCliente As String, ByVal CNPJCPFCliente As String, ByVal SincronizaCupom As Boolean, ByVal EmissaoPropria As String) As String
            ' Same positional rule as GravaCupomPDV, but the list differs: IDVenda and
            ' Cancelamento are absent, and SincronizaCupom sits between CNPJCPFCliente and
            ' EmissaoPropria. An argument array built for one operation cannot be reused for the
            ' other without reordering.
            Dim results() As Object = Me.Invoke("AtualizaCupomPDV", New Object() {Empresa, Cliente, DataEmissao, NumeroNota, Serie, Natureza, DataSaida, HoraSaida, Especie, ValorTotalProduto, ValorTotalServico, ValorTotalNota, Vendedor, VendedorSuplente, ValorFrete, CodTransportadores, ValorDesconto, PercentualDesconto, ValorAcrescimo, PercentualAcrescimo, ValorDespesas, CodBancos, CodPlanoContas, MensagemNota, codTerminal, codPreVenda, dsItens, dsParcelas, codCentrosCusto, UsuarioLiberacao, SenhaLiberacao, RetornaNumeroNota, dsServicos, ValorIRRF, Origem, PercentualComissaoNota, DataHoraVenda, DataHoraFaturamento, DataHoraEntrega, CodClientesInscricoes, DescricaoCliente, CNPJCPFCliente, SincronizaCupom, EmissaoPropria})
            ' The reply is read from the single return element, and a missing value comes back as
            ' Nothing.
            Return CType(results(0), String)
        End Function
        
        '''<remarks/>
        Public Overloads Sub AtualizaCupomPDVAsync(ByVal Empresa As Integer, ByVal Cliente As Integer, ByVal DataEmissao As String, ByVal NumeroNota As String, ByVal Serie As String, ByVal Natureza As Integer, ByVal DataSaida As String, ByVal HoraSaida As String, ByVal Especie As String, ByVal ValorTotalProduto As String, ByVal ValorTotalServico As String, ByVal ValorTotalNota As String, ByVal Vendedor As Integer, ByVal VendedorSuplente As Integer, ByVal ValorFrete As String, ByVal CodTransportadores As Integer, ByVal ValorDesconto As String, ByVal PercentualDesconto As String, ByVal ValorAcrescimo As String, ByVal PercentualAcrescimo As String, ByVal ValorDespesas As String, ByVal CodBancos As String, ByVal CodPlanoContas As String, ByVal MensagemNota As String, ByVal codTerminal As Integer, ByVal codPreVenda As String, ByVal dsItens As System.Data.DataSet, ByVal dsParcelas As System.Data.DataSet, ByVal codCentrosCusto As Integer, ByVal UsuarioLiberacao As String, ByVal SenhaLiberacao As String, ByVal RetornaNumeroNota As Boolean, ByVal dsServicos As System.Data.DataSet, ByVal ValorIRRF As Decimal, ByVal Origem As String, ByVal PercentualComissaoNota As String, ByVal DataHoraVenda As String, ByVal DataHoraFaturamento As String, ByVal DataHoraEntrega As String, ByVal CodClientesInscricoes As Integer, ByVal DescricaoCliente As String, ByVal CNPJCPFCliente As String, ByVal SincronizaCupom As Boolean, ByVal EmissaoPropria As String)
            ' Convenience overload that supplies Nothing as the state object, so a caller who
            ' needs to match completions to requests must call the overload below instead.
            Me.AtualizaCupomPDVAsync(Empresa, Cliente, DataEmissao, NumeroNota, Serie, Natureza, DataSaida, HoraSaida, Especie, ValorTotalProduto, ValorTotalServico, ValorTotalNota, Vendedor, VendedorSuplente, ValorFrete, CodTransportadores, ValorDesconto, PercentualDesconto, ValorAcrescimo, PercentualAcrescimo, ValorDespesas, CodBancos, CodPlanoContas, MensagemNota, codTerminal, codPreVenda, dsItens, dsParcelas, codCentrosCusto, UsuarioLiberacao, SenhaLiberacao, RetornaNumeroNota, dsServicos, ValorIRRF, Origem, PercentualComissaoNota, DataHoraVenda, DataHoraFaturamento, DataHoraEntrega, CodClientesInscricoes, DescricaoCliente, CNPJCPFCliente, SincronizaCupom, EmissaoPropria, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub AtualizaCupomPDVAsync(ByVal Empresa As Integer, ByVal Cliente As Integer, ByVal DataEmissao As String, ByVal NumeroNota As String, ByVal Serie As String, ByVal Natureza As Integer, ByVal DataSaida As String, ByVal HoraSaida As String, ByVal Especie As String, ByVal ValorTotalProduto As String, ByVal ValorTotalServico As String, ByVal ValorTotalNota As String, ByVal Vendedor As Integer, ByVal VendedorSuplente As Integer, ByVal ValorFrete As String, ByVal CodTransportadores As Integer, ByVal ValorDesconto As String, ByVal PercentualDesconto As String, ByVal ValorAcrescimo As String, ByVal PercentualAcrescimo As String, ByVal ValorDespesas As String, ByVal CodBancos As String, ByVal CodPlanoContas As String, ByVal MensagemNota As String, ByVal codTerminal As Integer, ByVal codPreVenda As String, ByVal dsItens As System.Data.DataSet, ByVal dsParcelas As System.Data.DataSet, ByVal codCentrosCusto As Integer, ByVal UsuarioLiberacao As String, ByVal SenhaLiberacao As String, ByVal RetornaNumeroNota As Boolean, ByVal dsServicos As System.Data.DataSet, ByVal ValorIRRF As Decimal, ByVal Origem As String, ByVal PercentualComissaoNota As String, ByVal DataHoraVenda As String, ByVal DataHoraFaturamento As String, ByVal DataHoraEntrega As String, ByVal CodClientesInscricoes As Integer, ByVal DescricaoCliente As String, ByVal CNPJCPFCliente As String, ByVal SincronizaCupom As Boolean, ByVal EmissaoPropria As String, ByVal userState As Object)
            ' Checking for Nothing keeps a single callback delegate per instance for
            ' AtualizaCupomPDV. Later calls reuse it, so the field and the handler name below must
            ' stay paired.
            If (Me.AtualizaCupomPDVOperationCompleted Is Nothing) Then
                Me.AtualizaCupomPDVOperationCompleted = AddressOf Me.OnAtualizaCupomPDVOperationCompleted
            End If
            ' Starts the update request without waiting. The argument array follows the
            ' AtualizaCupomPDV signature order, including SincronizaCupom, and the response later
            ' reaches OnAtualizaCupomPDVOperationCompleted through the cached delegate.
            Me.InvokeAsync("AtualizaCupomPDV", New Object() {Empresa, Cliente, DataEmissao, NumeroNota, Serie, Natureza, DataSaida, HoraSaida, Especie, ValorTotalProduto, ValorTotalServico, ValorTotalNota, Vendedor, VendedorSuplente, ValorFrete, CodTransportadores, ValorDesconto, PercentualDesconto, ValorAcrescimo, PercentualAcrescimo, ValorDespesas, CodBancos, CodPlanoContas, MensagemNota, codTerminal, codPreVenda, dsItens, dsParcelas, codCentrosCusto, UsuarioLiberacao, SenhaLiberacao, RetornaNumeroNota, dsServicos, ValorIRRF, Origem, PercentualComissaoNota, DataHoraVenda, DataHoraFaturamento, DataHoraEntrega, CodClientesInscricoes, DescricaoCliente, CNPJCPFCliente, SincronizaCupom, EmissaoPropria}, Me.AtualizaCupomPDVOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Entry point the base class calls after an AtualizaCupomPDV request finishes, on the
        ''' captured synchronization context.
        ''' </summary>
        Private Sub OnAtualizaCupomPDVOperationCompleted(ByVal arg As Object)
            ' When nobody subscribes to AtualizaCupomPDVCompleted, the backing field is Nothing
            ' and the result is dropped, so fire-and-forget updates report no failure.
            If (Not (Me.AtualizaCupomPDVCompletedEvent) Is Nothing) Then
                ' Unboxes the completion data the base class passed as Object.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The reply string is not extracted here; the raw Results array is handed on with
                ' Error, Cancelled and UserState for the typed event arguments to expose.
                RaiseEvent AtualizaCupomPDVCompleted(Me, New AtualizaCupomPDVCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GravaCancelamentoVenda", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GravaCancelamentoVenda(ByVal CodEmpresas As Integer, ByVal Data As Date, ByVal Valor As Decimal, ByVal CodClientes As Integer, ByVal Motivo As String, ByVal CodFuncionarios As Integer) As String
            ' Data is sent as an XML dateTime and Valor as an XML decimal, so these values do not
            ' depend on the client's regional settings. For example, Valor 10.5D is written as
            ' 10.5 on a machine whose culture uses a comma. The six values follow the signature
            ' order.
            Dim results() As Object = Me.Invoke("GravaCancelamentoVenda", New Object() {CodEmpresas, Data, Valor, CodClientes, Motivo, CodFuncionarios})
            ' The cancellation reply comes back as the single string in results(0), or Nothing
            ' when the response has no value.
            Return CType(results(0), String)
        End Function
        
        '''<remarks/>
        Public Overloads Sub GravaCancelamentoVendaAsync(ByVal CodEmpresas As Integer, ByVal Data As Date, ByVal Valor As Decimal, ByVal CodClientes As Integer, ByVal Motivo As String, ByVal CodFuncionarios As Integer)
            ' Delegates to the stateful overload with Nothing as userState.
            Me.GravaCancelamentoVendaAsync(CodEmpresas, Data, Valor, CodClientes, Motivo, CodFuncionarios, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub GravaCancelamentoVendaAsync(ByVal CodEmpresas As Integer, ByVal Data As Date, ByVal Valor As Decimal, ByVal CodClientes As Integer, ByVal Motivo As String, ByVal CodFuncionarios As Integer, ByVal userState As Object)
            ' The first asynchronous cancellation on this instance creates the delegate, and every
            ' later one reuses it.
            If (Me.GravaCancelamentoVendaOperationCompleted Is Nothing) Then
                Me.GravaCancelamentoVendaOperationCompleted = AddressOf Me.OnGravaCancelamentoVendaOperationCompleted
            End If
            ' Queues the sale cancellation in the background with the same six positional values
            ' the blocking call uses; completion arrives through
            ' OnGravaCancelamentoVendaOperationCompleted.
            Me.InvokeAsync("GravaCancelamentoVenda", New Object() {CodEmpresas, Data, Valor, CodClientes, Motivo, CodFuncionarios}, Me.GravaCancelamentoVendaOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Turns a finished GravaCancelamentoVenda request into the typed
        ''' GravaCancelamentoVendaCompleted event.
        ''' </summary>
        Private Sub OnGravaCancelamentoVendaOperationCompleted(ByVal arg As Object)
            ' Without subscribers there is nothing to notify, so any fault from the cancellation
            ' request goes unseen.
            If (Not (Me.GravaCancelamentoVendaCompletedEvent) Is Nothing) Then
                ' Recovers the completion data from the Object parameter.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The handler receives the raw results with the error and cancellation flags, so a
                ' failed cancellation shows up only through Error.
                RaiseEvent GravaCancelamentoVendaCompleted(Me, New GravaCancelamentoVendaCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GravaCancelamentoCupom", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GravaCancelamentoCupom(ByVal CodEmpresas As Integer, ByVal NumeroNota As Integer, ByVal Serie As String, ByVal CodTerminal As Integer) As Object
            ' Here NumeroNota is an Integer, while the receipt operations send NumeroNota as a
            ' String, so callers holding text must convert it first. A non-numeric value then
            ' fails on their side before any request is sent.
            Dim results() As Object = Me.Invoke("GravaCancelamentoCupom", New Object() {CodEmpresas, NumeroNota, Serie, CodTerminal})
            ' The declared return type is Object, so results(0) is returned without conversion.
            ' Its runtime type depends on how the response element is deserialized, and callers
            ' must check it before use.
            Return results(0)
        End Function
        
        '''<remarks/>
        Public Overloads Sub GravaCancelamentoCupomAsync(ByVal CodEmpresas As Integer, ByVal NumeroNota As Integer, ByVal Serie As String, ByVal CodTerminal As Integer)
            ' Same forwarding pattern, with Nothing as userState for the receipt cancellation.
            Me.GravaCancelamentoCupomAsync(CodEmpresas, NumeroNota, Serie, CodTerminal, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub GravaCancelamentoCupomAsync(ByVal CodEmpresas As Integer, ByVal NumeroNota As Integer, ByVal Serie As String, ByVal CodTerminal As Integer, ByVal userState As Object)
            ' The delegate for receipt cancellation is cached the first time it is needed.
            If (Me.GravaCancelamentoCupomOperationCompleted Is Nothing) Then
                Me.GravaCancelamentoCupomOperationCompleted = AddressOf Me.OnGravaCancelamentoCupomOperationCompleted
            End If
            ' Sends CodEmpresas, NumeroNota, Serie and CodTerminal in that order without blocking;
            ' the Object-typed reply is later passed to the handler inside the Results array.
            Me.InvokeAsync("GravaCancelamentoCupom", New Object() {CodEmpresas, NumeroNota, Serie, CodTerminal}, Me.GravaCancelamentoCupomOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Completion callback for GravaCancelamentoCupomAsync, invoked by the base class with the
        ''' finished call's data.
        ''' </summary>
        Private Sub OnGravaCancelamentoCupomOperationCompleted(ByVal arg As Object)
            ' Raising is skipped when no handler is attached, so the outcome of the receipt
            ' cancellation is lost.
            If (Not (Me.GravaCancelamentoCupomCompletedEvent) Is Nothing) Then
                ' The Object argument holds the InvokeCompletedEventArgs prepared by the base
                ' class.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Passes the untyped result array on, so the typed arguments carry whatever object
                ' the service returned.
                RaiseEvent GravaCancelamentoCupomCompleted(Me, New GravaCancelamentoCupomCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GravaBancosCaixa", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GravaBancosCaixa(ByVal CodBancos As Integer, ByVal Data As Date, ByVal Valor As Decimal, ByVal Numero As String, ByVal CodPlanoContas As Integer, ByVal codHistorico As Integer, ByVal Historico As String, ByVal codEmpresas As Integer, ByVal codTerminal As Integer, ByVal Tipo As Integer, ByVal codCentrosCusto As Integer) As String
            ' Eleven values in signature order. Data is typed as Date and Valor as Decimal, so
            ' both serialize in a culture-independent form. Numero and Historico are the only
            ' free-text values and go out exactly as given.
            Dim results() As Object = Me.Invoke("GravaBancosCaixa", New Object() {CodBancos, Data, Valor, Numero, CodPlanoContas, codHistorico, Historico, codEmpresas, codTerminal, Tipo, codCentrosCusto})
            ' The cash-movement reply is the string in results(0).
            Return CType(results(0), String)
        End Function
        
        '''<remarks/>
        Public Overloads Sub GravaBancosCaixaAsync(ByVal CodBancos As Integer, ByVal Data As Date, ByVal Valor As Decimal, ByVal Numero As String, ByVal CodPlanoContas As Integer, ByVal codHistorico As Integer, ByVal Historico As String, ByVal codEmpresas As Integer, ByVal codTerminal As Integer, ByVal Tipo As Integer, ByVal codCentrosCusto As Integer)
            ' Forwards every argument unchanged and adds Nothing as the state object.
            Me.GravaBancosCaixaAsync(CodBancos, Data, Valor, Numero, CodPlanoContas, codHistorico, Historico, codEmpresas, codTerminal, Tipo, codCentrosCusto, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub GravaBancosCaixaAsync(ByVal CodBancos As Integer, ByVal Data As Date, ByVal Valor As Decimal, ByVal Numero As String, ByVal CodPlanoContas As Integer, ByVal codHistorico As Integer, ByVal Historico As String, ByVal codEmpresas As Integer, ByVal codTerminal As Integer, ByVal Tipo As Integer, ByVal codCentrosCusto As Integer, ByVal userState As Object)
            ' The cached delegate is reused across all asynchronous GravaBancosCaixa calls on this
            ' instance.
            If (Me.GravaBancosCaixaOperationCompleted Is Nothing) Then
                Me.GravaBancosCaixaOperationCompleted = AddressOf Me.OnGravaBancosCaixaOperationCompleted
            End If
            ' Starts the cash-movement request in the background. A caller that issues several
            ' movements at once with explicit states must give each a different userState object.
            Me.InvokeAsync("GravaBancosCaixa", New Object() {CodBancos, Data, Valor, Numero, CodPlanoContas, codHistorico, Historico, codEmpresas, codTerminal, Tipo, codCentrosCusto}, Me.GravaBancosCaixaOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Invoked when a GravaBancosCaixa request finishes, successfully or not.
        ''' </summary>
        Private Sub OnGravaBancosCaixaOperationCompleted(ByVal arg As Object)
            ' The GravaBancosCaixaCompleted backing field is Nothing when no handler is attached,
            ' and then the result is ignored.
            If (Not (Me.GravaBancosCaixaCompletedEvent) Is Nothing) Then
                ' Casts the boxed completion data back to its real type.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Error, Cancelled and UserState are passed on as received, so a handler can match
                ' the completion to the movement it started.
                RaiseEvent GravaBancosCaixaCompleted(Me, New GravaBancosCaixaCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/ExcluiBancosCaixa", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ExcluiBancosCaixa(ByVal Cod As Integer, ByVal Valor As Decimal, ByVal Numero As String, ByVal codTerminal As Integer) As String
            ' Cod, Valor, Numero and codTerminal travel in this order. Valor is a Decimal and so
            ' serializes in invariant form, while Numero is sent as the caller's text.
            Dim results() As Object = Me.Invoke("ExcluiBancosCaixa", New Object() {Cod, Valor, Numero, codTerminal})
            ' The exclusion reply is the string at index 0 of the response array.
            Return CType(results(0), String)
        End Function
        
        '''<remarks/>
        Public Overloads Sub ExcluiBancosCaixaAsync(ByVal Cod As Integer, ByVal Valor As Decimal, ByVal Numero As String, ByVal codTerminal As Integer)
            ' Supplies Nothing as userState for callers that do not need to correlate completions.
            Me.ExcluiBancosCaixaAsync(Cod, Valor, Numero, codTerminal, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub ExcluiBancosCaixaAsync(ByVal Cod As Integer, ByVal Valor As Decimal, ByVal Numero As String, ByVal codTerminal As Integer, ByVal userState As Object)
            ' Creates the ExcluiBancosCaixa completion delegate only once per instance.
            If (Me.ExcluiBancosCaixaOperationCompleted Is Nothing) Then
                Me.ExcluiBancosCaixaOperationCompleted = AddressOf Me.OnExcluiBancosCaixaOperationCompleted
            End If
            ' Issues the exclusion request asynchronously; the cached delegate routes its
            ' completion to OnExcluiBancosCaixaOperationCompleted.
            Me.InvokeAsync("ExcluiBancosCaixa", New Object() {Cod, Valor, Numero, codTerminal}, Me.ExcluiBancosCaixaOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Receives the outcome of an asynchronous exclusion from the base class.
        ''' </summary>
        Private Sub OnExcluiBancosCaixaOperationCompleted(ByVal arg As Object)
            ' With no subscriber to ExcluiBancosCaixaCompleted, nothing is raised and a failed
            ' exclusion goes unreported.
            If (Not (Me.ExcluiBancosCaixaCompletedEvent) Is Nothing) Then
                ' Converts the Object argument back to InvokeCompletedEventArgs.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Wraps results, error, cancellation flag and user state into the typed event
                ' arguments.
                RaiseEvent ExcluiBancosCaixaCompleted(Me, New ExcluiBancosCaixaCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GravaTitulo", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GravaTitulo(ByVal CodEmpresas As Integer, ByVal codClientes As Integer, ByVal Tipo As String, ByVal TipoDocumento As String, ByVal Numero As String, ByVal Valor As Decimal, ByVal dataEmissao As String, ByVal DataVencimento As String, ByVal codCentrosCustos As Integer, ByVal CodTerminal As Integer) As String
            ' dataEmissao and DataVencimento are Strings here, unlike the Date parameters of
            ' GravaBancosCaixa, so they reach the service in whatever text format the caller
            ' chose. Valor is a Decimal and is written invariantly.
            Dim results() As Object = Me.Invoke("GravaTitulo", New Object() {CodEmpresas, codClientes, Tipo, TipoDocumento, Numero, Valor, dataEmissao, DataVencimento, codCentrosCustos, CodTerminal})
            ' The title-recording reply is returned from results(0), or Nothing when the service
            ' sends no value.
            Return CType(results(0), String)
        End Function
        
        '''<remarks/>
        Public Overloads Sub GravaTituloAsync(ByVal CodEmpresas As Integer, ByVal codClientes As Integer, ByVal Tipo As String, ByVal TipoDocumento As String, ByVal Numero As String, ByVal Valor As Decimal, ByVal dataEmissao As String, ByVal DataVencimento As String, ByVal codCentrosCustos As Integer, ByVal CodTerminal As Integer)
            ' Forwards the ten title values and Nothing as userState.
            Me.GravaTituloAsync(CodEmpresas, codClientes, Tipo, TipoDocumento, Numero, Valor, dataEmissao, DataVencimento, codCentrosCustos, CodTerminal, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub GravaTituloAsync(ByVal CodEmpresas As Integer, ByVal codClientes As Integer, ByVal Tipo As String, ByVal TipoDocumento As String, ByVal Numero As String, ByVal Valor As Decimal, ByVal dataEmissao As String, ByVal DataVencimento As String, ByVal codCentrosCustos As Integer, ByVal CodTerminal As Integer, ByVal userState As Object)
            ' As with the other operations, the GravaTitulo completion delegate is created on the
            ' first asynchronous call and kept in its field for reuse.
            If (Me.GravaTituloOperationCompleted Is Nothing) Then
                Me.GravaTituloOperationCompleted = AddressOf Me.OnGravaTituloOperationCompleted
            End If
            ' Sends the ten title values in signature order without blocking. When the call ends,
            ' the base class invokes the cached GravaTituloOperationCompleted delegate with the
            ' completion data and the supplied userState.
            Me.InvokeAsync("GravaTitulo", New Object() {CodEmpresas, codClientes, Tipo, TipoDocumento, Numero, Valor, dataEmissao, DataVencimento, codCentrosCustos, CodTerminal}, Me.GravaTituloOperationCompleted, userState)
        End Sub
        
    End Class
    
End Namespace
