Imports System.IO
Imports AtualizacaoDataBase

''' <summary>
''' The ERP's database job (Atualizar, which the web host's start calls) against the SQL Server
''' stand-in: the connection file names a database the server lacks.
''' </summary>
Public Class RealizaAtualizacaoERPTests
    Implements IClassFixture(Of SqlServerStub)

    Private ReadOnly Servidor As SqlServerStub

    Public Sub New(Servidor As SqlServerStub)
        Me.Servidor = Servidor
    End Sub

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
        Dim Pasta As String = Path.Combine(Path.GetTempPath(), "conn-" & Guid.NewGuid().ToString("N"))
        Dim Conn As New Jalritor.Util.Conn.Connection With {.DiretorioConn = Pasta, .Server = "127.0.0.1," & Servidor.Porta, .User = "sa", .Password = "x"}
        Conn.DataBase.Add(New Jalritor.Util.Conn.DataBase With {.DataBaseName = "ERP"})
        Conn.Write()

        Dim Retorno As String = New RealizaAtualizacao With {.DiretorioConn = Pasta}.Atualizar()
        Assert.True(Retorno = String.Empty, Retorno)

        ' The settings row is stamped with this version after the seed data, menus and default values.
        Assert.Equal("1.0", Consulta("SELECT VersaoAtual FROM TAB_ConfiguradorGeral WHERE Cod = 1"))
        Assert.Equal(14, Consulta("SELECT COUNT(*) FROM TAB_ContabilidadeDreItens"))
        Assert.Equal("RF", Consulta("SELECT TipoComissao FROM TAB_ConfiguradorGeral"))
        Assert.NotEqual(0, Consulta("SELECT COUNT(*) FROM TAB_MenuTipo"))
        Assert.Equal(0, Consulta("SELECT COUNT(*) FROM TAB_Clientes"))

        Consulta("DELETE FROM TAB_MenuTipo")
        Retorno = New RealizaAtualizacao With {.DiretorioConn = Pasta}.Atualizar()
        Assert.True(Retorno = String.Empty, Retorno)
        Assert.Equal(0, Consulta("SELECT COUNT(*) FROM TAB_MenuTipo"))
    End Sub

End Class
