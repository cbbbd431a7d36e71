Imports AtualizacaoDataBase
Imports Jalritor.ERP.PDV

''' <summary>
''' The SQL Server stand-in with a PDV database as formStart leaves it (created and updated by
''' 001), a till user, and two products; the tests log in as that user.
''' </summary>
Public NotInheritable Class TerminalComBanco
    Implements IDisposable

    Public ReadOnly Servidor As New SqlServerStub
    Public ReadOnly BaseDados As String = "PDV" & Guid.NewGuid().ToString("N").Substring(0, 8)

    Public Sub New()
        Dim Db As New MOD_DB With {.StrSql = Servidor.StrSQL("master")}
        Assert.Equal(String.Empty, New RealizaAtualizacao().CriarDataBasePDV(Db.StrSql, BaseDados))
        Db.StrSql = Servidor.StrSQL(BaseDados)
        Assert.Equal(String.Empty, New RealizaAtualizacao().AtualizarPDV(Db.StrSql))
        For Each Comando In {"Insert Into TAB_Usuarios (Cod, Login, Senha, Ativo) Values (1, 'caixa', '123', 1)",
                         "Insert Into TAB_Produtos (Cod, Descricao, UnidadeVenda, Ativo, Referencia, Marca) Values (10, 'Arroz 5kg', 'UN', 1, 'ARZ5', 'Tio')",
                         "Insert Into TAB_Produtos (Cod, Descricao, UnidadeVenda, Ativo, Referencia, Marca) Values (11, 'Feijao 1kg', 'UN', 1, 'FJ1', 'Tio')",
                         "Insert Into TAB_ProdutosPrecos (Cod, CodProdutosPrecosTipos, CodProdutos, CodEmpresas, Preco) Values (1, 1, 10, 1, 25.50)",
                         "Insert Into TAB_ProdutosPrecos (Cod, CodProdutosPrecosTipos, CodProdutos, CodEmpresas, Preco) Values (2, 1, 11, 1, 8)",
                         "Insert Into TAB_ProdutosEstoque (CodEmpresas, CodProdutos, EstoqueAtual) Values (1, 10, 100)",
                         "Insert Into TAB_ProdutosEstoque (CodEmpresas, CodProdutos, EstoqueAtual) Values (1, 11, 40)"}
            Assert.Equal("", Db.ExecutaSQLDBLocal(Comando))
        Next
    End Sub

    ''' <summary>
    ''' Configuracao.xml for this database, the sale files of a previous test gone, and the user
    ''' logged in through MOD_PDV.VerificaUsuario, as frmLogin does.
    ''' </summary>
    Public Sub Entra(Optional Ajuste As Action(Of Entidades.Configuracoes) = Nothing)
        Terminal.Configura(Servidor, BaseDados, Sub(c)
                                                     c.CodTabelaPreco = 1
                                                     If Ajuste IsNot Nothing Then Ajuste(c)
                                                 End Sub)
        For Each Arquivo In [Enum].GetValues(GetType(Entidades.Enumerados.pathArquivo)).Cast(Of Entidades.Enumerados.pathArquivo)
            If Arquivo = Entidades.Enumerados.pathArquivo.Configuracao Then Continue For
            Dim Caminho As String = Entidades.Serializacao(Of Object).CarregaPathArquivo(Arquivo)
            If Caminho <> "" AndAlso IO.File.Exists(Caminho) Then IO.File.Delete(Caminho)
        Next
        Assert.Equal("", New MOD_PDV().VerificaUsuario("caixa", "123"))
    End Sub

    Public Function Db() As MOD_DB
        Return New MOD_DB With {.StrSql = Servidor.StrSQL(BaseDados)}
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        Servidor.Dispose()
    End Sub

End Class
