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
        ''' Client proxy that turns each remote operation into a SOAP call over HTTP: a synchronous
        ''' function packs its arguments into an object array, hands it with the operation name to
        ''' the inherited Invoke, and casts element zero of the reply to its return type. Each
        ''' operation also has an Async pair. The overload without userState forwards Nothing, and
        ''' the full overload lazily stores a completion delegate in a per-operation field before
        ''' calling InvokeAsync. That delegate, the private On...OperationCompleted handler, wraps
        ''' the InvokeCompletedEventArgs in an operation-specific args object and raises the
        ''' matching Completed event only when a handler is attached.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/CarregaProdutosGradeTipos", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function CarregaProdutosGradeTipos(ByVal DataUltima As Date) As System.Data.DataSet
            ' Invoke finds the SOAP metadata by looking up a method of this class with the given
            ' name, so the string must match the function name exactly; the single DataUltima
            ' value goes out as an xs:dateTime element named after the parameter.
            Dim results() As Object = Me.Invoke("CarregaProdutosGradeTipos", New Object() {DataUltima})
            ' The return value sits at index zero of the reply array; if the service sends back no
            ' DataSet the cast yields Nothing, so callers must check before reading tables.
            Return CType(results(0),System.Data.DataSet)
        End Function
        
        ''' <summary>
        ''' Passing Nothing as userState leaves the Completed event with no way to tell concurrent
        ''' CarregaProdutosGradeTipos calls apart.
        ''' </summary>
        Public Overloads Sub CarregaProdutosGradeTiposAsync(ByVal DataUltima As Date)
            Me.CarregaProdutosGradeTiposAsync(DataUltima, Nothing)
        End Sub
        
        ''' <summary>
        ''' A non-Nothing userState must be unique among this instance's outstanding asynchronous
        ''' calls, otherwise InvokeAsync throws; it comes back unchanged in the Completed event
        ''' args.
        ''' </summary>
        Public Overloads Sub CarregaProdutosGradeTiposAsync(ByVal DataUltima As Date, ByVal userState As Object)
            ' The delegate is created on first use and kept in the field, so later calls reuse one
            ' instance instead of allocating a new one each time.
            If (Me.CarregaProdutosGradeTiposOperationCompleted Is Nothing) Then
                Me.CarregaProdutosGradeTiposOperationCompleted = AddressOf Me.OnCarregaProdutosGradeTiposOperationCompleted
            End If
            ' InvokeAsync returns at once; on completion it calls the stored delegate through the
            ' synchronization context captured here, so with a UI caller the Completed event fires
            ' on the UI thread.
            Me.InvokeAsync("CarregaProdutosGradeTipos", New Object() {DataUltima}, Me.CarregaProdutosGradeTiposOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Target of the stored delegate; arg is the InvokeCompletedEventArgs built by the base
        ''' class when the request finishes, fails or is cancelled.
        ''' </summary>
        Private Sub OnCarregaProdutosGradeTiposOperationCompleted(ByVal arg As Object)
            ' CarregaProdutosGradeTiposCompletedEvent is the hidden field VB generates behind the
            ' event; when nobody has subscribed, the result, including any Error, is dropped
            ' silently.
            If (Not (Me.CarregaProdutosGradeTiposCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Error, Cancelled and UserState are copied as they are, so subscribers must
                ' inspect Error and Cancelled themselves before trusting Results.
                RaiseEvent CarregaProdutosGradeTiposCompleted(Me, New CarregaProdutosGradeTiposCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Wrapped, literal style makes every parameter a child element named exactly after it, so
        ''' renaming a parameter here changes the XML the service receives even though VB callers
        ''' still compile.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GravaReducaoZ", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GravaReducaoZ(ByVal Cod As Integer, ByVal [Data] As Date, ByVal NrReducao As Integer, ByVal ContadorReducoes As Integer, ByVal Reinicio As Integer, ByVal CupomInicial As Integer, ByVal CupomFinal As Integer, ByVal GrandeTotal As Decimal, ByVal VendaBruta As Decimal, ByVal Cancelamentos As Decimal, ByVal Descontos As Decimal, ByVal VendaLiquida As Decimal, ByVal Aliq1 As Integer, ByVal Aliq2 As Integer, ByVal Aliq3 As Integer, ByVal Aliq4 As Integer, ByVal Aliq5 As Integer, ByVal Base1 As Decimal, ByVal Base2 As Decimal, ByVal Base3 As Decimal, ByVal Base4 As Decimal, ByVal Base5 As Decimal, ByVal Isentas As Decimal, ByVal SubsTributaria As Decimal, ByVal NaoTributadas As Decimal, ByVal ISSQN As Decimal, ByVal CodEmpresas As Integer, ByVal NumeroECF As String, ByVal SerieECF As String, ByVal ModeloEquipamentoECF As String) As String
            ' The array holds 30 values in declaration order: Cod and the date, five counters from
            ' NrReducao to CupomFinal, five totals from GrandeTotal to VendaLiquida, Aliq1 to
            ' Aliq5 as Integers, Base1 to Base5 as Decimals, four Decimal totals from Isentas to
            ' ISSQN, CodEmpresas, then the three ECF strings; the serializer pairs them with the
            ' parameters by position, so reordering sends values under the wrong element names.
            Dim results() As Object = Me.Invoke("GravaReducaoZ", New Object() {Cod, [Data], NrReducao, ContadorReducoes, Reinicio, CupomInicial, CupomFinal, GrandeTotal, VendaBruta, Cancelamentos, Descontos, VendaLiquida, Aliq1, Aliq2, Aliq3, Aliq4, Aliq5, Base1, Base2, Base3, Base4, Base5, Isentas, SubsTributaria, NaoTributadas, ISSQN, CodEmpresas, NumeroECF, SerieECF, ModeloEquipamentoECF})
            ' The service's String reply is returned as is; the proxy attaches no meaning to its
            ' content.
            Return CType(results(0),String)
        End Function
        
        ''' <summary>
        ''' Forwards all 30 values plus Nothing, so this overload's parameter list must stay
        ''' identical to the synchronous one.
        ''' </summary>
        Public Overloads Sub GravaReducaoZAsync(ByVal Cod As Integer, ByVal [Data] As Date, ByVal NrReducao As Integer, ByVal ContadorReducoes As Integer, ByVal Reinicio As Integer, ByVal CupomInicial As Integer, ByVal CupomFinal As Integer, ByVal GrandeTotal As Decimal, ByVal VendaBruta As Decimal, ByVal Cancelamentos As Decimal, ByVal Descontos As Decimal, ByVal VendaLiquida As Decimal, ByVal Aliq1 As Integer, ByVal Aliq2 As Integer, ByVal Aliq3 As Integer, ByVal Aliq4 As Integer, ByVal Aliq5 As Integer, ByVal Base1 As Decimal, ByVal Base2 As Decimal, ByVal Base3 As Decimal, ByVal Base4 As Decimal, ByVal Base5 As Decimal, ByVal Isentas As Decimal, ByVal SubsTributaria As Decimal, ByVal NaoTributadas As Decimal, ByVal ISSQN As Decimal, ByVal CodEmpresas As Integer, ByVal NumeroECF As String, ByVal SerieECF As String, ByVal ModeloEquipamentoECF As String)
            Me.GravaReducaoZAsync(Cod, [Data], NrReducao, ContadorReducoes, Reinicio, CupomInicial, CupomFinal, GrandeTotal, VendaBruta, Cancelamentos, Descontos, VendaLiquida, Aliq1, Aliq2, Aliq3, Aliq4, Aliq5, Base1, Base2, Base3, Base4, Base5, Isentas, SubsTributaria, NaoTributadas, ISSQN, CodEmpresas, NumeroECF, SerieECF, ModeloEquipamentoECF, Nothing)
        End Sub
        
        ''' <summary>
        ''' Adds userState as a 31st parameter; any parameter added to GravaReducaoZ has to be added
        ''' here, to the overload above and to both arrays.
        ''' </summary>
        Public Overloads Sub GravaReducaoZAsync(ByVal Cod As Integer, ByVal [Data] As Date, ByVal NrReducao As Integer, ByVal ContadorReducoes As Integer, ByVal Reinicio As Integer, ByVal CupomInicial As Integer, ByVal CupomFinal As Integer, ByVal GrandeTotal As Decimal, ByVal VendaBruta As Decimal, ByVal Cancelamentos As Decimal, ByVal Descontos As Decimal, ByVal VendaLiquida As Decimal, ByVal Aliq1 As Integer, ByVal Aliq2 As Integer, ByVal Aliq3 As Integer, ByVal Aliq4 As Integer, ByVal Aliq5 As Integer, ByVal Base1 As Decimal, ByVal Base2 As Decimal, ByVal Base3 As Decimal, ByVal Base4 As Decimal, ByVal Base5 As Decimal, ByVal Isentas As Decimal, ByVal SubsTributaria As Decimal, ByVal NaoTributadas As Decimal, ByVal ISSQN As Decimal, ByVal CodEmpresas As Integer, ByVal NumeroECF As String, ByVal SerieECF As String, ByVal ModeloEquipamentoECF As String, ByVal userState As Object)
            If (Me.GravaReducaoZOperationCompleted Is Nothing) Then
                ' Created once per proxy instance and shared by every later GravaReducaoZAsync
                ' call.
                Me.GravaReducaoZOperationCompleted = AddressOf Me.OnGravaReducaoZOperationCompleted
            End If
            ' Same 30-value array as the synchronous call; the element order here and in
            ' GravaReducaoZ has to change together, since a mismatch is only noticed by the
            ' service.
            Me.InvokeAsync("GravaReducaoZ", New Object() {Cod, [Data], NrReducao, ContadorReducoes, Reinicio, CupomInicial, CupomFinal, GrandeTotal, VendaBruta, Cancelamentos, Descontos, VendaLiquida, Aliq1, Aliq2, Aliq3, Aliq4, Aliq5, Base1, Base2, Base3, Base4, Base5, Isentas, SubsTributaria, NaoTributadas, ISSQN, CodEmpresas, NumeroECF, SerieECF, ModeloEquipamentoECF}, Me.GravaReducaoZOperationCompleted, userState)
        End Sub
        
        Private Sub OnGravaReducaoZOperationCompleted(ByVal arg As Object)
            ' With no GravaReducaoZCompleted subscriber, a failed asynchronous save leaves no
            ' trace for the caller.
            If (Not (Me.GravaReducaoZCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The typed args object receives the raw Results array; the String reply is still
                ' at index zero there.
                RaiseEvent GravaReducaoZCompleted(Me, New GravaReducaoZCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Unlike GravaReducaoZ, the date travels as a String, so its format is whatever the caller
        ''' builds and the service must parse; the eight amounts are sent as xs:decimal values.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GravaFechamentoCaixa", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GravaFechamentoCaixa(ByVal CodEmpresas As Integer, ByVal codTerminal As Integer, ByVal Data As String, ByVal ValorDinheiro As Decimal, ByVal ValorCheque As Decimal, ByVal ValorCartao As Decimal, ByVal ValorAPrazo As Decimal, ByVal ValorOutros As Decimal, ByVal ValorPagamentos As Decimal, ByVal ValorRecebimentos As Decimal, ByVal ValorDevolucoes As Decimal) As String
            ' Eleven values, in the order CodEmpresas, codTerminal, Data, then the eight amounts
            ' from ValorDinheiro to ValorDevolucoes; swapping two Decimal entries would still
            ' type-check yet post each amount under the other's name.
            Dim results() As Object = Me.Invoke("GravaFechamentoCaixa", New Object() {CodEmpresas, codTerminal, Data, ValorDinheiro, ValorCheque, ValorCartao, ValorAPrazo, ValorOutros, ValorPagamentos, ValorRecebimentos, ValorDevolucoes})
            ' A fault from the service surfaces as an exception from Invoke rather than as a
            ' particular String here.
            Return CType(results(0),String)
        End Function
        
        Public Overloads Sub GravaFechamentoCaixaAsync(ByVal CodEmpresas As Integer, ByVal codTerminal As Integer, ByVal Data As String, ByVal ValorDinheiro As Decimal, ByVal ValorCheque As Decimal, ByVal ValorCartao As Decimal, ByVal ValorAPrazo As Decimal, ByVal ValorOutros As Decimal, ByVal ValorPagamentos As Decimal, ByVal ValorRecebimentos As Decimal, ByVal ValorDevolucoes As Decimal)
            ' Forwards the eleven values with Nothing as userState.
            Me.GravaFechamentoCaixaAsync(CodEmpresas, codTerminal, Data, ValorDinheiro, ValorCheque, ValorCartao, ValorAPrazo, ValorOutros, ValorPagamentos, ValorRecebimentos, ValorDevolucoes, Nothing)
        End Sub
        
        Public Overloads Sub GravaFechamentoCaixaAsync(ByVal CodEmpresas As Integer, ByVal codTerminal As Integer, ByVal Data As String, ByVal ValorDinheiro As Decimal, ByVal ValorCheque As Decimal, ByVal ValorCartao As Decimal, ByVal ValorAPrazo As Decimal, ByVal ValorOutros As Decimal, ByVal ValorPagamentos As Decimal, ByVal ValorRecebimentos As Decimal, ByVal ValorDevolucoes As Decimal, ByVal userState As Object)
            If (Me.GravaFechamentoCaixaOperationCompleted Is Nothing) Then
                Me.GravaFechamentoCaixaOperationCompleted = AddressOf Me.OnGravaFechamentoCaixaOperationCompleted
            End If
            ' Same eleven-value order as the synchronous call; InvokeAsync reuses
            ' GravaFechamentoCaixa's attribute metadata, so both must keep one name.
            Me.InvokeAsync("GravaFechamentoCaixa", New Object() {CodEmpresas, codTerminal, Data, ValorDinheiro, ValorCheque, ValorCartao, ValorAPrazo, ValorOutros, ValorPagamentos, ValorRecebimentos, ValorDevolucoes}, Me.GravaFechamentoCaixaOperationCompleted, userState)
        End Sub
        
        Private Sub OnGravaFechamentoCaixaOperationCompleted(ByVal arg As Object)
            ' Without a GravaFechamentoCaixaCompleted handler the reply is discarded.
            If (Not (Me.GravaFechamentoCaixaCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GravaFechamentoCaixaCompleted(Me, New GravaFechamentoCaixaCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Read counterpart to GravaReducaoZ, but here the date is a String rather than a Date, so
        ''' the two operations do not share one date format on the wire.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/RetornaReducaoZ", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function RetornaReducaoZ(ByVal Cod As Integer, ByVal [Data] As String) As System.Data.DataSet
            ' Two values, Cod then [Data]; the brackets only escape the identifier and the element
            ' name stays Data.
            Dim results() As Object = Me.Invoke("RetornaReducaoZ", New Object() {Cod, [Data]})
            ' The DataSet is rebuilt from the schema and rows the service writes; Nothing comes
            ' back if it sends none.
            Return CType(results(0),System.Data.DataSet)
        End Function
        
        Public Overloads Sub RetornaReducaoZAsync(ByVal Cod As Integer, ByVal [Data] As String)
            ' Forwards Cod and the date string with Nothing as userState.
            Me.RetornaReducaoZAsync(Cod, [Data], Nothing)
        End Sub
        
        Public Overloads Sub RetornaReducaoZAsync(ByVal Cod As Integer, ByVal [Data] As String, ByVal userState As Object)
            If (Me.RetornaReducaoZOperationCompleted Is Nothing) Then
                Me.RetornaReducaoZOperationCompleted = AddressOf Me.OnRetornaReducaoZOperationCompleted
            End If
            ' Same two-value array as RetornaReducaoZ, now sent asynchronously with the cached
            ' completion delegate.
            Me.InvokeAsync("RetornaReducaoZ", New Object() {Cod, [Data]}, Me.RetornaReducaoZOperationCompleted, userState)
        End Sub
        
        Private Sub OnRetornaReducaoZOperationCompleted(ByVal arg As Object)
            ' The event's backing field is tested first so an unsubscribed call costs only this
            ' check.
            If (Not (Me.RetornaReducaoZCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent RetornaReducaoZCompleted(Me, New RetornaReducaoZCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Operation without parameters; the request body is just the wrapper element.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/RetornaClienteAlternativo", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function RetornaClienteAlternativo() As Integer
            ' New Object(-1) {} is a zero-length array, because a VB array bound gives the highest
            ' index and -1 therefore means no elements.
            Dim results() As Object = Me.Invoke("RetornaClienteAlternativo", New Object(-1) {})
            ' results(0) holds a boxed Integer, which CType unboxes.
            Return CType(results(0),Integer)
        End Function
        
        Public Overloads Sub RetornaClienteAlternativoAsync()
            Me.RetornaClienteAlternativoAsync(Nothing)
        End Sub
        
        Public Overloads Sub RetornaClienteAlternativoAsync(ByVal userState As Object)
            If (Me.RetornaClienteAlternativoOperationCompleted Is Nothing) Then
                Me.RetornaClienteAlternativoOperationCompleted = AddressOf Me.OnRetornaClienteAlternativoOperationCompleted
            End If
            ' Uses the same empty argument array as the synchronous call.
            Me.InvokeAsync("RetornaClienteAlternativo", New Object(-1) {}, Me.RetornaClienteAlternativoOperationCompleted, userState)
        End Sub
        
        Private Sub OnRetornaClienteAlternativoOperationCompleted(ByVal arg As Object)
            If (Not (Me.RetornaClienteAlternativoCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' RetornaClienteAlternativoCompletedEventArgs receives the boxed Integer inside
                ' Results.
                RaiseEvent RetornaClienteAlternativoCompleted(Me, New RetornaClienteAlternativoCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Takes a client code, a cost centre code and a sale value; the credit figure comes back
        ''' as a Decimal.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/RetornaLimiteCredito", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function RetornaLimiteCredito(ByVal codClientes As Integer, ByVal CodCentrosCusto As Integer, ByVal ValorVenda As Decimal) As Decimal
            ' Order matters: codClientes, CodCentrosCusto, ValorVenda.
            Dim results() As Object = Me.Invoke("RetornaLimiteCredito", New Object() {codClientes, CodCentrosCusto, ValorVenda})
            ' Unboxing to Decimal keeps the value exact.
            Return CType(results(0),Decimal)
        End Function
        
        Public Overloads Sub RetornaLimiteCreditoAsync(ByVal codClientes As Integer, ByVal CodCentrosCusto As Integer, ByVal ValorVenda As Decimal)
            Me.RetornaLimiteCreditoAsync(codClientes, CodCentrosCusto, ValorVenda, Nothing)
        End Sub
        
        Public Overloads Sub RetornaLimiteCreditoAsync(ByVal codClientes As Integer, ByVal CodCentrosCusto As Integer, ByVal ValorVenda As Decimal, ByVal userState As Object)
            If (Me.RetornaLimiteCreditoOperationCompleted Is Nothing) Then
                Me.RetornaLimiteCreditoOperationCompleted = AddressOf Me.OnRetornaLimiteCreditoOperationCompleted
            End If
            ' Same three-value order as RetornaLimiteCredito.
            Me.InvokeAsync("RetornaLimiteCredito", New Object() {codClientes, CodCentrosCusto, ValorVenda}, Me.RetornaLimiteCreditoOperationCompleted, userState)
        End Sub
        
        Private Sub OnRetornaLimiteCreditoOperationCompleted(ByVal arg As Object)
            If (Not (Me.RetornaLimiteCreditoCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent RetornaLimiteCreditoCompleted(Me, New RetornaLimiteCreditoCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Shares codClientes and ValorVenda with RetornaLimiteCredito but skips the cost centre
        ''' and returns an Integer code whose values are defined by the service.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/RetornaStatusCliente", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function RetornaStatusCliente(ByVal codClientes As Integer, ByVal ValorVenda As Decimal) As Integer
            ' Two values, codClientes then ValorVenda.
            Dim results() As Object = Me.Invoke("RetornaStatusCliente", New Object() {codClientes, ValorVenda})
            Return CType(results(0),Integer)
        End Function
        
        Public Overloads Sub RetornaStatusClienteAsync(ByVal codClientes As Integer, ByVal ValorVenda As Decimal)
            Me.RetornaStatusClienteAsync(codClientes, ValorVenda, Nothing)
        End Sub
        
        Public Overloads Sub RetornaStatusClienteAsync(ByVal codClientes As Integer, ByVal ValorVenda As Decimal, ByVal userState As Object)
            If (Me.RetornaStatusClienteOperationCompleted Is Nothing) Then
                Me.RetornaStatusClienteOperationCompleted = AddressOf Me.OnRetornaStatusClienteOperationCompleted
            End If
            ' Same two-value array, sent asynchronously.
            Me.InvokeAsync("RetornaStatusCliente", New Object() {codClientes, ValorVenda}, Me.RetornaStatusClienteOperationCompleted, userState)
        End Sub
        
        Private Sub OnRetornaStatusClienteOperationCompleted(ByVal arg As Object)
            If (Not (Me.RetornaStatusClienteCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent RetornaStatusClienteCompleted(Me, New RetornaStatusClienteCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Login and Senha are placed in the SOAP body as ordinary string elements, and the Boolean
        ''' answer is all the caller gets back.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/VerificaSenhaLiberacao", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function VerificaSenhaLiberacao(ByVal Login As String, ByVal Senha As String) As Boolean
            Dim results() As Object = Me.Invoke("VerificaSenhaLiberacao", New Object() {Login, Senha})
            ' There is no separate error code, so a failed call surfaces as an exception from
            ' Invoke rather than as False.
            Return CType(results(0),Boolean)
        End Function
        
        Public Overloads Sub VerificaSenhaLiberacaoAsync(ByVal Login As String, ByVal Senha As String)
            Me.VerificaSenhaLiberacaoAsync(Login, Senha, Nothing)
        End Sub
        
        Public Overloads Sub VerificaSenhaLiberacaoAsync(ByVal Login As String, ByVal Senha As String, ByVal userState As Object)
            If (Me.VerificaSenhaLiberacaoOperationCompleted Is Nothing) Then
                Me.VerificaSenhaLiberacaoOperationCompleted = AddressOf Me.OnVerificaSenhaLiberacaoOperationCompleted
            End If
            ' The userState given here, not the credentials, is what the Completed event hands
            ' back to identify this check.
            Me.InvokeAsync("VerificaSenhaLiberacao", New Object() {Login, Senha}, Me.VerificaSenhaLiberacaoOperationCompleted, userState)
        End Sub
        
        Private Sub OnVerificaSenhaLiberacaoOperationCompleted(ByVal arg As Object)
            If (Not (Me.VerificaSenhaLiberacaoCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent VerificaSenhaLiberacaoCompleted(Me, New VerificaSenhaLiberacaoCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Looks up a record by company code plus Numero and Serie, both sent as strings exactly as
        ''' given.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/RetornaDadosNota", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function RetornaDadosNota(ByVal CodEmpresas As Integer, ByVal Numero As String, ByVal Serie As String) As System.Data.DataSet
            ' Three values, CodEmpresas, Numero, Serie, in that order.
            Dim results() As Object = Me.Invoke("RetornaDadosNota", New Object() {CodEmpresas, Numero, Serie})
            Return CType(results(0),System.Data.DataSet)
        End Function
        
        Public Overloads Sub RetornaDadosNotaAsync(ByVal CodEmpresas As Integer, ByVal Numero As String, ByVal Serie As String)
            Me.RetornaDadosNotaAsync(CodEmpresas, Numero, Serie, Nothing)
        End Sub
        
        Public Overloads Sub RetornaDadosNotaAsync(ByVal CodEmpresas As Integer, ByVal Numero As String, ByVal Serie As String, ByVal userState As Object)
            If (Me.RetornaDadosNotaOperationCompleted Is Nothing) Then
                Me.RetornaDadosNotaOperationCompleted = AddressOf Me.OnRetornaDadosNotaOperationCompleted
            End If
            ' Same three-value array as RetornaDadosNota.
            Me.InvokeAsync("RetornaDadosNota", New Object() {CodEmpresas, Numero, Serie}, Me.RetornaDadosNotaOperationCompleted, userState)
        End Sub
        
        Private Sub OnRetornaDadosNotaOperationCompleted(ByVal arg As Object)
            If (Not (Me.RetornaDadosNotaCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent RetornaDadosNotaCompleted(Me, New RetornaDadosNotaCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Nine values describing a carrier; only CodCidades is numeric, so CEP, CNPJ, CPF, IE and
        ''' RG are sent as text with whatever formatting the caller uses.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GravaTransportador", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GravaTransportador(ByVal Placa As String, ByVal Descricao As String, ByVal Endereco As String, ByVal CodCidades As Integer, ByVal CEP As String, ByVal CNPJ As String, ByVal CPF As String, ByVal IE As String, ByVal RG As String) As String
            ' The array order must follow the parameter list, Placa first and RG last.
            Dim results() As Object = Me.Invoke("GravaTransportador", New Object() {Placa, Descricao, Endereco, CodCidades, CEP, CNPJ, CPF, IE, RG})
            Return CType(results(0),String)
        End Function
        
        Public Overloads Sub GravaTransportadorAsync(ByVal Placa As String, ByVal Descricao As String, ByVal Endereco As String, ByVal CodCidades As Integer, ByVal CEP As String, ByVal CNPJ As String, ByVal CPF As String, ByVal IE As String, ByVal RG As String)
            Me.GravaTransportadorAsync(Placa, Descricao, Endereco, CodCidades, CEP, CNPJ, CPF, IE, RG, Nothing)
        End Sub
        
        Public Overloads Sub GravaTransportadorAsync(ByVal Placa As String, ByVal Descricao As String, ByVal Endereco As String, ByVal CodCidades As Integer, ByVal CEP As String, ByVal CNPJ As String, ByVal CPF As String, ByVal IE As String, ByVal RG As String, ByVal userState As Object)
            If (Me.GravaTransportadorOperationCompleted Is Nothing) Then
                Me.GravaTransportadorOperationCompleted = AddressOf Me.OnGravaTransportadorOperationCompleted
            End If
            ' Same nine-value array as GravaTransportador; keep both in step.
            Me.InvokeAsync("GravaTransportador", New Object() {Placa, Descricao, Endereco, CodCidades, CEP, CNPJ, CPF, IE, RG}, Me.GravaTransportadorOperationCompleted, userState)
        End Sub
        
        Private Sub OnGravaTransportadorOperationCompleted(ByVal arg As Object)
            If (Not (Me.GravaTransportadorCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GravaTransportadorCompleted(Me, New GravaTransportadorCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' The SQL text is sent unchanged as one string element and the service's answer comes back
        ''' as a DataSet.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/ConsultaSQLDataset", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ConsultaSQLDataset(ByVal SQL As String) As System.Data.DataSet
            ' One-element array holding the SQL string.
            Dim results() As Object = Me.Invoke("ConsultaSQLDataset", New Object() {SQL})
            Return CType(results(0),System.Data.DataSet)
        End Function
        
        Public Overloads Sub ConsultaSQLDatasetAsync(ByVal SQL As String)
            Me.ConsultaSQLDatasetAsync(SQL, Nothing)
        End Sub
        
        Public Overloads Sub ConsultaSQLDatasetAsync(ByVal SQL As String, ByVal userState As Object)
            If (Me.ConsultaSQLDatasetOperationCompleted Is Nothing) Then
                Me.ConsultaSQLDatasetOperationCompleted = AddressOf Me.OnConsultaSQLDatasetOperationCompleted
            End If
            ' Asynchronous form of the same one-string request.
            Me.InvokeAsync("ConsultaSQLDataset", New Object() {SQL}, Me.ConsultaSQLDatasetOperationCompleted, userState)
        End Sub
        
        Private Sub OnConsultaSQLDatasetOperationCompleted(ByVal arg As Object)
            If (Not (Me.ConsultaSQLDatasetCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent ConsultaSQLDatasetCompleted(Me, New ConsultaSQLDatasetCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Sends a table name, a column name, an Integer key and a SQL string, and returns one
        ''' String value from the service.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/PegaCampo", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function PegaCampo(ByVal Tabela As String, ByVal Campo As String, ByVal Chave As Integer, ByVal SQL As String) As String
            ' Four values in the order Tabela, Campo, Chave, SQL.
            Dim results() As Object = Me.Invoke("PegaCampo", New Object() {Tabela, Campo, Chave, SQL})
            Return CType(results(0),String)
        End Function
        
        Public Overloads Sub PegaCampoAsync(ByVal Tabela As String, ByVal Campo As String, ByVal Chave As Integer, ByVal SQL As String)
            Me.PegaCampoAsync(Tabela, Campo, Chave, SQL, Nothing)
        End Sub
        
        Public Overloads Sub PegaCampoAsync(ByVal Tabela As String, ByVal Campo As String, ByVal Chave As Integer, ByVal SQL As String, ByVal userState As Object)
            If (Me.PegaCampoOperationCompleted Is Nothing) Then
                Me.PegaCampoOperationCompleted = AddressOf Me.OnPegaCampoOperationCompleted
            End If
            ' Same four-value array as PegaCampo.
            Me.InvokeAsync("PegaCampo", New Object() {Tabela, Campo, Chave, SQL}, Me.PegaCampoOperationCompleted, userState)
        End Sub
        
        Private Sub OnPegaCampoOperationCompleted(ByVal arg As Object)
            If (Not (Me.PegaCampoCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent PegaCampoCompleted(Me, New PegaCampoCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Takes a company code, a price table code and a Boolean flag, and returns a DataSet.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/RetornaProdutosGertec", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function RetornaProdutosGertec(ByVal CodEmpresas As Integer, ByVal CodTabelaPreco As Integer, ByVal conectado As Boolean) As System.Data.DataSet
            ' conectado is serialized as an xs:boolean element alongside the two Integer codes.
            Dim results() As Object = Me.Invoke("RetornaProdutosGertec", New Object() {CodEmpresas, CodTabelaPreco, conectado})
            Return CType(results(0),System.Data.DataSet)
        End Function
        
        Public Overloads Sub RetornaProdutosGertecAsync(ByVal CodEmpresas As Integer, ByVal CodTabelaPreco As Integer, ByVal conectado As Boolean)
            Me.RetornaProdutosGertecAsync(CodEmpresas, CodTabelaPreco, conectado, Nothing)
        End Sub
        
        Public Overloads Sub RetornaProdutosGertecAsync(ByVal CodEmpresas As Integer, ByVal CodTabelaPreco As Integer, ByVal conectado As Boolean, ByVal userState As Object)
            If (Me.RetornaProdutosGertecOperationCompleted Is Nothing) Then
                Me.RetornaProdutosGertecOperationCompleted = AddressOf Me.OnRetornaProdutosGertecOperationCompleted
            End If
            ' Same three-value array as RetornaProdutosGertec.
            Me.InvokeAsync("RetornaProdutosGertec", New Object() {CodEmpresas, CodTabelaPreco, conectado}, Me.RetornaProdutosGertecOperationCompleted, userState)
        End Sub
        
        Private Sub OnRetornaProdutosGertecOperationCompleted(ByVal arg As Object)
            If (Not (Me.RetornaProdutosGertecCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent RetornaProdutosGertecCompleted(Me, New RetornaProdutosGertecCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Sends a whole DataSet as a parameter; it is serialized into the request body next to the
        ''' company code and the date string.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GravaSPEDECF", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GravaSPEDECF(ByVal CodEmpresas As Integer, ByVal Data As String, ByVal dsReg As System.Data.DataSet) As String
            ' Three values, CodEmpresas, Data and the dsReg DataSet; the String reply is returned
            ' unchanged.
            Dim results() As Object = Me.Invoke("GravaSPEDECF", New Object() {CodEmpresas, Data, dsReg})
            Return CType(results(0),String)
        End Function
        
        Public Overloads Sub GravaSPEDECFAsync(ByVal CodEmpresas As Integer, ByVal Data As String, ByVal dsReg As System.Data.DataSet)
            ' Forwards the same three arguments with Nothing as userState, like every other
            ' convenience overload in this class.
            Me.GravaSPEDECFAsync(CodEmpresas, Data, dsReg, Nothing)
        End Sub
        
    End Class
    
End Namespace
