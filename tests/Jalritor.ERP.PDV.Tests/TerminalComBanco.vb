Imports AtualizacaoDataBase
Imports Jalritor.ERP.PDV

''' <summary>
''' The SQL Server stand-in with a PDV database as formStart leaves it (created and updated by
''' 001), a till user, three products (one under grade control, with a promotion) and an ICMS
''' rule for each of two clients; the tests log in as that user.
''' </summary>
Public NotInheritable Class TerminalComBanco
    Implements IDisposable

    ''' <summary>
    ''' Each fixture instance owns its own server object, and Dispose below releases it. xUnit
    ''' builds one fixture per test class that asks for it, so every test of that class works on the
    ''' same database, rows and all.
    ''' </summary>
    Public ReadOnly Servidor As New SqlServerStub
    Public ReadOnly BaseDados As String

    ''' <summary>
    ''' The parameterless constructor names the database "PDV" followed by the first 8 of the 32 hex
    ''' digits that ToString("N") gives, for example PDV3f9a1c2b, so each fixture built this way
    ''' gets a name of its own.
    ''' </summary>
    Public Sub New()
        Me.New("PDV" & Guid.NewGuid().ToString("N").Substring(0, 8))
    End Sub

    ''' <summary>
    ''' BaseDados names the database (ERP for the ERP's, which the services' stand-in works on).
    ''' </summary>
    Friend Sub New(BaseDados As String)
        ' The name is needed before anything else, because the creation call and every later
        ' connection string are built from it.
        Me.BaseDados = BaseDados
        ' Connects to master first, because the database to create does not exist yet.
        Dim Db As New MOD_DB With {.StrSql = Servidor.StrSQL("master")}
        ' These update routines report failure as returned text and success as an empty string. A
        ' failure here stops the fixture, and with it every test of the class.
        Assert.Equal(String.Empty, New RealizaAtualizacao().CriarDataBasePDV(Db.StrSql, BaseDados))
        ' Points the connection at the new database before AtualizarPDV builds its tables, since
        ' the inserts below need those tables.
        Db.StrSql = Servidor.StrSQL(BaseDados)
        Assert.Equal(String.Empty, New RealizaAtualizacao().AtualizarPDV(Db.StrSql))
        ' Runs in order, so each referenced row comes first: the city before the company and
        ' clients, group 1 before product 12. The tests depend on these values. Product 10 sells
        ' at 25,50 and product 11 at 8,00. Only "Arroz 5kg" and "Feijao 1kg" contain "o" or "kg".
        ' Product 12 has 5 in stock under lot 1, grade type 1 and a 10% promotion from 3 units.
        ' Client 1 takes the 18% ICMS rule and client 2 the 12% one.
        For Each Comando In {"Insert Into TAB_Usuarios (Cod, Login, Senha, Ativo, SenhaLiberacao) Values (1, 'caixa', '123', 1, '999')",
                         "Insert Into TAB_Produtos (Cod, Descricao, UnidadeVenda, Ativo, Referencia, Marca) Values (10, 'Arroz 5kg', 'UN', 1, 'ARZ5', 'Tio')",
                         "Insert Into TAB_Produtos (Cod, Descricao, UnidadeVenda, Ativo, Referencia, Marca) Values (11, 'Feijao 1kg', 'UN', 1, 'FJ1', 'Tio')",
                         "Update TAB_Produtos Set UsarPesoBalanca = 1 Where Cod = 11",
                         "Insert Into TAB_ProdutosPrecos (Cod, CodProdutosPrecosTipos, CodProdutos, CodEmpresas, Preco) Values (1, 1, 10, 1, 25.50)",
                         "Insert Into TAB_ProdutosPrecos (Cod, CodProdutosPrecosTipos, CodProdutos, CodEmpresas, Preco) Values (2, 1, 11, 1, 8)",
                         "Insert Into TAB_ProdutosEstoque (CodEmpresas, CodProdutos, EstoqueAtual) Values (1, 10, 100)",
                         "Insert Into TAB_ProdutosEstoque (CodEmpresas, CodProdutos, EstoqueAtual) Values (1, 11, 40)",
                         "Insert Into TAB_Cidades (Cod, Descricao, Estado, CEP) Values (1, 'Curitiba', 'PR', '80000000')",
                         "Insert Into TAB_Empresas (Cod, Descricao, CodCidades, RazaoSocial, CNPJ, InscricaoEstadual) Values (1, 'Loja', 1, 'Loja Ltda', '11222333000181', '1234567890')",
                         "Insert Into TAB_Clientes (Cod, Descricao, TipoPessoa, CodCidades) Values (1, 'Consumidor Final', 0, 1)",
                         "Insert Into TAB_Clientes (Cod, Descricao, TipoPessoa, CPF, LimiteCredito, CodCidades) Values (2, 'Maria Souza', 0, '52998224725', 50, 1)",
                         "Insert Into TAB_Funcionarios (Cod, Descricao, Ativo, CodEmpresas) Values (1, 'Ana Vendedora', 1, 1)",
                         "Insert Into TAB_Funcionarios (Cod, Descricao, Ativo, CodEmpresas) Values (2, 'Rui Auxiliar', 1, 1)",
                         "Insert Into TAB_Bancos (Cod, Descricao, ControlarFechamentoCaixa) Values (3, 'Caixa PDV', 1)",
                         "Insert Into TAB_UsuariosBancos (CodUsuarios, CodBancos) Values (1, 3)",
                         "Insert Into TAB_UsuariosPermissoes (Cod, CodUsuarios, UsarControleFechamentoCaixa, UsarControleFechamentoCaixaPDVOffline) Values (1, 1, 1, 1)",
                         "Insert Into TAB_NaturezaOperacao (Cod, Tipo, Descricao, ContasReceber, FormaPagamentoDinheiro, FormaPagamentoCheque, FormaPagamentoCartao, FormaPagamentoBoleto, FormaPagamentoAprazo, CFOPDentro) Values (1, 1, 'Venda', 1, 1, 1, 1, 1, 1, '5102')",
                         "Insert Into TAB_RegrasICMS (Cod, Ativo, PrecoAbaixoPauta, Origem, TipoPessoa, ContribuinteICMS, InscricaoEstadual, CST, Aliquota, Base) Values (1, 1, 0, 99, 2, 2, 2, '00', 18, 100)",
                         "Insert Into TAB_RegrasICMS (Cod, Ativo, PrecoAbaixoPauta, Origem, TipoPessoa, ContribuinteICMS, InscricaoEstadual, CST, Aliquota, Base) Values (2, 1, 0, 99, 2, 2, 2, '00', 12, 100)",
                         "Insert Into TAB_RegrasICMSClientes (Cod, CodRegrasICMS, CodClientes) Values (1, 1, 1)",
                         "Insert Into TAB_RegrasICMSClientes (Cod, CodRegrasICMS, CodClientes) Values (2, 2, 2)",
                         "Insert Into TAB_ProdutosGrupos (Cod, Descricao) Values (1, 'Vestuario')",
                         "Insert Into TAB_Produtos (Cod, Descricao, UnidadeVenda, Ativo, Referencia, Marca, CodProdutosGrupos, ControlarGrade) Values (12, 'Camiseta', 'UN', 1, 'CAM', 'Tio', 1, 1)",
                         "Insert Into TAB_ProdutosPrecos (Cod, CodProdutosPrecosTipos, CodProdutos, CodEmpresas, Preco) Values (3, 1, 12, 1, 30)",
                         "Insert Into TAB_ProdutosGradeTipo (Cod, CodProdutosGrade, Linha, Coluna, OrdemLinha, OrdemColuna) Values (1, 1, 'P', 'Azul', 1, 1)",
                         "Insert Into TAB_ProdutosEstoque (CodEmpresas, CodProdutos, EstoqueAtual, Lote) Values (1, 12, 5, 1)",
                         "Insert Into TAB_RegrasPromocoes (CodRegrasPromocoes, CodEmpresas, CodProdutosGrupos, CodProdutos, DataInicial, DataFinal, QuantidadeMinima, PercentualDescontoUnitario, Ativo) Values (1, 1, 1, 12, getdate() - 1, getdate() + 30, 3, 10, 1)"}
            ' ExecutaSQLDBLocal returns the error text, or an empty string when the command
            ' worked.
            Dim Retorno = Db.ExecutaSQLDBLocal(Comando)
            ' The failure message starts with the command, so a broken seed row can be told apart
            ' from the others.
            Assert.True(Retorno = "", Comando & ": " & Retorno)
        Next
    End Sub

    ''' <summary>
    ''' Configuracao.xml for this database, the sale files of a previous test gone, and the user
    ''' logged in through MOD_PDV.VerificaUsuario, as frmLogin does.
    ''' </summary>
    Public Sub Entra(Optional Ajuste As Action(Of Entidades.Configuracoes) = Nothing)
        ' Passes this fixture's own server and database to the shared overload.
        Entra(Servidor, BaseDados, Ajuste)
    End Sub

    ''' <summary>
    ''' Shared and fully parameterized, so a caller can log in against any server and database
    ''' without a fixture instance.
    ''' </summary>
    Public Shared Sub Entra(Servidor As SqlServerStub, BaseDados As String, Ajuste As Action(Of Entidades.Configuracoes))
        ' The five defaults are set first and the caller's Ajuste runs after them in the same
        ' lambda, so Ajuste can override any of them. Configura then writes the result to
        ' Configuracao.xml.
        Terminal.Configura(Servidor, BaseDados, Sub(c)
                                                     c.CodTabelaPreco = 1
                                                     c.CodClientesConsumidorFinal = 1
                                                     c.CodVendedorPadrao = 1
                                                     c.CodNaturezaOperacaoPadrao = 1
                                                     c.Serie = "1"
                                                     If Ajuste IsNot Nothing Then Ajuste(c)
                                                 End Sub)
        ' Deletes every file in pathArquivo except Configuracao, which was just written. This way
        ' a saved sale, its items or its parcels from an earlier test are never read by the next
        ' one.
        For Each Arquivo In [Enum].GetValues(GetType(Entidades.Enumerados.pathArquivo)).Cast(Of Entidades.Enumerados.pathArquivo)
            If Arquivo = Entidades.Enumerados.pathArquivo.Configuracao Then Continue For
            ' Serializacao(Of Object) is used here only to look up the path. An empty path or a
            ' missing file is skipped.
            Dim Caminho As String = Entidades.Serializacao(Of Object).CarregaPathArquivo(Arquivo)
            If Caminho <> "" AndAlso IO.File.Exists(Caminho) Then IO.File.Delete(Caminho)
        Next
        ' Logs in only after the settings are written and the old files are gone, so
        ' VerificaUsuario sees this test's configuration. An empty return means the seeded user
        ' 'caixa' was accepted.
        Assert.Equal("", New MOD_PDV().VerificaUsuario("caixa", "123"))
    End Sub

    ''' <summary>
    ''' Returns a new MOD_DB on every call, aimed at this fixture's database. Tests use it to add
    ''' rows or read results.
    ''' </summary>
    Public Function Db() As MOD_DB
        Return New MOD_DB With {.StrSql = Servidor.StrSQL(BaseDados)}
    End Function

    ''' <summary>
    ''' Releases the server this fixture created.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        Servidor.Dispose()
    End Sub

End Class
