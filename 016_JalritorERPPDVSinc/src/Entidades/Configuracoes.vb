' Groups the synchronizer's settings as plain properties: directories, company and partner codes,
' API tokens and URLs, SQL connection data and a list of per-e-commerce settings. Only Diretorio,
' UrlSistema and UrlSistemaAuryn have custom accessors. When read, they add a missing trailing
' separator, so callers can append file names or API routes directly.
Namespace Entidades
    Public Class Configuracoes
        ''' <summary>
        ''' Three of the backing fields start as empty strings, so the getters' EndsWith checks have
        ''' a string to test. _CodEmpresasDJPDV has no initialiser and stays Nothing until it is
        ''' set.
        ''' </summary>
        Private _Diretorio As String = ""
        Private _CodEmpresasDJPDV As String
        Private _UrlSistema As String = ""
        Private _UrlSistemaAuryn As String = ""

        Public Property TipoSincronizador As Integer
        Public Property Diretorio As String
            Get
                ' The getter appends the backslash and writes it back to the field, so the change
                ' persists. For example, a stored C:\dados is returned, and kept, as C:\dados\.
                If Not _Diretorio.EndsWith("\") Then
                    _Diretorio &= "\"
                End If
                Return _Diretorio
            End Get
            Set(value As String)
                ' The setter stores the value unchanged; the backslash is added only on the next
                ' read.
                _Diretorio = value
            End Set
        End Property
        Public Property CodEmpresas As String
        Public Property CodFornecedores As String
        Public Property HorarioSalvar As String
        Public Property CodTabelaPrecos As String
        Public Property SiglaFornecedor As String
        Public Property DataUltimaGeracao As DateTime
        Public Property SeqArquivo As String
        Public Property CodEmpresasMatriz As String
        Public Property CodBancos As String
        Public Property CodNaturezasOperacaoAVista As String
        Public Property CodNaturezasOperacaoAPrazo As String
        Public Property CodCentrosCusto As String
        Public Property CodClientes As String
        ''' <summary>
        ''' This property exposes the field _CodEmpresasDJPDV under a singular name, with no extra
        ''' logic.
        ''' </summary>
        Public Property CodEmpresaDJPDV As String
            Get
                Return _CodEmpresasDJPDV
            End Get
            Set(value As String)
                _CodEmpresasDJPDV = value
            End Set
        End Property
        Public Property CodNaturezaOperacaoDJPDV As String
        Public Property CodTabelaPrecoDJPDV As String
        Public Property BancoCaixaVendasDJPDV As String
        Public Property TempoSincronizacaoDJPDV As String
        Public Property DiretorioLeituraDJPDV As String
        Public Property DiretorioGravacaoDJPDV As String
        Public Property CodBandeiraCartaoDJPDV As String
        Public Property CodStatusPreVenda As String
        Public Property CodUsuario As String
        Public Property CodControlePreVendaDJPDV As Integer
        Public Property TokenApi As String
        Public Property UrlSistema As String
            Get
                ' Same rule as Diretorio, but with a forward slash. The field is updated on read,
                ' so a value that was set ending in api comes back ending in api/.
                If Not _UrlSistema.EndsWith("/") Then
                    _UrlSistema &= "/"
                End If
                Return _UrlSistema
            End Get
            Set(value As String)
                _UrlSistema = value
            End Set
        End Property
        Public Property TokenApiAuryn As String
        Public Property UrlSistemaAuryn As String
            Get
                ' The second system URL follows the same trailing-slash rule, including the
                ' write-back to its field.
                If Not _UrlSistemaAuryn.EndsWith("/") Then
                    _UrlSistemaAuryn &= "/"
                End If
                Return _UrlSistemaAuryn
            End Get
            Set(value As String)
                _UrlSistemaAuryn = value
            End Set
        End Property

        Public Property ServidorSQL As String
        Public Property UserSQL As String
        Public Property SenhaSQL As String
        Public Property BancoSQL As String
        Public Property UrlWebServiceSQL As String
        Public Property UrlWebServiceEvraLixPDVSQL As String
        Public Property CodECommerces As String
        Public Property IntervaloMinutos As String
        Public Property ValorLimiteCredito As Decimal
        Public Property ConfiguracoesECommerce As List(Of ConfiguracaoECommerce)
        Public Property NaoEnviarPedidos As Boolean


    End Class
End Namespace
