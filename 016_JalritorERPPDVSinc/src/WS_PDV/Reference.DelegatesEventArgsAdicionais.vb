' Completion delegates and event-args classes of WS_PDV operations that the client declares
' events for but whose types the generated files lack; same shape as Reference.Delegates.vb/Reference.EventArgs.vb.
Namespace WS_PDV

    ''' <summary>
    ''' Each delegate here takes the sender and the CompletedEventArgs class of the same operation
    ''' name, so a handler attached to that operation's Completed event reads the call's outcome
    ''' from e.
    ''' </summary>
    Public Delegate Sub AtualizaCupomPDVCompletedEventHandler(ByVal sender As Object, ByVal e As AtualizaCupomPDVCompletedEventArgs)
    Public Delegate Sub CancelaCupomCompletedEventHandler(ByVal sender As Object, ByVal e As CancelaCupomCompletedEventArgs)
    Public Delegate Sub CancelaPreVendaCompletedEventHandler(ByVal sender As Object, ByVal e As CancelaPreVendaCompletedEventArgs)
    Public Delegate Sub CarregaBancosCompletedEventHandler(ByVal sender As Object, ByVal e As CarregaBancosCompletedEventArgs)
    Public Delegate Sub CarregaBandeirasCartaoCompletedEventHandler(ByVal sender As Object, ByVal e As CarregaBandeirasCartaoCompletedEventArgs)
    Public Delegate Sub CarregaCentrosCustoCompletedEventHandler(ByVal sender As Object, ByVal e As CarregaCentrosCustoCompletedEventArgs)
    Public Delegate Sub CarregaCidadesCompletedEventHandler(ByVal sender As Object, ByVal e As CarregaCidadesCompletedEventArgs)
    Public Delegate Sub CarregaClientesCompletedEventHandler(ByVal sender As Object, ByVal e As CarregaClientesCompletedEventArgs)
    Public Delegate Sub CarregaClientesCentrosCustoCompletedEventHandler(ByVal sender As Object, ByVal e As CarregaClientesCentrosCustoCompletedEventArgs)
    Public Delegate Sub CarregaCodigoBarraCompletedEventHandler(ByVal sender As Object, ByVal e As CarregaCodigoBarraCompletedEventArgs)
    Public Delegate Sub CarregaEstoqueCompletedEventHandler(ByVal sender As Object, ByVal e As CarregaEstoqueCompletedEventArgs)
    Public Delegate Sub CarregaFuncionariosCompletedEventHandler(ByVal sender As Object, ByVal e As CarregaFuncionariosCompletedEventArgs)
    ''' <summary>
    ''' Only the event-args classes shown below are defined here; the delegates above them refer to
    ''' event-args types by name and need those types to compile.
    ''' </summary>
    Public Delegate Sub CarregaICMUFCompletedEventHandler(ByVal sender As Object, ByVal e As CarregaICMUFCompletedEventArgs)
    Public Delegate Sub CarregaNaturezasCompletedEventHandler(ByVal sender As Object, ByVal e As CarregaNaturezasCompletedEventArgs)
    Public Delegate Sub CarregaPrecosCompletedEventHandler(ByVal sender As Object, ByVal e As CarregaPrecosCompletedEventArgs)
    Public Delegate Sub CarregaProdutosCompletedEventHandler(ByVal sender As Object, ByVal e As CarregaProdutosCompletedEventArgs)
    Public Delegate Sub CarregaProdutosGradeTiposCompletedEventHandler(ByVal sender As Object, ByVal e As CarregaProdutosGradeTiposCompletedEventArgs)
    Public Delegate Sub CarregaRegrasPromocoesCompletedEventHandler(ByVal sender As Object, ByVal e As CarregaRegrasPromocoesCompletedEventArgs)
    Public Delegate Sub CarregaUsuariosCompletedEventHandler(ByVal sender As Object, ByVal e As CarregaUsuariosCompletedEventArgs)
    Public Delegate Sub ConsultaSQLDatasetCompletedEventHandler(ByVal sender As Object, ByVal e As ConsultaSQLDatasetCompletedEventArgs)
    Public Delegate Sub DadosClienteCompletedEventHandler(ByVal sender As Object, ByVal e As DadosClienteCompletedEventArgs)
    Public Delegate Sub ExcluiBancosCaixaCompletedEventHandler(ByVal sender As Object, ByVal e As ExcluiBancosCaixaCompletedEventArgs)

    ''' <summary>
    ''' Carries the outcome of an asynchronous ExcluiPreVendaAutomatica call: the returned values in
    ''' results, plus the error, cancel flag and user state kept by AsyncCompletedEventArgs.
    ''' </summary>
    Public Class ExcluiPreVendaAutomaticaCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        ''' <summary>
        ''' The returned values as objects, in call order; only element 0 is read, so a Nothing or
        ''' empty array makes Result throw.
        ''' </summary>
        Private results() As Object
        ''' <summary>
        ''' Friend, so only code in this assembly creates it; the three last arguments go to the
        ''' base class and come back as Error, Cancelled and UserState.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        Public ReadOnly Property Result() As String
            Get
                ' Throws InvalidOperationException when the call was cancelled and
                ' TargetInvocationException wrapping Error when it failed, so a handler must check
                ' e.Error and e.Cancelled, or catch, before reading Result.
                Me.RaiseExceptionIfNecessary
                ' CType accepts Nothing and a String; any other type in element 0 throws
                ' InvalidCastException.
                Return CType(Me.results(0), String)
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Same shape as the class above, for RetornaRegrasPromocoes, whose single return value is a
    ''' DataSet.
    ''' </summary>
    Public Class RetornaRegrasPromocoesCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        Private results() As Object
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        Public ReadOnly Property Result() As System.Data.DataSet
            Get
                Me.RaiseExceptionIfNecessary
                ' A Nothing element comes back as Nothing, so callers must test for it before
                ' reading tables.
                Return CType(Me.results(0), System.Data.DataSet)
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Same shape again, for VerificaAtualizacoes, whose return value is a String.
    ''' </summary>
    Public Class VerificaAtualizacoesCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        Private results() As Object
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        Public ReadOnly Property Result() As String
            Get
                ' The same guard as above: a failed or cancelled call never yields a Result.
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0), String)
            End Get
        End Property
    End Class

End Namespace
