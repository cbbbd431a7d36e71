' Turns a set of remote SOAP operations into ordinary methods: most fetch a DataSet filtered by a
' date, a company code or a terminal code; two only check the server; one posts a full sale record
' and gets a String back. Each operation comes in a blocking form and two asynchronous overloads.
' The blocking form passes its arguments to the base class Invoke and casts the first value
' returned. The asynchronous form starts InvokeAsync and later sends the outcome through a private
' callback, which raises a typed completion event. Each callback delegate is kept in a field that
' is filled on first use and reused afterwards, and most operations send the AuthenticationValue
' SOAP header.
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
        ''' The SoapHeader attribute makes the base class send whatever the AuthenticationValue
        ''' member holds as a header on this call. The document-method attribute fixes the SOAP
        ''' action and the wrapped, literal request and response elements, so these strings must
        ''' stay as the server describes them.
        ''' </summary>
        <System.Web.Services.Protocols.SoapHeaderAttribute("AuthenticationValue"),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/CarregaProdutosGradeTipo", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function CarregaProdutosGradeTipo(ByVal DataUltima As Date) As System.Data.DataSet
            ' Invoke finds this method's metadata by the name string and serializes the array
            ' against the declared parameters by position. The string must therefore equal the
            ' method name, and the array must list the arguments in declaration order. The call
            ' blocks until the response arrives, and a server fault surfaces as an exception
            ' thrown from here.
            Dim results() As Object = Me.Invoke("CarregaProdutosGradeTipo", New Object() {DataUltima})
            ' Element zero of the returned array holds the operation's return value. If the reply
            ' carries no DataSet, the cast yields Nothing, so callers must check before they read
            ' tables.
            Return CType(results(0),System.Data.DataSet)
        End Function
        
        ''' <summary>
        ''' This overload passes Nothing as userState, so handlers of
        ''' CarregaProdutosGradeTipoCompleted cannot use the state to tell concurrent calls apart.
        ''' </summary>
        Public Overloads Sub CarregaProdutosGradeTipoAsync(ByVal DataUltima As Date)
            ' Forwarding keeps the delegate setup and the InvokeAsync call in a single overload.
            Me.CarregaProdutosGradeTipoAsync(DataUltima, Nothing)
        End Sub
        
        ''' <summary>
        ''' Returns at once, and the result arrives later through CarregaProdutosGradeTipoCompleted.
        ''' userState is handed back unchanged in the event arguments, so a reply can be matched to
        ''' its request.
        ''' </summary>
        Public Overloads Sub CarregaProdutosGradeTipoAsync(ByVal DataUltima As Date, ByVal userState As Object)
            ' The completion delegate is built on the first asynchronous call and reused by every
            ' later call on this instance.
            If (Me.CarregaProdutosGradeTipoOperationCompleted Is Nothing) Then
                ' The delegate points at the private handler below, so callers only ever see the
                ' typed event and never the raw base-class argument.
                Me.CarregaProdutosGradeTipoOperationCompleted = AddressOf Me.OnCarregaProdutosGradeTipoOperationCompleted
            End If
            ' Sends the same positional argument array as the blocking form. When the exchange
            ' ends, the stored delegate is called with an InvokeCompletedEventArgs. The base class
            ' posts that callback through the synchronization context captured when the call
            ' started, so a handler attached from a UI thread runs on that thread.
            Me.InvokeAsync("CarregaProdutosGradeTipo", New Object() {DataUltima}, Me.CarregaProdutosGradeTipoOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Converts the untyped completion argument into this operation's own event arguments.
        ''' </summary>
        Private Sub OnCarregaProdutosGradeTipoOperationCompleted(ByVal arg As Object)
            ' CarregaProdutosGradeTipoCompletedEvent is the backing field Visual Basic creates for
            ' the event. Testing it for Nothing skips building event arguments when no handler is
            ' attached, since RaiseEvent would do nothing in that case anyway.
            If (Not (Me.CarregaProdutosGradeTipoCompletedEvent) Is Nothing) Then
                ' The argument comes from InvokeAsync and carries the results, any error, the
                ' cancellation flag and the user state.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' All four values are copied into the typed arguments. Results are only meaningful
                ' when Error is Nothing and Cancelled is False, so handlers need to test those
                ' first.
                RaiseEvent CarregaProdutosGradeTipoCompleted(Me, New CarregaProdutosGradeTipoCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Authenticated like the first operation. It takes two inputs: a date and a company code.
        ''' </summary>
        <System.Web.Services.Protocols.SoapHeaderAttribute("AuthenticationValue"),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/CarregaRegrasPromocoes", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function CarregaRegrasPromocoes(ByVal DataUltima As Date, ByVal CodEmpresas As Integer) As System.Data.DataSet
            ' DataUltima must come before CodEmpresas, as in the signature, because Invoke pairs
            ' array slots with parameters by position.
            Dim results() As Object = Me.Invoke("CarregaRegrasPromocoes", New Object() {DataUltima, CodEmpresas})
            ' The DataSet is returned as received, with no filtering or checks added here.
            Return CType(results(0),System.Data.DataSet)
        End Function
        
        ''' <summary>
        ''' With no user state, concurrent calls made through this overload cannot be told apart in
        ''' CarregaRegrasPromocoesCompleted.
        ''' </summary>
        Public Overloads Sub CarregaRegrasPromocoesAsync(ByVal DataUltima As Date, ByVal CodEmpresas As Integer)
            Me.CarregaRegrasPromocoesAsync(DataUltima, CodEmpresas, Nothing)
        End Sub
        
        ''' <summary>
        ''' Non-blocking form. The date and company code travel in the same order as in the blocking
        ''' call.
        ''' </summary>
        Public Overloads Sub CarregaRegrasPromocoesAsync(ByVal DataUltima As Date, ByVal CodEmpresas As Integer, ByVal userState As Object)
            ' One delegate is kept per instance for this operation and created lazily on first
            ' use.
            If (Me.CarregaRegrasPromocoesOperationCompleted Is Nothing) Then
                Me.CarregaRegrasPromocoesOperationCompleted = AddressOf Me.OnCarregaRegrasPromocoesOperationCompleted
            End If
            ' userState goes to the base class and comes back untouched in
            ' CarregaRegrasPromocoesCompletedEventArgs.
            Me.InvokeAsync("CarregaRegrasPromocoes", New Object() {DataUltima, CodEmpresas}, Me.CarregaRegrasPromocoesOperationCompleted, userState)
        End Sub
        
        Private Sub OnCarregaRegrasPromocoesOperationCompleted(ByVal arg As Object)
            ' When nothing is attached to CarregaRegrasPromocoesCompleted, the reply is dropped
            ' without building arguments.
            If (Not (Me.CarregaRegrasPromocoesCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Error and Cancelled are passed through unchanged, so a failed call reaches the
                ' handler as an event, not as an exception thrown here.
                RaiseEvent CarregaRegrasPromocoesCompleted(Me, New CarregaRegrasPromocoesCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Authenticated operation filtered only by the DataUltima date.
        ''' </summary>
        <System.Web.Services.Protocols.SoapHeaderAttribute("AuthenticationValue"),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/CarregaGruposProdutos", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function CarregaGruposProdutos(ByVal DataUltima As Date) As System.Data.DataSet
            ' Single-element array matching the one declared parameter.
            Dim results() As Object = Me.Invoke("CarregaGruposProdutos", New Object() {DataUltima})
            ' A reply without a DataSet becomes Nothing after the cast.
            Return CType(results(0),System.Data.DataSet)
        End Function
        
        ''' <summary>
        ''' Stateless shorthand. The reply still arrives through CarregaGruposProdutosCompleted.
        ''' </summary>
        Public Overloads Sub CarregaGruposProdutosAsync(ByVal DataUltima As Date)
            Me.CarregaGruposProdutosAsync(DataUltima, Nothing)
        End Sub
        
        ''' <summary>
        ''' Starts the call and returns immediately; userState is echoed back in the completion
        ''' arguments.
        ''' </summary>
        Public Overloads Sub CarregaGruposProdutosAsync(ByVal DataUltima As Date, ByVal userState As Object)
            ' The delegate is created once per instance, so repeated calls reuse it.
            If (Me.CarregaGruposProdutosOperationCompleted Is Nothing) Then
                Me.CarregaGruposProdutosOperationCompleted = AddressOf Me.OnCarregaGruposProdutosOperationCompleted
            End If
            ' The argument array must stay identical to the blocking call's, since both forms
            ' target the same remote operation.
            Me.InvokeAsync("CarregaGruposProdutos", New Object() {DataUltima}, Me.CarregaGruposProdutosOperationCompleted, userState)
        End Sub
        
        Private Sub OnCarregaGruposProdutosOperationCompleted(ByVal arg As Object)
            ' The backing field of CarregaGruposProdutosCompleted is Nothing when no handler is
            ' attached, and the reply is then ignored.
            If (Not (Me.CarregaGruposProdutosCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Results, Error, Cancelled and UserState move unchanged into the typed arguments.
                RaiseEvent CarregaGruposProdutosCompleted(Me, New CarregaGruposProdutosCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Authenticated operation taking only the DataUltima date.
        ''' </summary>
        <System.Web.Services.Protocols.SoapHeaderAttribute("AuthenticationValue"),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/CarregaProdutosLotesDetalhes", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function CarregaProdutosLotesDetalhes(ByVal DataUltima As Date) As System.Data.DataSet
            ' The method name string must match this function's name exactly, or Invoke cannot
            ' find its metadata.
            Dim results() As Object = Me.Invoke("CarregaProdutosLotesDetalhes", New Object() {DataUltima})
            ' The cast yields Nothing when the reply holds no DataSet.
            Return CType(results(0),System.Data.DataSet)
        End Function
        
        ''' <summary>
        ''' Forwards with Nothing as userState.
        ''' </summary>
        Public Overloads Sub CarregaProdutosLotesDetalhesAsync(ByVal DataUltima As Date)
            Me.CarregaProdutosLotesDetalhesAsync(DataUltima, Nothing)
        End Sub
        
        ''' <summary>
        ''' Non-blocking form whose result arrives through CarregaProdutosLotesDetalhesCompleted.
        ''' </summary>
        Public Overloads Sub CarregaProdutosLotesDetalhesAsync(ByVal DataUltima As Date, ByVal userState As Object)
            ' The delegate is created lazily on first use and then reused.
            If (Me.CarregaProdutosLotesDetalhesOperationCompleted Is Nothing) Then
                Me.CarregaProdutosLotesDetalhesOperationCompleted = AddressOf Me.OnCarregaProdutosLotesDetalhesOperationCompleted
            End If
            ' Same single positional argument as the blocking call.
            Me.InvokeAsync("CarregaProdutosLotesDetalhes", New Object() {DataUltima}, Me.CarregaProdutosLotesDetalhesOperationCompleted, userState)
        End Sub
        
        Private Sub OnCarregaProdutosLotesDetalhesOperationCompleted(ByVal arg As Object)
            ' The check avoids building event arguments when no handler is attached.
            If (Not (Me.CarregaProdutosLotesDetalhesCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The typed arguments expose the base results unchanged, so a handler must check
                ' Error before reading them.
                RaiseEvent CarregaProdutosLotesDetalhesCompleted(Me, New CarregaProdutosLotesDetalhesCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Unlike the date-filtered calls, this authenticated operation takes only an integer
        ''' company code.
        ''' </summary>
        <System.Web.Services.Protocols.SoapHeaderAttribute("AuthenticationValue"),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/CarregaRegrasICMS", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function CarregaRegrasICMS(ByVal codEmpresas As Integer) As System.Data.DataSet
            ' codEmpresas is boxed into a one-element array for Invoke.
            Dim results() As Object = Me.Invoke("CarregaRegrasICMS", New Object() {codEmpresas})
            ' The DataSet comes back as received, or as Nothing when the reply holds none.
            Return CType(results(0),System.Data.DataSet)
        End Function
        
        ''' <summary>
        ''' Stateless shorthand for the asynchronous overload below.
        ''' </summary>
        Public Overloads Sub CarregaRegrasICMSAsync(ByVal codEmpresas As Integer)
            Me.CarregaRegrasICMSAsync(codEmpresas, Nothing)
        End Sub
        
        ''' <summary>
        ''' Returns immediately; CarregaRegrasICMSCompleted later carries the outcome along with
        ''' userState.
        ''' </summary>
        Public Overloads Sub CarregaRegrasICMSAsync(ByVal codEmpresas As Integer, ByVal userState As Object)
            ' One completion delegate per instance, created on the first asynchronous call.
            If (Me.CarregaRegrasICMSOperationCompleted Is Nothing) Then
                Me.CarregaRegrasICMSOperationCompleted = AddressOf Me.OnCarregaRegrasICMSOperationCompleted
            End If
            ' The argument layout matches the blocking call's, one Integer in slot zero.
            Me.InvokeAsync("CarregaRegrasICMS", New Object() {codEmpresas}, Me.CarregaRegrasICMSOperationCompleted, userState)
        End Sub
        
        Private Sub OnCarregaRegrasICMSOperationCompleted(ByVal arg As Object)
            ' No handler attached means no event arguments are built.
            If (Not (Me.CarregaRegrasICMSCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Error and Cancelled are passed on, so failures reach handlers instead of being
                ' thrown.
                RaiseEvent CarregaRegrasICMSCompleted(Me, New CarregaRegrasICMSCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Authenticated operation keyed by company code, with the same shape as the one above.
        ''' </summary>
        <System.Web.Services.Protocols.SoapHeaderAttribute("AuthenticationValue"),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/CarregaRegrasICMSEmpresas", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function CarregaRegrasICMSEmpresas(ByVal codEmpresas As Integer) As System.Data.DataSet
            ' The name string and the one-slot array must stay in line with this signature.
            Dim results() As Object = Me.Invoke("CarregaRegrasICMSEmpresas", New Object() {codEmpresas})
            ' Nothing is returned when the reply holds no DataSet.
            Return CType(results(0),System.Data.DataSet)
        End Function
        
        ''' <summary>
        ''' Passes Nothing as the user state.
        ''' </summary>
        Public Overloads Sub CarregaRegrasICMSEmpresasAsync(ByVal codEmpresas As Integer)
            Me.CarregaRegrasICMSEmpresasAsync(codEmpresas, Nothing)
        End Sub
        
        ''' <summary>
        ''' Starts the request without blocking; userState is echoed back in
        ''' CarregaRegrasICMSEmpresasCompleted.
        ''' </summary>
        Public Overloads Sub CarregaRegrasICMSEmpresasAsync(ByVal codEmpresas As Integer, ByVal userState As Object)
            If (Me.CarregaRegrasICMSEmpresasOperationCompleted Is Nothing) Then
                Me.CarregaRegrasICMSEmpresasOperationCompleted = AddressOf Me.OnCarregaRegrasICMSEmpresasOperationCompleted
            End If
            ' Same single Integer argument as the synchronous form.
            Me.InvokeAsync("CarregaRegrasICMSEmpresas", New Object() {codEmpresas}, Me.CarregaRegrasICMSEmpresasOperationCompleted, userState)
        End Sub
        
        Private Sub OnCarregaRegrasICMSEmpresasOperationCompleted(ByVal arg As Object)
            ' When no handler is attached, the completion is ignored.
            If (Not (Me.CarregaRegrasICMSEmpresasCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The typed arguments carry the base results, error, cancellation flag and state
                ' unchanged.
                RaiseEvent CarregaRegrasICMSEmpresasCompleted(Me, New CarregaRegrasICMSEmpresasCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Authenticated call keyed by company code.
        ''' </summary>
        <System.Web.Services.Protocols.SoapHeaderAttribute("AuthenticationValue"),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/CarregaRegrasICMSNaturezaOperacao", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function CarregaRegrasICMSNaturezaOperacao(ByVal codEmpresas As Integer) As System.Data.DataSet
            ' The argument array holds only codEmpresas, matching the single declared parameter.
            Dim results() As Object = Me.Invoke("CarregaRegrasICMSNaturezaOperacao", New Object() {codEmpresas})
            Return CType(results(0),System.Data.DataSet)
        End Function
        
        ''' <summary>
        ''' Stateless shorthand.
        ''' </summary>
        Public Overloads Sub CarregaRegrasICMSNaturezaOperacaoAsync(ByVal codEmpresas As Integer)
            Me.CarregaRegrasICMSNaturezaOperacaoAsync(codEmpresas, Nothing)
        End Sub
        
        ''' <summary>
        ''' Non-blocking form. The outcome comes through CarregaRegrasICMSNaturezaOperacaoCompleted.
        ''' </summary>
        Public Overloads Sub CarregaRegrasICMSNaturezaOperacaoAsync(ByVal codEmpresas As Integer, ByVal userState As Object)
            ' The delegate is built once and reused by later calls on the same instance.
            If (Me.CarregaRegrasICMSNaturezaOperacaoOperationCompleted Is Nothing) Then
                Me.CarregaRegrasICMSNaturezaOperacaoOperationCompleted = AddressOf Me.OnCarregaRegrasICMSNaturezaOperacaoOperationCompleted
            End If
            Me.InvokeAsync("CarregaRegrasICMSNaturezaOperacao", New Object() {codEmpresas}, Me.CarregaRegrasICMSNaturezaOperacaoOperationCompleted, userState)
        End Sub
        
        Private Sub OnCarregaRegrasICMSNaturezaOperacaoOperationCompleted(ByVal arg As Object)
            ' The backing-field test skips the work when no handler listens.
            If (Not (Me.CarregaRegrasICMSNaturezaOperacaoCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' A handler must test Error and Cancelled before it uses the results.
                RaiseEvent CarregaRegrasICMSNaturezaOperacaoCompleted(Me, New CarregaRegrasICMSNaturezaOperacaoCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Authenticated call keyed by company code.
        ''' </summary>
        <System.Web.Services.Protocols.SoapHeaderAttribute("AuthenticationValue"),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/CarregaRegrasICMSNCM", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function CarregaRegrasICMSNCM(ByVal codEmpresas As Integer) As System.Data.DataSet
            ' Positional single-argument array for Invoke.
            Dim results() As Object = Me.Invoke("CarregaRegrasICMSNCM", New Object() {codEmpresas})
            ' The cast yields Nothing when the reply has no DataSet.
            Return CType(results(0),System.Data.DataSet)
        End Function
        
        Public Overloads Sub CarregaRegrasICMSNCMAsync(ByVal codEmpresas As Integer)
            Me.CarregaRegrasICMSNCMAsync(codEmpresas, Nothing)
        End Sub
        
        ''' <summary>
        ''' Returns immediately; userState travels back in CarregaRegrasICMSNCMCompletedEventArgs.
        ''' </summary>
        Public Overloads Sub CarregaRegrasICMSNCMAsync(ByVal codEmpresas As Integer, ByVal userState As Object)
            If (Me.CarregaRegrasICMSNCMOperationCompleted Is Nothing) Then
                Me.CarregaRegrasICMSNCMOperationCompleted = AddressOf Me.OnCarregaRegrasICMSNCMOperationCompleted
            End If
            ' Same argument layout as the blocking form.
            Me.InvokeAsync("CarregaRegrasICMSNCM", New Object() {codEmpresas}, Me.CarregaRegrasICMSNCMOperationCompleted, userState)
        End Sub
        
        Private Sub OnCarregaRegrasICMSNCMOperationCompleted(ByVal arg As Object)
            ' Without an attached handler, nothing is raised.
            If (Not (Me.CarregaRegrasICMSNCMCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent CarregaRegrasICMSNCMCompleted(Me, New CarregaRegrasICMSNCMCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' This operation has no SoapHeader attribute, so the AuthenticationValue header is not
        ''' sent with it.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/VerificaConexao", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function VerificaConexao() As Boolean
            ' New Object(-1) {} creates an array whose upper bound is -1, which is an empty
            ' argument list matching the parameterless method.
            Dim results() As Object = Me.Invoke("VerificaConexao", New Object(-1) {})
            ' CType turns a missing value into False, so an empty reply reads as a negative answer
            ' rather than raising a cast error. Transport failures still throw from Invoke.
            Return CType(results(0),Boolean)
        End Function
        
        ''' <summary>
        ''' Stateless shorthand for the asynchronous check.
        ''' </summary>
        Public Overloads Sub VerificaConexaoAsync()
            Me.VerificaConexaoAsync(Nothing)
        End Sub
        
        ''' <summary>
        ''' Starts the check without blocking; the Boolean arrives in VerificaConexaoCompleted.
        ''' </summary>
        Public Overloads Sub VerificaConexaoAsync(ByVal userState As Object)
            If (Me.VerificaConexaoOperationCompleted Is Nothing) Then
                Me.VerificaConexaoOperationCompleted = AddressOf Me.OnVerificaConexaoOperationCompleted
            End If
            ' Empty argument array, as in the blocking form.
            Me.InvokeAsync("VerificaConexao", New Object(-1) {}, Me.VerificaConexaoOperationCompleted, userState)
        End Sub
        
        Private Sub OnVerificaConexaoOperationCompleted(ByVal arg As Object)
            ' The completion is skipped when no handler is attached.
            If (Not (Me.VerificaConexaoCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent VerificaConexaoCompleted(Me, New VerificaConexaoCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Also sent without the AuthenticationValue header.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/VerificaDataHora", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function VerificaDataHora() As Date
            ' No arguments are sent; the server supplies the value.
            Dim results() As Object = Me.Invoke("VerificaDataHora", New Object(-1) {})
            ' Element zero is converted to Date with CType. No comparison with the local clock
            ' happens here.
            Return CType(results(0),Date)
        End Function
        
        Public Overloads Sub VerificaDataHoraAsync()
            Me.VerificaDataHoraAsync(Nothing)
        End Sub
        
        ''' <summary>
        ''' Non-blocking form; the value comes back in VerificaDataHoraCompleted together with
        ''' userState.
        ''' </summary>
        Public Overloads Sub VerificaDataHoraAsync(ByVal userState As Object)
            If (Me.VerificaDataHoraOperationCompleted Is Nothing) Then
                Me.VerificaDataHoraOperationCompleted = AddressOf Me.OnVerificaDataHoraOperationCompleted
            End If
            ' Empty argument list, matching the synchronous call.
            Me.InvokeAsync("VerificaDataHora", New Object(-1) {}, Me.VerificaDataHoraOperationCompleted, userState)
        End Sub
        
        Private Sub OnVerificaDataHoraOperationCompleted(ByVal arg As Object)
            ' Nothing is raised when no handler is attached.
            If (Not (Me.VerificaDataHoraCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent VerificaDataHoraCompleted(Me, New VerificaDataHoraCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Authenticated posting operation taking scalar fields, flags and three DataSets (dsItens,
        ''' dsFormasPagamento and dsItensLote), and returning a String. Several dates and times,
        ''' such as DataEmissao and HoraEmissao, are typed as String, so their text format is
        ''' decided entirely by the caller.
        ''' </summary>
        <System.Web.Services.Protocols.SoapHeaderAttribute("AuthenticationValue"),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GravaCupomNFCe", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GravaCupomNFCe(ByVal CodEmpresas As Integer, ByVal CodClientes As Integer, ByVal DescricaoCliente As String, ByVal CNPJCPFCliente As String, ByVal DataEmissao As String, ByVal HoraEmissao As String, ByVal NumeroNota As String, ByVal Serie As String, ByVal CodNaturezaOperacao As Integer, ByVal DataSaida As String, ByVal HoraSaida As String, ByVal Especie As String, ByVal CodFuncionarios As Integer, ByVal DescontoValor As Decimal, ByVal AcrescimoValor As Decimal, ByVal MensagemNota As String, ByVal CodTerminal As Integer, ByVal CodPreVenda As String, ByVal dsItens As System.Data.DataSet, ByVal dsFormasPagamento As System.Data.DataSet, ByVal Origem As String, ByVal DataHoraVenda As String, ByVal DataHoraFaturamento As String, ByVal DataHoraEntrega As String, ByVal GerarNFCe As Boolean, ByVal NFeID As String, ByVal NFeProtocoloEnvio As String, ByVal NFeProtocoloCancelamento As String, ByVal NFeLote As String, ByVal NFeContingencia As String, ByVal NFeTipoAmbiente As String, ByVal NFeDataRecebimento As String, ByVal NFeXMLDistribuicao As String, ByVal dsItensLote As System.Data.DataSet, ByVal SincronizaCupom As Boolean, ByVal NaoBloquearVendaTitulosAtrasados As Boolean, ByVal ValorFrete As Decimal, ByVal Transportador As String, ByVal ValidaPrecoMinimo As Boolean, ByVal VendaInterestadualRetiradaPresencial As Boolean, ByVal IDValePresente As String, ByVal OrigemNotaMobile As Boolean, ByVal CodECF As Integer, ByVal CCF As Integer, ByVal enviaEmail As Boolean, ByVal EmailEnviado As Integer, ByVal codCondicoes As Integer, ByVal NaoEnviaCpfCnpjSefaz As Boolean, ByVal codNumericoChaveAcesso As Integer, ByVal validarQuantidadeItensRegraPromocoes As Integer, ByVal CodFuncionarioAuxiliar As Integer, ByVal RetornarApenasNumeroNota As Boolean, ByVal CodEmpresasTransferencia As Integer, ByVal testaVendaTEF As Boolean) As String
            ' The array must list every parameter in declaration order. Adding, removing or
            ' reordering one means changing this signature, this array and both asynchronous
            ' overloads together, because Invoke matches slots by position.
            Dim results() As Object = Me.Invoke("GravaCupomNFCe", New Object() {CodEmpresas, CodClientes, DescricaoCliente, CNPJCPFCliente, DataEmissao, HoraEmissao, NumeroNota, Serie, CodNaturezaOperacao, DataSaida, HoraSaida, Especie, CodFuncionarios, DescontoValor, AcrescimoValor, MensagemNota, CodTerminal, CodPreVenda, dsItens, dsFormasPagamento, Origem, DataHoraVenda, DataHoraFaturamento, DataHoraEntrega, GerarNFCe, NFeID, NFeProtocoloEnvio, NFeProtocoloCancelamento, NFeLote, NFeContingencia, NFeTipoAmbiente, NFeDataRecebimento, NFeXMLDistribuicao, dsItensLote, SincronizaCupom, NaoBloquearVendaTitulosAtrasados, ValorFrete, Transportador, ValidaPrecoMinimo, VendaInterestadualRetiradaPresencial, IDValePresente, OrigemNotaMobile, CodECF, CCF, enviaEmail, EmailEnviado, codCondicoes, NaoEnviaCpfCnpjSefaz, codNumericoChaveAcesso, validarQuantidadeItensRegraPromocoes, CodFuncionarioAuxiliar, RetornarApenasNumeroNota, CodEmpresasTransferencia, testaVendaTEF})
            ' The reply is a single String and is not parsed here.
            Return CType(results(0),String)
        End Function
        
        ''' <summary>
        ''' Same parameter list with userState fixed to Nothing.
        ''' </summary>
        Public Overloads Sub GravaCupomNFCeAsync(ByVal CodEmpresas As Integer, ByVal CodClientes As Integer, ByVal DescricaoCliente As String, ByVal CNPJCPFCliente As String, ByVal DataEmissao As String, ByVal HoraEmissao As String, ByVal NumeroNota As String, ByVal Serie As String, ByVal CodNaturezaOperacao As Integer, ByVal DataSaida As String, ByVal HoraSaida As String, ByVal Especie As String, ByVal CodFuncionarios As Integer, ByVal DescontoValor As Decimal, ByVal AcrescimoValor As Decimal, ByVal MensagemNota As String, ByVal CodTerminal As Integer, ByVal CodPreVenda As String, ByVal dsItens As System.Data.DataSet, ByVal dsFormasPagamento As System.Data.DataSet, ByVal Origem As String, ByVal DataHoraVenda As String, ByVal DataHoraFaturamento As String, ByVal DataHoraEntrega As String, ByVal GerarNFCe As Boolean, ByVal NFeID As String, ByVal NFeProtocoloEnvio As String, ByVal NFeProtocoloCancelamento As String, ByVal NFeLote As String, ByVal NFeContingencia As String, ByVal NFeTipoAmbiente As String, ByVal NFeDataRecebimento As String, ByVal NFeXMLDistribuicao As String, ByVal dsItensLote As System.Data.DataSet, ByVal SincronizaCupom As Boolean, ByVal NaoBloquearVendaTitulosAtrasados As Boolean, ByVal ValorFrete As Decimal, ByVal Transportador As String, ByVal ValidaPrecoMinimo As Boolean, ByVal VendaInterestadualRetiradaPresencial As Boolean, ByVal IDValePresente As String, ByVal OrigemNotaMobile As Boolean, ByVal CodECF As Integer, ByVal CCF As Integer, ByVal enviaEmail As Boolean, ByVal EmailEnviado As Integer, ByVal codCondicoes As Integer, ByVal NaoEnviaCpfCnpjSefaz As Boolean, ByVal codNumericoChaveAcesso As Integer, ByVal validarQuantidadeItensRegraPromocoes As Integer, ByVal CodFuncionarioAuxiliar As Integer, ByVal RetornarApenasNumeroNota As Boolean, ByVal CodEmpresasTransferencia As Integer, ByVal testaVendaTEF As Boolean)
            ' The forwarded list must stay in step with the full overload. Swapping two parameters
            ' of the same type, such as two Integers or two Strings, would still compile but send
            ' values into the wrong fields.
            Me.GravaCupomNFCeAsync(CodEmpresas, CodClientes, DescricaoCliente, CNPJCPFCliente, DataEmissao, HoraEmissao, NumeroNota, Serie, CodNaturezaOperacao, DataSaida, HoraSaida, Especie, CodFuncionarios, DescontoValor, AcrescimoValor, MensagemNota, CodTerminal, CodPreVenda, dsItens, dsFormasPagamento, Origem, DataHoraVenda, DataHoraFaturamento, DataHoraEntrega, GerarNFCe, NFeID, NFeProtocoloEnvio, NFeProtocoloCancelamento, NFeLote, NFeContingencia, NFeTipoAmbiente, NFeDataRecebimento, NFeXMLDistribuicao, dsItensLote, SincronizaCupom, NaoBloquearVendaTitulosAtrasados, ValorFrete, Transportador, ValidaPrecoMinimo, VendaInterestadualRetiradaPresencial, IDValePresente, OrigemNotaMobile, CodECF, CCF, enviaEmail, EmailEnviado, codCondicoes, NaoEnviaCpfCnpjSefaz, codNumericoChaveAcesso, validarQuantidadeItensRegraPromocoes, CodFuncionarioAuxiliar, RetornarApenasNumeroNota, CodEmpresasTransferencia, testaVendaTEF, Nothing)
        End Sub
        
        ''' <summary>
        ''' Full asynchronous form; the String result later arrives through GravaCupomNFCeCompleted
        ''' along with userState.
        ''' </summary>
        Public Overloads Sub GravaCupomNFCeAsync(ByVal CodEmpresas As Integer, ByVal CodClientes As Integer, ByVal DescricaoCliente As String, ByVal CNPJCPFCliente As String, ByVal DataEmissao As String, ByVal HoraEmissao As String, ByVal NumeroNota As String, ByVal Serie As String, ByVal CodNaturezaOperacao As Integer, ByVal DataSaida As String, ByVal HoraSaida As String, ByVal Especie As String, ByVal CodFuncionarios As Integer, ByVal DescontoValor As Decimal, ByVal AcrescimoValor As Decimal, ByVal MensagemNota As String, ByVal CodTerminal As Integer, ByVal CodPreVenda As String, ByVal dsItens As System.Data.DataSet, ByVal dsFormasPagamento As System.Data.DataSet, ByVal Origem As String, ByVal DataHoraVenda As String, ByVal DataHoraFaturamento As String, ByVal DataHoraEntrega As String, ByVal GerarNFCe As Boolean, ByVal NFeID As String, ByVal NFeProtocoloEnvio As String, ByVal NFeProtocoloCancelamento As String, ByVal NFeLote As String, ByVal NFeContingencia As String, ByVal NFeTipoAmbiente As String, ByVal NFeDataRecebimento As String, ByVal NFeXMLDistribuicao As String, ByVal dsItensLote As System.Data.DataSet, ByVal SincronizaCupom As Boolean, ByVal NaoBloquearVendaTitulosAtrasados As Boolean, ByVal ValorFrete As Decimal, ByVal Transportador As String, ByVal ValidaPrecoMinimo As Boolean, ByVal VendaInterestadualRetiradaPresencial As Boolean, ByVal IDValePresente As String, ByVal OrigemNotaMobile As Boolean, ByVal CodECF As Integer, ByVal CCF As Integer, ByVal enviaEmail As Boolean, ByVal EmailEnviado As Integer, ByVal codCondicoes As Integer, ByVal NaoEnviaCpfCnpjSefaz As Boolean, ByVal codNumericoChaveAcesso As Integer, ByVal validarQuantidadeItensRegraPromocoes As Integer, ByVal CodFuncionarioAuxiliar As Integer, ByVal RetornarApenasNumeroNota As Boolean, ByVal CodEmpresasTransferencia As Integer, ByVal testaVendaTEF As Boolean, ByVal userState As Object)
            ' The delegate is created on first use and then reused for every posting on this
            ' instance.
            If (Me.GravaCupomNFCeOperationCompleted Is Nothing) Then
                Me.GravaCupomNFCeOperationCompleted = AddressOf Me.OnGravaCupomNFCeOperationCompleted
            End If
            ' This array has to mirror the blocking call's array slot for slot, since both forms
            ' target the same remote operation.
            Me.InvokeAsync("GravaCupomNFCe", New Object() {CodEmpresas, CodClientes, DescricaoCliente, CNPJCPFCliente, DataEmissao, HoraEmissao, NumeroNota, Serie, CodNaturezaOperacao, DataSaida, HoraSaida, Especie, CodFuncionarios, DescontoValor, AcrescimoValor, MensagemNota, CodTerminal, CodPreVenda, dsItens, dsFormasPagamento, Origem, DataHoraVenda, DataHoraFaturamento, DataHoraEntrega, GerarNFCe, NFeID, NFeProtocoloEnvio, NFeProtocoloCancelamento, NFeLote, NFeContingencia, NFeTipoAmbiente, NFeDataRecebimento, NFeXMLDistribuicao, dsItensLote, SincronizaCupom, NaoBloquearVendaTitulosAtrasados, ValorFrete, Transportador, ValidaPrecoMinimo, VendaInterestadualRetiradaPresencial, IDValePresente, OrigemNotaMobile, CodECF, CCF, enviaEmail, EmailEnviado, codCondicoes, NaoEnviaCpfCnpjSefaz, codNumericoChaveAcesso, validarQuantidadeItensRegraPromocoes, CodFuncionarioAuxiliar, RetornarApenasNumeroNota, CodEmpresasTransferencia, testaVendaTEF}, Me.GravaCupomNFCeOperationCompleted, userState)
        End Sub
        
        Private Sub OnGravaCupomNFCeOperationCompleted(ByVal arg As Object)
            ' With no handler attached, the result of the posting is discarded.
            If (Not (Me.GravaCupomNFCeCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Error and Cancelled are handed to the handler, which decides how to treat a
                ' failed posting.
                RaiseEvent GravaCupomNFCeCompleted(Me, New GravaCupomNFCeCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Authenticated call taking a company code and a terminal code.
        ''' </summary>
        <System.Web.Services.Protocols.SoapHeaderAttribute("AuthenticationValue"),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/RetornaNFCePendentes", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function RetornaNFCePendentes(ByVal CodEmpresas As Integer, ByVal CodTerminal As Integer) As System.Data.DataSet
            ' CodEmpresas comes before CodTerminal, positional as in the signature.
            Dim results() As Object = Me.Invoke("RetornaNFCePendentes", New Object() {CodEmpresas, CodTerminal})
            ' The cast yields Nothing when the reply contains no DataSet.
            Return CType(results(0),System.Data.DataSet)
        End Function
        
        ''' <summary>
        ''' Shorthand that starts RetornaNFCePendentes without blocking and without user state.
        ''' </summary>
        Public Overloads Sub RetornaNFCePendentesAsync(ByVal CodEmpresas As Integer, ByVal CodTerminal As Integer)
            ' Forwards to the overload that takes userState, passing Nothing.
            Me.RetornaNFCePendentesAsync(CodEmpresas, CodTerminal, Nothing)
        End Sub
        
    End Class
    
End Namespace
