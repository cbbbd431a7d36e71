Imports System.Reflection
Imports System.Text.RegularExpressions
Imports AtualizacaoDataBase

''' <summary>
''' The PDV's database jobs (formStart: CriarDataBasePDV when the database is missing, AtualizarPDV
''' otherwise) against the SQL Server stand-in, called as formStart calls them (on master to create).
''' </summary>
Public Class RealizaAtualizacaoPDVTests
    Implements IClassFixture(Of SqlServerStub)

    ''' <summary>
    ''' The stub server is shared across the class. Each test creates its own database on it with
    ''' NovoNome.
    ''' </summary>
    Private ReadOnly Servidor As SqlServerStub

    Public Sub New(Servidor As SqlServerStub)
        Me.Servidor = Servidor
    End Sub

    ''' <summary>
    ''' The name is "PDV" plus 8 hex characters of a new GUID, so databases from different tests do
    ''' not collide.
    ''' </summary>
    Private Shared Function NovoNome() As String
        Return "PDV" & Guid.NewGuid().ToString("N").Substring(0, 8)
    End Function

    ''' <summary>
    ''' The scripts of a Friend script class of the library, as it hands them to the server.
    ''' </summary>
    Private Shared Function Scripts(NomeClasse As String, Metodo As String) As List(Of Entidades.QuerySQL)
        ' Passing True throws when the class is missing. CreateInstance with nonPublic True
        ' reaches a constructor that is not public.
        Dim Tipo As Type = GetType(RealizaAtualizacao).Assembly.GetType(NomeClasse, True)
        Dim Instancia = Activator.CreateInstance(Tipo, True)
        ' The method is invoked with no arguments, and the result is cast to the script list the
        ' library runs.
        Return CType(Tipo.GetMethod(Metodo, BindingFlags.Public Or BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(Instancia, Nothing), List(Of Entidades.QuerySQL))
    End Function

    Private Function Consulta(BaseDados As String, Sql As String) As DataTable
        Using Conexao As New SqlConnection(Servidor.StrSQL(BaseDados))
            Conexao.Open()
            Dim Tabela As New DataTable
            Using Adaptador As New SqlDataAdapter(Sql, Conexao)
                Adaptador.Fill(Tabela)
            End Using
            Return Tabela
        End Using
    End Function

    Private Sub Executa(BaseDados As String, Sql As String)
        Using Conexao As New SqlConnection(Servidor.StrSQL(BaseDados))
            Conexao.Open()
            Using Comando As New SqlCommand(Sql, Conexao)
                Comando.ExecuteNonQuery()
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' Reads the number of the last update script recorded in settings row 1.
    ''' </summary>
    Private Function NumeroAtualizacao(BaseDados As String) As Integer
        Return CInt(Consulta(BaseDados, "SELECT CodigoAtualizacaoDB FROM TAB_ConfiguradorGeral WHERE Cod = 1").Rows(0)(0))
    End Function

    Private Function Esquema(BaseDados As String) As List(Of String)
        ' Each column becomes "TABLE.COLUMN.TYPE" in upper case and the list is sorted, so two
        ' snapshots compare equal regardless of the order the server returns them in.
        Return Consulta(BaseDados, "SELECT TABLE_NAME, COLUMN_NAME, DATA_TYPE FROM INFORMATION_SCHEMA.COLUMNS").Rows.Cast(Of DataRow)().
            Select(Function(r) String.Join(".", r(0), r(1), r(2)).ToUpperInvariant()).OrderBy(Function(s) s).ToList()
    End Function

    Private Function CriaBanco() As String
        Dim Nome As String = NovoNome()
        ' The base is created through master, as formStart does. Any error text fails the test.
        Dim Retorno As String = New RealizaAtualizacao().CriarDataBasePDV(Servidor.StrSQL("master"), Nome)
        Assert.True(Retorno = String.Empty, Retorno)
        Return Nome
    End Function

    <Fact>
    Public Sub CriarDataBasePDV_CriaAsTabelasERegistraOUltimoScript()
        Dim Nome As String = CriaBanco()

        Dim Atualizacoes = Scripts("AtualizacaoDataBase.Scripts_PDV.SQLsTabelas", "CarregaQuerySQL")
        ' A new base must already record the last update script, so a later AtualizarPDV has
        ' nothing left to run.
        Assert.Equal(Atualizacoes.Last().Cod, NumeroAtualizacao(Nome))

        Dim Criadas As New List(Of String)
        For Each Script In Scripts("AtualizacaoDataBase.Scripts_PDV.SQLsNewDataBase", "CarregaSQLNewDataBase").Concat(Atualizacoes)
            ' Captures the table name after CREATE TABLE, with or without a [dbo]. prefix and
            ' brackets: "CREATE TABLE [dbo].[TAB_X] (" gives "TAB_X".
            For Each Achado As Match In Regex.Matches(Script.Query, "CREATE\s+TABLE\s+(?:\[?dbo\]?\.)?\[?(\w+)", RegexOptions.IgnoreCase)
                Criadas.Add(Achado.Groups(1).Value.ToUpperInvariant())
            Next
        Next

        Dim Existentes = Consulta(Nome, "SELECT name FROM sys.tables").Rows.Cast(Of DataRow)().Select(Function(r) CStr(r(0)).ToUpperInvariant()).ToList()
        ' Without this check, a regex that matched nothing would let the Except below pass
        ' trivially.
        Assert.NotEmpty(Criadas)
        ' Every table named by any script, counted once, must exist in the new base.
        Assert.Empty(Criadas.Distinct().Except(Existentes))

        ' The first and the last update scripts add these columns.
        Dim Colunas = Esquema(Nome)
        Assert.Contains("TAB_NATUREZAOPERACAO.CODBANCOS.INT", Colunas)
        Assert.Contains(Colunas, Function(c) c.StartsWith("TAB_PREVENDATITULOS.TEFCONFIRMADO."))
    End Sub

    <Fact>
    Public Sub AtualizarPDV_NumaBaseAtualizadaNaoMudaNada()
        Dim Nome As String = CriaBanco()
        Dim Antes = Esquema(Nome)
        Dim NumeroAntes = NumeroAtualizacao(Nome)

        Dim Retorno As String = New RealizaAtualizacao().AtualizarPDV(Servidor.StrSQL(Nome))
        Assert.True(Retorno = String.Empty, Retorno)

        ' Both the recorded number and the full column list must be unchanged after an update run
        ' on a current base.
        Assert.Equal(NumeroAntes, NumeroAtualizacao(Nome))
        Assert.Equal(Antes, Esquema(Nome))
    End Sub

    <Fact>
    Public Sub AtualizarPDV_ParaNoScriptQueFalhaEGuardaOUltimoQueRodou()
        Dim Nome As String = CriaBanco()
        ' Back to before the first script, whose column already exists: it fails again.
        Executa(Nome, "Update TAB_ConfiguradorGeral Set CodigoAtualizacaoDB = 0")

        Dim Retorno As String = New RealizaAtualizacao().AtualizarPDV(Servidor.StrSQL(Nome))

        ' The error names script 1, the first one rerun, with the server's message after the dash.
        Assert.StartsWith("Erro: SQL: 1 - ", Retorno)
        ' The recorded number is not advanced past a failing script, so the next run tries it
        ' again.
        Assert.Equal(0, NumeroAtualizacao(Nome))
    End Sub

    <Fact>
    Public Sub AtualizarPDV_LevaOClienteDaRegraDeICMSParaTAB_RegrasICMSClientes()
        Dim Nome As String = CriaBanco()
        Dim Atualizacoes = Scripts("AtualizacaoDataBase.Scripts_PDV.SQLsTabelas", "CarregaQuerySQL")
        ' Finds the update step that drops CodClientes from TAB_RegrasICMS.
        Dim Passo = Atualizacoes.First(Function(q) q.Query.Contains("DROP COLUMN CodClientes"))
        ' Back to before the step that drops TAB_RegrasICMS.CodClientes, with a rule of client 7.
        For Each Script In Atualizacoes.Where(Function(q) q.Cod > Passo.Cod)
            For Each Achado As Match In Regex.Matches(Script.Query, "CREATE\s+TABLE\s+(?:\[?dbo\]?\.)?\[?(\w+)", RegexOptions.IgnoreCase)
                Executa(Nome, "DROP TABLE " & Achado.Groups(1).Value)
            Next
        Next
        ' The old column and a rule for customer 7 are restored, and the counter is set to one
        ' below the step, so AtualizarPDV runs from that step onwards.
        Executa(Nome, "ALTER TABLE TAB_RegrasICMS ADD CodClientes int; INSERT INTO TAB_RegrasICMS (Cod, CodClientes, PrecoAbaixoPauta) VALUES (3, 7, 0); " &
                      "Update TAB_ConfiguradorGeral Set CodigoAtualizacaoDB = " & (Passo.Cod - 1))

        Dim Retorno As String = New RealizaAtualizacao().AtualizarPDV(Servidor.StrSQL(Nome))
        Assert.True(Retorno = String.Empty, Retorno)

        ' Exactly one row must exist for rule 3, and it must carry customer 7.
        Assert.Equal({7}, Consulta(Nome, "SELECT CodClientes FROM TAB_RegrasICMSClientes WHERE CodRegrasICMS = 3").Rows.Cast(Of DataRow)().Select(Function(r) CInt(r(0))))
    End Sub

    <Fact>
    Public Sub CriarDataBasePDV_DeUmaBaseQueJaExisteDevolveOErroDoServidor()
        Dim Nome As String = CriaBanco()
        Dim NumeroAntes = NumeroAtualizacao(Nome)

        Dim Retorno As String = New RealizaAtualizacao().CriarDataBasePDV(Servidor.StrSQL("master"), Nome)

        Assert.StartsWith("Erro: ", Retorno)
        ' The failed create leaves the existing base and its recorded number as they were.
        Assert.Equal(NumeroAntes, NumeroAtualizacao(Nome))
    End Sub

    <Fact>
    Public Sub ModuloMenuAtivo_SemPlanoContratadoNenhumModuloEstaAtivo()
        Dim Nome As String = CriaBanco()
        Dim Atualizacao As New RealizaAtualizacao()
        ' AtualizarPDV runs first on the same instance, and the two checks below read the state
        ' that run left on it.
        Assert.Equal(String.Empty, Atualizacao.AtualizarPDV(Servidor.StrSQL(Nome)))

        Assert.False(Atualizacao.ModuloMenuAtivo(Enumerados.ModuloMenuEnum.ModuloMenu.F_NFE_MODELO_65))
        ' With no plan recorded, the contracted-plan list is empty, and the module check above is
        ' false.
        Assert.Empty(Atualizacao.CodigoPlanoContratado)
    End Sub

    <Fact>
    Public Sub CriarDataBasePDV_SemNomeNaoCriaNada()
        Dim Retorno As String = New RealizaAtualizacao().CriarDataBasePDV(Servidor.StrSQL("master"), "")

        ' An empty name gives this message, before any database is touched.
        Assert.StartsWith("Erro: Nome do banco a ser criado não foi informado", Retorno)
    End Sub

End Class
