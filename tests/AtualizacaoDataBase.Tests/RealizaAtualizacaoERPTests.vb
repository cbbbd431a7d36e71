Imports System.IO
Imports AtualizacaoDataBase

''' <summary>
''' The ERP's database job (Atualizar, which the web host's start calls) against the SQL Server
''' stand-in: the connection file names a database the server lacks.
''' </summary>
Public Class RealizaAtualizacaoERPTests
    Implements IClassFixture(Of SqlServerStub)

    ''' <summary>
    ''' The stub server is shared by every test in this class through the xUnit class fixture.
    ''' </summary>
    Private ReadOnly Servidor As SqlServerStub

    Public Sub New(Servidor As SqlServerStub)
        Me.Servidor = Servidor
    End Sub

    ''' <summary>
    ''' Opens a new connection to the "ERP" database for each call and returns the first column of
    ''' the first row.
    ''' </summary>
    Private Function Consulta(Sql As String) As Object
        Using Conexao As New SqlConnection(Servidor.StrSQL("ERP"))
            Conexao.Open()
            Using Comando As New SqlCommand(Sql, Conexao)
                Return Comando.ExecuteScalar()
            End Using
        End Using
    End Function

    <Fact>
    Public Sub Atualizar_CriaABaseComTabelasEDadosIniciaisEUmaSegundaVezNaoFazNada()
        ' A unique temporary folder keeps each test's connection file apart. RealizaAtualizacao
        ' reads the file from the folder given in DiretorioConn.
        Dim Pasta As String = Path.Combine(Path.GetTempPath(), "conn-" & Guid.NewGuid().ToString("N"))
        Dim Conn As New Jalritor.Util.Conn.Connection With {.DiretorioConn = Pasta, .Server = "127.0.0.1," & Servidor.Porta, .User = "sa", .Password = "x"}
        Conn.DataBase.Add(New Jalritor.Util.Conn.DataBase With {.DataBaseName = "ERP"})
        Conn.Write()

        Dim Retorno As String = New RealizaAtualizacao With {.DiretorioConn = Pasta}.Atualizar()
        ' An empty return means success. Otherwise the returned text becomes the assertion's
        ' failure message.
        Assert.True(Retorno = String.Empty, Retorno)

        ' The settings row is stamped with this version after the seed data, menus and default values.
        Assert.Equal("1.0", Consulta("SELECT VersaoAtual FROM TAB_ConfiguradorGeral WHERE Cod = 1"))
        ' The seed creates exactly 14 DRE items.
        Assert.Equal(14, Consulta("SELECT COUNT(*) FROM TAB_ContabilidadeDreItens"))
        ' No item enters the net result of the year (item 14) twice.
        Assert.Equal(0, Consulta("SELECT COUNT(*) - COUNT(DISTINCT CodPlanoContas) FROM TAB_ContabilidadeDreContas WHERE CodContabilidadeDreItens = 14"))
        Assert.Equal("RF", Consulta("SELECT TipoComissao FROM TAB_ConfiguradorGeral"))
        Assert.NotEqual(0, Consulta("SELECT COUNT(*) FROM TAB_MenuTipo"))
        ' Customers are not seeded, so the new base starts with none.
        Assert.Equal(0, Consulta("SELECT COUNT(*) FROM TAB_Clientes"))

        ' Menu types are deleted before the second run. The count staying at zero shows the second
        ' Atualizar does not seed again.
        Consulta("DELETE FROM TAB_MenuTipo")
        Retorno = New RealizaAtualizacao With {.DiretorioConn = Pasta}.Atualizar()
        Assert.True(Retorno = String.Empty, Retorno)
        Assert.Equal(0, Consulta("SELECT COUNT(*) FROM TAB_MenuTipo"))
    End Sub

    <Fact>
    Public Sub Atualizar_AViewDeNotasLeUmItemComQuantidadeZero()
        Dim Pasta As String = Path.Combine(Path.GetTempPath(), "conn-" & Guid.NewGuid().ToString("N"))
        Dim Conn As New Jalritor.Util.Conn.Connection With {.DiretorioConn = Pasta, .Server = "127.0.0.1," & Servidor.Porta, .User = "sa", .Password = "x"}
        ' A database of its own keeps this test independent of whatever the other test left in
        ' "ERP".
        Conn.DataBase.Add(New Jalritor.Util.Conn.DataBase With {.DataBaseName = "ERPNotas"})
        Conn.Write()
        Dim Retorno As String = New RealizaAtualizacao With {.DiretorioConn = Pasta}.Atualizar()
        Assert.True(Retorno = String.Empty, Retorno)

        Using Conexao As New SqlConnection(Servidor.StrSQL("ERPNotas"))
            Conexao.Open()
            ' The batch builds the smallest chain of rows the invoice needs, keeping each new key
            ' from SCOPE_IDENTITY. It then adds one item with quantity 0 and unit value 10, and
            ' reads the view's Valor for that invoice.
            Using Comando As New SqlCommand(
                "DECLARE @cid int, @emp int, @fun int, @cli int, @nat int, @gr int, @prod int, @nt int; " &
                "INSERT INTO TAB_Cidades (Descricao) VALUES ('Cidade'); SET @cid = SCOPE_IDENTITY(); " &
                "INSERT INTO TAB_Empresas (Descricao) VALUES ('Empresa'); SET @emp = SCOPE_IDENTITY(); " &
                "INSERT INTO TAB_Funcionarios (Descricao) VALUES ('Vendedor'); SET @fun = SCOPE_IDENTITY(); " &
                "INSERT INTO TAB_Clientes (Descricao) VALUES ('Cliente'); SET @cli = SCOPE_IDENTITY(); " &
                "INSERT INTO TAB_NaturezaOperacao (Descricao, VendaMercadorias, DevolucaoNotaOrigem) VALUES ('Venda', 1, 0); SET @nat = SCOPE_IDENTITY(); " &
                "INSERT INTO TAB_ProdutosGrupos (Descricao) VALUES ('Grupo'); SET @gr = SCOPE_IDENTITY(); " &
                "INSERT INTO TAB_Produtos (Descricao, CodProdutosGrupos) VALUES ('Produto', @gr); SET @prod = SCOPE_IDENTITY(); " &
                "INSERT INTO TAB_Notas (DataEmissao, Situacao, CodEmpresas, CodClientes, CodNaturezaOperacao, CodVendedor, CodCidades) VALUES (GETDATE(), 'N', @emp, @cli, @nat, @fun, @cid); SET @nt = SCOPE_IDENTITY(); " &
                "INSERT INTO TAB_NotasItens (CodNotas, CodProdutos, QuantidadeLiquida, ValorUnitario) VALUES (@nt, @prod, 0, 10); " &
                "SELECT Valor FROM V_Notas WHERE CodNotas = @nt;", Conexao)
                ' CDec fails on a NULL result, so the view must yield a real 0 for the
                ' zero-quantity item.
                Assert.Equal(0D, CDec(Comando.ExecuteScalar()))
            End Using
        End Using
    End Sub

End Class
