Imports AtualizacaoDataBase
Imports Jalritor.ERP.PDV

''' <summary>
''' The local database (Configuracao.Rede = 1) as formStart.AbreTerminal and the till and pre-sale
''' code use it through MOD_DB, against the SQL Server stand-in.
''' </summary>
Public Class InicioBancoLocalTests
    Implements IClassFixture(Of SqlServerStub)

    ''' <summary>
    ''' One database server serves the whole class, but each test builds its own database under a
    ''' fresh name, so rows written by one test never reach another.
    ''' </summary>
    Private ReadOnly Servidor As SqlServerStub

    Public Sub New(Servidor As SqlServerStub)
        Me.Servidor = Servidor
    End Sub

    ''' <summary>
    ''' Creates a new PDV database over the master connection and returns a MOD_DB pointed at it.
    ''' The name is "PDV" plus the first 8 hex digits of a new GUID, e.g. PDV3f9a12bc, and an empty
    ''' return from CriarDataBasePDV means it succeeded.
    ''' </summary>
    Private Function BancoCriado() As MOD_DB
        Dim Nome As String = "PDV" & Guid.NewGuid().ToString("N").Substring(0, 8)
        Dim Db As New MOD_DB With {.StrSql = Servidor.StrSQL("master")}
        ' The database is created over the master connection because the new one does not exist
        ' yet. StrSql is switched to it only afterwards.
        Assert.Equal(String.Empty, New RealizaAtualizacao().CriarDataBasePDV(Db.StrSql, Nome))
        Db.StrSql = Servidor.StrSQL(Nome)
        Return Db
    End Function

    <Fact>
    Public Sub AbreTerminal_CriaOBancoQueFaltaEDepoisAtualizaEMarcaAManutencao()
        Dim Nome As String = "PDV" & Guid.NewGuid().ToString("N").Substring(0, 8)
        Dim Db As New MOD_DB With {.StrSql = Servidor.StrSQL("master")}
        Dim ExisteSql As String = "SELECT name FROM sys.databases Where name = '" & Nome & "'"

        ' PegaCampo gives "" when the query finds no row, so this proves the name was free before
        ' creation.
        Assert.Equal("", Db.PegaCampo("", "Name", 0, "", ExisteSql, "Cod"))
        Assert.Equal(String.Empty, New RealizaAtualizacao().CriarDataBasePDV(Db.StrSql, Nome))
        Assert.Equal(Nome, Db.PegaCampo("", "Name", 0, "", ExisteSql, "Cod"))

        Db.StrSql = Servidor.StrSQL(Nome)
        Assert.Equal(String.Empty, New RealizaAtualizacao().AtualizarPDV(Db.StrSql))
        Dim DataIndiceSql As String = "Select TOP 1 isnull(DataIndice,'') as DataIndice From TAB_ConfiguradorGeral"
        ' Just after AtualizarPDV, DataIndice plus three days must not be later than now, so the
        ' new database is seen as due. isnull turns a null into '', which SQL Server reads as
        ' 1900-01-01.
        Assert.True(DateTime.Compare(CDate(Db.PegaCampo("", "DataIndice", 0, "", DataIndiceSql, "Cod")).AddDays(3), Now) <= 0)

        ' Style 103 is dd/mm/yyyy, which matches the Format pattern, so today's date is stored
        ' unchanged.
        Assert.Equal("", Db.ExecutaSQLDBLocal("Update TAB_ConfiguradorGeral set DataIndice = convert(datetime,'" & Format(Now, "dd/MM/yyyy") & "',103)"))
        Assert.Equal(Today, CDate(Db.PegaCampo("", "DataIndice", 0, "", DataIndiceSql, "Cod")).Date)
    End Sub

    <Fact>
    Public Sub GravaDados_InsereComONovoCodigoEAtualizaPeloCodigo()
        Dim Db = BancoCriado()
        Dim Campos As New ArrayList From {"Login", "Senha", "Ativo"}

        ' With the update flag False and code 0, GravaDados inserts. NovoCodigo then giving 3
        ' shows these two rows got codes 1 and 2. Both 1 and "True" are accepted for Ativo, and
        ' the quote in O'Neil is stored as is.
        Assert.Equal("", Db.GravaDados("TAB_Usuarios", False, 0, "", False, Campos, New ArrayList From {"caixa", "123", 1}, "Cod", False, False, "", Nothing))
        Assert.Equal("", Db.GravaDados("TAB_Usuarios", False, 0, "", False, Campos, New ArrayList From {"gerente", "O'Neil", "True"}, "Cod", False, False, "", Nothing))
        Assert.Equal(3, Db.NovoCodigo("TAB_Usuarios", "Cod", ""))
        Assert.Equal("O'Neil", Db.PegaCampo("TAB_Usuarios", "Senha", "2"))

        ' With the flag True and code 1, only the row whose Cod is 1 is updated, so row 2 keeps
        ' Ativo True.
        Assert.Equal("", Db.GravaDados("TAB_Usuarios", True, 1, "", False, New ArrayList From {"Ativo"}, New ArrayList From {0}, "Cod", False, False, "", Nothing))
        ' PegaCampo returns bit columns as the text "True" or "False".
        Assert.Equal("False", Db.PegaCampo("TAB_Usuarios", "Ativo", "1"))
        Assert.Equal("True", Db.PegaCampo("TAB_Usuarios", "Ativo", "2"))

        ' An unknown column gives an error text starting with "Erro:" instead of an exception.
        Assert.StartsWith("Erro: Campo ""Apelido"" inexistente", Db.GravaDados("TAB_Usuarios", False, 0, "", False, New ArrayList From {"Apelido"}, New ArrayList From {"x"}, "Cod", False, False, "", Nothing))
    End Sub

    ''' <summary>
    ''' MOD_Caixa.AbrirCaixaOffline: the header insert and its lancamento go as one batch that hands
    ''' back the new till's identity.
    ''' </summary>
    <Fact>
    Public Sub VariasEtapasSQL_LoteComIdentityDevolveOCodigoNovo()
        Dim Db = BancoCriado()
        Dim Variavel As String = "@CodFinanceiroBancosCaixaFechamento"
        Dim Campos As New ArrayList From {"CodEmpresas", "CodBancos", "DataAbertura", "HoraAbertura", "DataFechamento", "CodUsuariosCriacao", "DataCriacao", "Status", "IntegradoAbertura", "IntegradoFechamento"}
        ' The batch opens with the variable declaration so that each insert built with the
        ' identity flag can store its new Cod there, and the closing Select reads it.
        Dim Lote As New ArrayList From {Db.DeclareVariavelIdentity(Variavel)}

        For Each Empresa In {1, 2}
            Dim Insert = Db.GravaDados("TAB_FinanceiroBancosCaixaFechamento", False, 0, "", True, Campos,
                                       New ArrayList From {Empresa, 3, Format(Now, "dd/MM/yyyy"), "10:00", "NULL", 5, Format(Now, "dd/MM/yyyy"), 1, 0, 0}, "Cod", False, True, Variavel, Nothing)
            Assert.DoesNotContain("Erro", Insert)
            Lote.Add(Insert)
        Next
        Lote.Add("Select " & Variavel)

        ' The two inserts into an empty table get identities 1 and 2. The batch returns "2", the
        ' identity of the last insert.
        Assert.Equal("2", Db.VariasEtapasSQL(Lote, True))
        Assert.Equal("2", Db.PegaCampo("TAB_FinanceiroBancosCaixaFechamento", "CodEmpresas", "2"))
        ' Without that flag, success returns "" and a failing statement returns text starting with
        ' "Erro: ".
        Assert.Equal("", Db.VariasEtapasSQL(New String() {"Delete From TAB_FinanceiroBancosCaixaFechamento"}, False))
        Assert.StartsWith("Erro: ", Db.VariasEtapasSQL(New String() {"Delete From TAB_NaoExiste"}, False))
    End Sub

    <Fact>
    Public Sub UsarTabelas_ReservaParaOTerminalELiberarTabelasSolta()
        Dim Db = BancoCriado()
        ' Lists reservations as "terminal:table" sorted by table, e.g. "7:TAB_PreVenda".
        Dim EmUso = Function() Db.ConsultaSQLDataSet("SELECT CodTerminal, Tabela FROM TAB_TabelasEmUso ORDER BY Tabela").Tables(0).Rows.Cast(Of DataRow).Select(Function(r) r(0) & ":" & r(1)).ToList

        Db.UsarTabelas(New ArrayList From {"TAB_PreVenda", "TAB_PreVendaItens"}, 7, 300)
        Assert.Equal({"7:TAB_PreVenda", "7:TAB_PreVendaItens"}, EmUso())

        ' Another terminal waits for the reservation; after TempoEspera it counts as abandoned.
        Dim Inicio = Now
        ' Terminal 8 asks for a table held by 7 with a wait of 1. It blocks at least half a second
        ' before taking the table over, while 7 keeps TAB_PreVendaItens.
        Db.UsarTabelas(New ArrayList From {"TAB_PreVenda"}, 8, 1)
        Assert.True((Now - Inicio).TotalSeconds >= 0.5)
        Assert.Equal({"8:TAB_PreVenda", "7:TAB_PreVendaItens"}, EmUso())

        ' Only terminal 7's rows are removed; terminal 8's reservation stays.
        Db.LiberarTabelas(7)
        Assert.Equal({"8:TAB_PreVenda"}, EmUso())
    End Sub

End Class
