Imports System.Reflection
Imports Jalritor.ERP.PDVSinc
Imports Jalritor.ERP.PDVSinc.Entidades

' Every test reads or writes Configuracao.xml beside the program, so they run one at a time.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

Public Class PDVSincTests
    Implements IDisposable

    Private ReadOnly Pasta As String = Path.Combine(Path.GetTempPath(), "pdvsinc-" & Guid.NewGuid().ToString("N")) & "/"

    Public Sub New()
        Directory.CreateDirectory(Pasta)
        File.Delete(Serializacao(Of Configuracoes).CarregaPathArquivo(Enumerados.pathArquivo.Configuracao))
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Directory.Delete(Pasta, True)
    End Sub

    <Theory>
    <InlineData(Enumerados.TipoSincronizador.Integracao_Campari, GetType(frmCampari))>
    <InlineData(Enumerados.TipoSincronizador.DOW, GetType(frmDow))>
    <InlineData(Enumerados.TipoSincronizador.Red_Bull, GetType(frmRedBul))>
    Public Sub StartOpensTheScreenOfTheConfiguredSyncType(tipo As Enumerados.TipoSincronizador, tela As Type)
        Using sql As New SqlServerStub, start As New frmStart
            sql.Configura(New Configuracoes With {.TipoSincronizador = tipo, .HorarioSalvar = "23:59"})
            GetType(frmStart).GetMethod("AbreTela", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(start, Nothing)
            Dim aberta As Form = Application.OpenForms.Cast(Of Form).Single(Function(f) Not TypeOf f Is frmStart)
            Try
                Assert.IsType(tela, aberta)
            Finally
                aberta.Hide()
                aberta.Dispose()
            End Try
        End Using
    End Sub

    <Fact>
    Public Sub CampariCustomerFileHasItsHeaderAndFixedWidthLines()
        Dim clientes As New clsCampariClientes
        clientes.Cabecalho.Arquivo = Pasta & "CLIENTES.txt"
        clientes.Cabecalho.TipoRegisto = "0"
        clientes.Cabecalho.Identificador = "XM_CLIE"
        clientes.Cabecalho.CNPJFornecedor = "12.345.678/0001-90"
        clientes.Cabecalho.Clientes.Add(New clsCampariClientes.cClientes With {.TipoRegistro = "1", .CNPJAgenteDistribuicao = "11222333000144",
            .IdentificacaoCliente = "98765432100", .RazaoSocial = "José Peçanha", .CEP = "89010000", .Representatividade = "2"})

        clientes.Gerar()

        Dim linhas As String() = File.ReadAllLines(clientes.Cabecalho.Arquivo)
        Assert.Equal("0XM_CLIE12345678000190", linhas(0))
        Assert.Equal(326, linhas(1).Length)
        Assert.Equal("111222333000144" & "98765432100".PadRight(18) & "Jose Pecanha".PadRight(40), linhas(1).Substring(0, 73))
        Assert.Equal("89010-000", linhas(1).Substring(1 + 14 + 18 + 40 + 40 + 30, 9))
        Assert.False(File.Exists(Pasta & "CLIENTES.tmp"))
    End Sub

    <Fact>
    Public Sub DJPDVCustomerFileMarksInactiveCustomersAsDeleted()
        Serializacao(Of Configuracoes).Serialize(New Configuracoes With {.DiretorioGravacaoDJPDV = Pasta}, Enumerados.pathArquivo.Configuracao)
        Directory.CreateDirectory(Pasta & "GERACAO")
        Dim clientes As New clsDJPDVClientes
        clientes.ListaClientes.Add(New clsDJPDVClientes.cClientes With {.Codigo = 7, .Nome = "Ana", .CPF_CNPJ = "123", .DataCadastro = "01012024", .FlagAtivo = True})
        clientes.ListaClientes.Add(New clsDJPDVClientes.cClientes With {.Codigo = 8, .Nome = "Bia", .CPF_CNPJ = "456", .DataCadastro = "01012024", .FlagAtivo = False})

        clientes.Gerar()

        Dim linhas As String() = File.ReadAllLines(Pasta & "CLIENTE.txt")
        Assert.Equal(2, linhas.Length)
        Assert.StartsWith("7".PadRight(20) & " " & "Ana".PadRight(50), linhas(0))
        Assert.EndsWith("000000", linhas(0))
        Assert.EndsWith("-00001", linhas(1))
        Assert.Equal(linhas(0).Length, linhas(1).Length)
    End Sub

End Class
