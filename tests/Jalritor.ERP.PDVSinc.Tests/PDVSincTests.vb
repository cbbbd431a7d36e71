Imports System.Reflection
Imports Jalritor.ERP.PDVSinc
Imports Jalritor.ERP.PDVSinc.Entidades

' Every test reads or writes Configuracao.xml beside the program, so they run one at a time.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Unlike the ERP fixture class, each test here that touches the database makes its own
''' SqlServerStub and creates only the tables the code under test reads.
''' </summary>
Public Class PDVSincTests
    Implements IDisposable

    ''' <summary>
    ''' Each test gets a fresh temp folder. The trailing slash is needed because names are appended
    ''' by concatenation.
    ''' </summary>
    Private ReadOnly Pasta As String = Path.Combine(Path.GetTempPath(), "pdvsinc-" & Guid.NewGuid().ToString("N")) & "/"

    Public Sub New()
        ' The program reads and writes dates and numbers the Brazilian way, as it runs in pt-BR.
        Globalization.CultureInfo.DefaultThreadCurrentCulture = New Globalization.CultureInfo("pt-BR")
        ' Existing threads keep their culture, so the current thread is set as well as the
        ' default.
        Threading.Thread.CurrentThread.CurrentCulture = Globalization.CultureInfo.DefaultThreadCurrentCulture
        Directory.CreateDirectory(Pasta)
        ' Removes settings left by an earlier test, so each test starts from what it writes
        ' itself.
        File.Delete(Serializacao(Of Configuracoes).CarregaPathArquivo(Enumerados.pathArquivo.Configuracao))
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Directory.Delete(Pasta, True)
    End Sub

    ''' <summary>
    ''' Each sync type must open its own screen.
    ''' </summary>
    <Theory>
    <InlineData(Enumerados.TipoSincronizador.Integracao_Campari, GetType(frmCampari))>
    <InlineData(Enumerados.TipoSincronizador.DOW, GetType(frmDow))>
    <InlineData(Enumerados.TipoSincronizador.Red_Bull, GetType(frmRedBul))>
    Public Sub StartOpensTheScreenOfTheConfiguredSyncType(tipo As Enumerados.TipoSincronizador, tela As Type)
        ' A Using with two resources disposes them in reverse order: the start screen first, then
        ' the server.
        Using sql As New SqlServerStub, start As New frmStart
            ' HorarioSalvar "23:59" is set in case the screen checks the time of day when it
            ' opens.
            sql.Configura(New Configuracoes With {.TipoSincronizador = tipo, .HorarioSalvar = "23:59"})
            GetType(frmStart).GetMethod("AbreTela", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(start, Nothing)
            ' Exactly one form other than frmStart must be open, which is why the opened screen is
            ' always disposed in Finally.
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
        ' The whole file is built in memory from the header object, and Gerar writes it to
        ' Arquivo.
        Dim clientes As New clsCampariClientes
        clientes.Cabecalho.Arquivo = Pasta & "CLIENTES.txt"
        clientes.Cabecalho.TipoRegisto = "0"
        clientes.Cabecalho.Identificador = "XM_CLIE"
        clientes.Cabecalho.CNPJFornecedor = "12.345.678/0001-90"
        clientes.Cabecalho.Clientes.Add(New clsCampariClientes.cClientes With {.TipoRegistro = "1", .CNPJAgenteDistribuicao = "11222333000144",
            .IdentificacaoCliente = "98765432100", .RazaoSocial = "José Peçanha", .CEP = "89010000", .Representatividade = "2"})

        clientes.Gerar()

        Dim linhas As String() = File.ReadAllLines(clientes.Cabecalho.Arquivo)
        ' The header is TipoRegisto, then Identificador, then the supplier's CNPJ with its
        ' punctuation removed.
        Assert.Equal("0XM_CLIE12345678000190", linhas(0))
        ' Each customer line has a fixed width of 326 characters.
        Assert.Equal(326, linhas(1).Length)
        ' The first 73 characters are the type (1), the distributor's CNPJ (14), the customer's id
        ' padded to 18, and the company name with its accents removed, padded to 40.
        Assert.Equal("111222333000144" & "98765432100".PadRight(18) & "Jose Pecanha".PadRight(40), linhas(1).Substring(0, 73))
        ' The CEP starts at 1 + 14 + 18 + 40 + 40 + 30 = 143 and is written with its hyphen, as 9
        ' characters.
        Assert.Equal("89010-000", linhas(1).Substring(1 + 14 + 18 + 40 + 40 + 30, 9))
        ' Gerar must leave no .tmp file behind next to the output.
        Assert.False(File.Exists(Pasta & "CLIENTES.tmp"))
    End Sub

    <Fact>
    Public Sub DJPDVCustomerFileMarksInactiveCustomersAsDeleted()
        ' Gerar takes its output folder from the saved settings, so they must be written before it
        ' runs. GERACAO must exist as well.
        Serializacao(Of Configuracoes).Serialize(New Configuracoes With {.DiretorioGravacaoDJPDV = Pasta}, Enumerados.pathArquivo.Configuracao)
        Directory.CreateDirectory(Pasta & "GERACAO")
        Dim clientes As New clsDJPDVClientes
        clientes.ListaClientes.Add(New clsDJPDVClientes.cClientes With {.Codigo = 7, .Nome = "Ana", .CPF_CNPJ = "123", .DataCadastro = "01012024", .FlagAtivo = True})
        clientes.ListaClientes.Add(New clsDJPDVClientes.cClientes With {.Codigo = 8, .Nome = "Bia", .CPF_CNPJ = "456", .DataCadastro = "01012024", .FlagAtivo = False})

        ' The customer list is written to CLIENTE.txt in the folder from the settings.
        clientes.Gerar()

        Dim linhas As String() = File.ReadAllLines(Pasta & "CLIENTE.txt")
        ' The inactive customer is still written, not left out.
        Assert.Equal(2, linhas.Length)
        Assert.StartsWith("7".PadRight(20) & " " & "Ana".PadRight(50), linhas(0))
        ' An active customer's line ends in 000000, and an inactive one's in -00001. Both lines
        ' keep the same width.
        Assert.EndsWith("000000", linhas(0))
        Assert.EndsWith("-00001", linhas(1))
        Assert.Equal(linhas(0).Length, linhas(1).Length)
    End Sub

    <Fact>
    Public Sub GravaDadosWritesEachValueAsItsColumnTypeNeeds()
        Using sql As New SqlServerStub
            sql.Configura(New Configuracoes)
            Dim db As New MOD_DB
            ' The table covers each column type that GravaDados treats differently.
            db.ExecutaSQL("Create Table TAB_Teste (Cod int, Descricao varchar(50), Valor decimal(18,2), Preco money, Data datetime, Dia smalldatetime, Ativo bit, Qtd int, Obs varchar(20))")
            Dim campos As New ArrayList From {"Descricao", "Valor", "Preco", "Data", "Dia", "Ativo", "Qtd", "Obs"}
            ' The values test each case: a quote inside text, a pt-BR decimal with a thousands
            ' dot, an empty money value, a datetime with a time, a date-only value, a Boolean, an
            ' empty int and an empty text.
            Dim valores As New ArrayList From {"O'Brien", "1.234,50", "", New Date(2024, 2, 1, 10, 20, 30), New Date(2024, 3, 5), True, "", ""}

            ' With True as the fifth argument, the statement is returned. The second call, with
            ' False, returns an empty string, and the row is then found in the table.
            Dim comando As String = db.GravaDados("TAB_Teste", False, 5, "", True, campos, valores)

            ' Cod 5 is placed before the listed columns. The quote is doubled. "1.234,50" becomes
            ' 1234.50 and the empty money becomes 0. Dates go through convert style 103 under Set
            ' dateformat dmy. True becomes '1', the empty int becomes null and the empty text
            ' stays ''.
            Assert.Equal(" Set dateformat dmy; Insert Into TAB_Teste (Cod, Descricao, Valor, Preco, Data, Dia, Ativo, Qtd, Obs) values (5, 'O''Brien', 1234.50, 0, " &
                         "convert(datetime,'01/02/2024 10:20:30',103), convert(datetime,'05/03/2024',103), '1', null, '')", comando)

            Assert.Equal("", db.GravaDados("TAB_Teste", False, 5, "", False, campos, valores))
            Dim linha As DataRow = db.GeraTabela("Select * From TAB_Teste").Rows(0)
            Assert.Equal("O'Brien", linha("Descricao"))
            Assert.Equal(1234.5D, CDec(linha("Valor")))
            Assert.Equal(New Date(2024, 2, 1, 10, 20, 30), linha("Data"))
            ' The empty int is stored as NULL, not as 0.
            Assert.True(IsDBNull(linha("Qtd")))
        End Using
    End Sub

    <Fact>
    Public Sub CampariExportWritesTheFilesOfTheSuppliersSales()
        Using sql As New SqlServerStub
            ' SiglaFornecedor "CMP" appears in every output file name. CodFornecedores "50" limits
            ' the export to that supplier's products.
            sql.Configura(New Configuracoes With {.Diretorio = Pasta, .CodEmpresas = "1", .CodFornecedores = "50", .SiglaFornecedor = "CMP", .HorarioSalvar = "23:59"})
            CriaVendaDoFornecedor()

            Using frm As New frmCampari
                ' GerarArquivos is public here and takes the start and end of the period.
                Assert.Equal("", frm.GerarArquivos(Today, Today))
            End Using

            Dim sufixo As String = "_CMP_" & Format(Today, "yyyyMMdd") & ".txt"
            Dim vendas As String() = File.ReadAllLines(Pasta & "VENDAS" & sufixo)
            ' The header is 0XM_VEND followed by the CNPJ digits of supplier 50.
            Assert.Equal("0XM_VEND55666777000188", vendas(0))
            ' Two lines means product 11, which has no supplier row, is left out of the sales.
            Assert.Equal(2, vendas.Length)
            Assert.Equal(177, vendas(1).Length)
            Assert.StartsWith("1" & "11222333000144" & "12345678901".PadRight(18) & Format(Today, "yyyyMMdd") & "321".PadRight(20) & "00000007891234", vendas(1))
            ' The 28 characters from position 75 hold the quantity 4 (20 characters, four
            ' decimals) and the unit price 100 / 4 = 25.00. Commas from the pt-BR culture are
            ' swapped for dots before the comparison.
            Assert.Equal("000000000000004.0000" & "00025.00", vendas(1).Substring(75, 28).Replace(",", "."))
            Assert.Single(File.ReadAllLines(Pasta & "CLIENTES" & sufixo).Skip(1))
            Assert.Contains("Vera", File.ReadAllLines(Pasta & "FORCAVENDAS" & sufixo)(1))
            Assert.Contains("L1", File.ReadAllLines(Pasta & "ESTOQUES" & sufixo)(1))
            Assert.Equal(3, File.ReadAllLines(Pasta & "PRODUTOS" & sufixo).Length)
        End Using
    End Sub

    <Fact>
    Public Sub DowExportWritesTheSalesOfTheConfiguredCustomersAndTheStock()
        Using sql As New SqlServerStub
            ' CodClientes "9" picks whose sales are written.
            sql.Configura(New Configuracoes With {.Diretorio = Pasta, .CodEmpresas = "1", .CodFornecedores = "50", .CodClientes = "9", .HorarioSalvar = "23:59"})
            CriaVendaDoFornecedor()

            Using frm As New frmDow
                Assert.Equal("", frm.GerarArquivos(Today, Today))
            End Using

            Dim vendas As String() = File.ReadAllLines(Pasta & "DOW_VENDAS_" & Format(Today, "yyyyMMdd") & ".txt")
            ' The header comes first. The product column uses the Referencia code. Numbers use a
            ' dot as the decimal separator even under pt-BR, and the date is written dd/MM/yyyy.
            Assert.Equal({"CNPJ_DISTRIBUIDOR;DATA;NOTA;CPF_CNPJ_CLIENTE;CLIENTE;CIDADE;UF;PRODUTO;DESCRICAO;QUANTIDADE;VALOR_TOTAL",
                          "11222333000144;" & Format(Today, "dd/MM/yyyy") & ";321;12345678901;Bar do Zé;Blumenau;SC;7891234;Bitter 900ml;4.000;100.00"}, vendas)
            Dim estoque As String() = File.ReadAllLines(Pasta & "DOW_ESTOQUE_" & Format(Today, "yyyyMMdd") & ".txt")
            ' The stock line gives lot L1 with its 12 units.
            Assert.Equal("11222333000144;" & Format(Today, "dd/MM/yyyy") & ";7891234;Bitter 900ml;L1;12.000", estoque(1))
        End Using
    End Sub

    <Fact>
    Public Sub RedBullExportWritesTodaysInvoicesOfTheSupplier()
        Using sql As New SqlServerStub
            sql.Configura(New Configuracoes With {.Diretorio = Pasta, .CodEmpresas = "1", .CodFornecedores = "50", .HorarioSalvar = "23:59"})
            CriaVendaDoFornecedor()
            Dim db As New MOD_DB
            ' This export also reads TAB_ClientesAtividades, which CriaVendaDoFornecedor does not
            ' create. Activity 4 is customer 9's CodAtividades.
            db.ExecutaSQL("Create Table TAB_ClientesAtividades (Cod int, Descricao varchar(60))")
            db.ExecutaSQL("Insert Into TAB_ClientesAtividades Values (4, 'Bar')")

            Using frm As New frmRedBul
                Assert.Equal("", GetType(frmRedBul).GetMethod("GerarArquivos", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(frm, {False}))
            End Using

            ' The file holds the header and one line for the supplier's item.
            Dim notas As String() = File.ReadAllLines(Pasta & "invoice.txt")
            Assert.Equal(2, notas.Length)
            ' Fields are tab-separated. The name loses its accent, the fantasy name is written
            ' too, and the CEP is written as digits only.
            Assert.Equal({"11219022", "9", "Bar do Ze", "Ze Bar", "Rua A", "Blumenau", "89010000", "4", "321", "10"}, notas(1).Split(ChrW(9)).Take(10))
            ' The stock file holds the header and one line for lot L1.
            Assert.Equal(2, File.ReadAllLines(Pasta & "stock.txt").Length)
        End Using
    End Sub

    <Fact>
    Public Sub NeogridSegmentIsFoundForAccentedAndSlashedActivities()
        Dim neogrid As New MOD_Neogrid
        ' An accented description that contains a slash must still find its segment.
        Assert.Equal("152", neogrid.RetornaSegmentoCliente("Ferragens/Mat de Construção"))
        Assert.Equal("158", neogrid.RetornaSegmentoCliente("Hotéis/Motéis"))
    End Sub

    <Fact>
    Public Sub RedBullInvoiceRowPutsTheSalesRepUnderItsTitle()
        Dim notas As New clsRedBulInvoice
        ' The first entry carries only the output path, and the second is the invoice row.
        notas.ItensNota.ADD(New clsRedBulInvoice.cItensNota With {.Arquivo = Pasta & "invoice.txt"})
        notas.ItensNota.ADD(New clsRedBulInvoice.cItensNota With {.CodClientes = "9", .NumeroNF = "321", .CodProdutos = "10", .DataNF = "01/02/2024",
            .QtdBonificacao = "0", .QtdVendida = "4", .VlrTotalProduto = "100", .VlrTotalDesconto = "0", .CNPJ = "11222333000144", .CodVendedor = "3"})

        notas.Gerar()

        Dim linhas As String() = File.ReadAllLines(Pasta & "invoice.txt")
        ' The column is located by its header title, so the test still holds if the column order
        ' changes.
        Dim coluna As Integer = Array.IndexOf(linhas(0).Split(ChrW(9)), "DP Sales Rep")
        Assert.Equal("3", linhas(1).Split(ChrW(9))(coluna))
    End Sub

    <Fact>
    Public Sub RedBullStockHasALineForEachLotOfAProduct()
        Using sql As New SqlServerStub
            sql.Configura(New Configuracoes With {.Diretorio = Pasta, .CodEmpresas = "1", .CodFornecedores = "50", .HorarioSalvar = "23:59"})
            CriaVendaDoFornecedor()
            Dim db As New MOD_DB
            db.ExecutaSQL("Create Table TAB_ClientesAtividades (Cod int, Descricao varchar(60))")
            db.ExecutaSQL("Insert Into TAB_ClientesAtividades Values (4, 'Bar')")
            ' The values are positional: Cod 2, product 10 and lot L2. This gives product 10 a
            ' second lot.
            Assert.DoesNotContain("Erro", db.ExecutaSQL("Insert Into TAB_Kardex Values (2, 10, 'L2', 1, 1, 12, getdate())"))

            Using frm As New frmRedBul
                Assert.Equal("", GetType(frmRedBul).GetMethod("GerarArquivos", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(frm, {False}))
            End Using

            ' One stock line per lot: the header plus L1 and L2.
            Assert.Equal(3, File.ReadAllLines(Pasta & "stock.txt").Length)
        End Using
    End Sub

    <Fact>
    Public Sub StartKeepsTheShopsMadeFromTheECommerceCodes()
        Using sql As New SqlServerStub, start As New frmStart
            ' The shop list starts empty, and CodECommerces "3,7" gives the codes.
            sql.Configura(New Configuracoes With {.TipoSincronizador = Enumerados.TipoSincronizador.ECommerces, .CodECommerces = "3,7", .ConfiguracoesECommerce = New List(Of ConfiguracaoECommerce)})
            ' Opening the screen saves one shop setting per code to the settings file.
            GetType(frmStart).GetMethod("AbreTela", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(start, Nothing)
            Dim aberta As Form = Application.OpenForms.Cast(Of Form).Single(Function(f) Not TypeOf f Is frmStart)
            aberta.Hide()
            aberta.Dispose()
        End Using

        Dim salvo As New Configuracoes
        Serializacao(Of Configuracoes).Deserialize(salvo, Enumerados.pathArquivo.Configuracao)
        ' Reading the saved file back gives shops 3 and 7, in that order.
        Assert.Equal({3, 7}, salvo.ConfiguracoesECommerce.Select(Function(c) c.Cod))
    End Sub

    <Fact>
    Public Sub LorealAcceraExportWritesTheDistributionCentresOfTheCompanies()
        Using sql As New SqlServerStub
            ' This test creates only the company and city tables the distribution-centre file
            ' reads, not CriaVendaDoFornecedor's data.
            sql.Configura(New Configuracoes With {.Diretorio = Pasta, .CodEmpresas = "1", .CodFornecedores = "50", .HorarioSalvar = "00:50"})
            Dim db As New MOD_DB
            For Each comando In {"Create Table TAB_Cidades (Cod int, Descricao varchar(50), Estado varchar(2))",
                                 "Create Table TAB_Empresas (Cod int, CNPJ varchar(18), Descricao varchar(60), CodCidades int, Bairro varchar(30), CEP varchar(9))",
                                 "Insert Into TAB_Cidades Values (1, 'Blumenau', 'SC')",
                                 "Insert Into TAB_Empresas Values (1, '11.222.333/0001-44', 'Loja Centro', 1, 'Centro', '89010-000')"}
                Assert.DoesNotContain("Erro", db.ExecutaSQL(comando))
            Next

            Using frm As New frmLorealAccera
                Dim resultado = GetType(frmLorealAccera).GetMethod("GerarArquivos", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(frm, {False})
                Assert.Equal("", resultado)
            End Using

            ' The file has a J line with the CNPJ digits and yesterday's date, a K line for the
            ' company, and a closing L line.
            Assert.Equal({"VMIJ|11222333000144|" & Format(Now.AddDays(-1), "yyyyMMdd"), "VMIK|11222333000144|Loja Centro|SC|Blumenau|Centro|89010000|A", "VMIL"}, File.ReadAllLines(Pasta & "vmi_cds.txt"))
            ' The daily files are named with today's date, and the rest have fixed names.
            For Each arquivo In {"vmi_pdv.txt", "vmi_prod.txt", "vmi_vend.txt", "vmiposest_" & Format(Now, "yyyyMMdd") & ".txt", "vmisellout_" & Format(Now, "yyyyMMdd") & ".txt"}
                Assert.True(File.Exists(Pasta & arquivo), arquivo)
            Next
        End Using
    End Sub

    <Fact>
    Public Sub SyngentaExportWritesTodaysInvoicesOfTheSupplier()
        Using sql As New SqlServerStub
            sql.Configura(New Configuracoes With {.Diretorio = Pasta, .CodEmpresas = "1", .CodFornecedores = "50", .HorarioSalvar = "23:59"})
            CriaVendaDoFornecedor()

            Using frm As New frmSyngenta
                Assert.Equal("", GetType(frmSyngenta).GetMethod("GerarArquivos", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(frm, {False}))
            End Using

            ' The file name is built from XB_, the company description without spaces, the company
            ' code and today's date.
            Dim notas As String() = File.ReadAllLines(Pasta & "XB_LojaCentro1-" & Format(Now, "yyyyMMdd") & "_NOTAS.txt")
            Dim hoje As String = Format(Now, "yyyyMMdd")
            ' CFOP 5.102 loses its dot. The city appears by IBGE code and in upper case. The
            ' CNPJ's slash becomes a space, and decimals use pt-BR commas.
            Assert.Equal({"321;1;5102;" & hoje & ";" & hoje & ";1;4202404;BLUMENAU;;123.456.789-01;0;10;11.222.333 0001-44;4,000;0,000;100,00;100,00;0,00"}, notas)
        End Using
    End Sub

    <Fact>
    Public Sub TELTENIXImportSetsCreditLimitStatusAndWorkplaceOfTheEmployees()
        Using sql As New SqlServerStub
            ' ValorLimiteCredito 300 is the limit given to customers the file marks active.
            sql.Configura(New Configuracoes With {.ValorLimiteCredito = 300})
            Dim db As New MOD_DB
            For Each comando In {"Create Table TAB_Clientes (Cod int, Descricao varchar(60), LimiteCredito money, Ativo bit, Observacao varchar(500))",
                                 "Insert Into TAB_Clientes Values (1, 'Ana', 0, 0, '')",
                                 "Insert Into TAB_Clientes Values (2, 'Bia', 500, 1, 'VIP')"}
                Assert.DoesNotContain("Erro", db.ExecutaSQL(comando))
            Next
            ' Each line is a 10-digit code, a name padded to 40, a 3-character workplace and a
            ' 3-character status. Code 99 matches no customer.
            File.WriteAllLines(Pasta & "func.txt", {"0000000001" & "Ana".PadRight(40) & "7  " & "SSA", "0000000002" & "Bia".PadRight(40) & "12 " & "NSI", "0000000099" & "Ninguem".PadRight(40) & "1  SSA"})

            Using frm As New frmTELTENIX
                ' In VB, designer controls are properties, so the text box is reached through
                ' GetProperty.
                GetType(frmTELTENIX).GetProperty("txtArquivoImportar", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(frm).Text = Pasta & "func.txt"
                ' An empty result means the import succeeded, and the unknown code 99 did not turn
                ' it into an error.
                Assert.Equal("", GetType(frmTELTENIX).GetMethod("LerArquivo", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(frm, Nothing))
            End Using

            Dim clientes As DataTable = db.GeraTabela("Select Cod, LimiteCredito, Ativo, Observacao From TAB_Clientes Order By Cod")
            ' The SSA line gets the configured 300 and becomes active. The NSI line gets 0 and
            ' becomes inactive, whatever limit it had before.
            Assert.Equal({300D, 0D}, clientes.Rows.Cast(Of DataRow).Select(Function(r) CDec(r("LimiteCredito"))))
            Assert.Equal({True, False}, clientes.Rows.Cast(Of DataRow).Select(Function(r) CBool(r("Ativo"))))
            Assert.Equal("Local de trabalho do funcionário: 007", clientes.Rows(0)("Observacao"))
            ' The workplace is padded to three digits. It is added to an existing observation on a
            ' new line, and it fills an empty observation by itself.
            Assert.Equal("VIP" & Environment.NewLine & "Local de trabalho do funcionário: 012", clientes.Rows(1)("Observacao"))
        End Using
    End Sub

    <Fact>
    Public Sub SettingsScreenShowsAndSavesTheSettingsOfTheSyncType()
        ' The screen shows whatever the settings file holds, so the file is written before the
        ' screen opens.
        Serializacao(Of Configuracoes).Serialize(New Configuracoes With {.TipoSincronizador = Enumerados.TipoSincronizador.TELTENIX, .Diretorio = "C:\antes\", .ValorLimiteCredito = 250}, Enumerados.pathArquivo.Configuracao)
        ' The helper reads a non-public control property of the given owner by its name.
        Dim campo = Function(dono As Object, nome As String) CType(dono.GetType().GetProperty(nome, BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(dono), Control)
        ' Closes the notice the screen shows after saving.
        Dim fechaAviso As New Timer With {.Interval = 200}
        ' The timer ticks on the UI thread, and the message box's own message loop lets those
        ' ticks run while the box is open.
        AddHandler fechaAviso.Tick, Sub() Application.OpenForms.Cast(Of Form).Where(Function(f) f.GetType().Name.Contains("MessageBox")).ToList().ForEach(Sub(f) f.Close())

        Using frm As New frmConfiguracoes
            frm.Show()
            Assert.Equal("C:\antes\", campo(ucConfiguracoesTELTENIX.Instance, "txtDiretorioSalvarTELTENIX").Text)
            ' The screen shows the value with pt-BR formatting.
            Assert.Equal("250,00", campo(ucConfiguracoesTELTENIX.Instance, "txtValorCreditoTELTENIX").Text)

            campo(ucConfiguracoesTELTENIX.Instance, "txtDiretorioSalvarTELTENIX").Text = "D:\depois\"
            campo(ucConfiguracoesTELTENIX.Instance, "txtValorCreditoTELTENIX").Text = "300,50"
            fechaAviso.Start()
            ' BtnOK_Click is private, so it is called through reflection with no sender.
            GetType(frmConfiguracoes).GetMethod("BtnOK_Click", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(frm, {Nothing, EventArgs.Empty})
            fechaAviso.Stop()
        End Using

        Dim salvo As New Configuracoes
        Serializacao(Of Configuracoes).Deserialize(salvo, Enumerados.pathArquivo.Configuracao)
        Assert.Equal(Enumerados.TipoSincronizador.TELTENIX, CType(salvo.TipoSincronizador, Enumerados.TipoSincronizador))
        Assert.Equal("D:\depois\", salvo.Diretorio)
        ' "300,50" typed as pt-BR is saved as 300.5.
        Assert.Equal(300.5D, salvo.ValorLimiteCredito)
    End Sub

    <Fact>
    Public Sub ECommerceTriggerPostsTheShopSettingsToTheERPAndLogsTheResult()
        ' A free port with nothing listening yet. RespondeUmaVez will listen on it.
        Dim porta As Integer = ServicosERP.PortaLivre()
        Dim config As New Configuracoes With {.UrlSistema = "http://127.0.0.1:" & porta, .TokenApi = "tk1", .ConfiguracoesECommerce = New List(Of ConfiguracaoECommerce) From {
            New ConfiguracaoECommerce With {.Cod = 3, .StatusPedidoIntegrar = "1;2", .IntegrarPedidos = True, .IntegrarProdutos = False, .DiasSincronizacaoPedidos = 15}}}
        Serializacao(Of Configuracoes).Serialize(config, Enumerados.pathArquivo.Configuracao)
        ' Clearing the logs ensures that Last() below reads the entry from this run.
        Call New LogHelper().RemoverLogs()

        ' The listener must be started before MandaIntegrar sends its request.
        Dim pedido = RespondeUmaVez(porta, "application/json", """ok""")
        Using frm As New frmECommerces
            GetType(frmECommerces).GetMethod("MandaIntegrar", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(frm, Nothing)
        End Using

        Assert.True(pedido.Wait(TimeSpan.FromSeconds(30)))
        ' StatusPedidoIntegrar "1;2" is sent as a JSON array. The token goes in a Bearer
        ' Authorization header.
        Assert.Equal({"/api/v2/IntegracaoECommerce", "Bearer tk1", "[{""Cod"":3,""StatusPedidoIntegrar"":[""1"",""2""],""IntegrarPedidos"":true,""IntegrarProdutos"":false,""DiasSincronizacaoPedidos"":15}]"}, pedido.Result)
        Assert.Equal("Sincronização realizada com sucesso.", New LogHelper().CarregaLogs().Last().Message)
    End Sub

    <Fact>
    Public Sub SigiPostsTheXmlFilesAndAurynTriggersItsImportThroughTheERPAPI()
        Dim porta As Integer = ServicosERP.PortaLivre()
        Dim portaAuryn As Integer = ServicosERP.PortaLivre()
        ' IntervaloMinutos "0" lets the timer run the jobs without waiting between passes.
        Serializacao(Of Configuracoes).Serialize(New Configuracoes With {.TipoSincronizador = Enumerados.TipoSincronizador.SigiAuryn, .Diretorio = Pasta,
            .UrlSistema = "http://127.0.0.1:" & porta, .TokenApi = "tk1", .UrlSistemaAuryn = "http://127.0.0.1:" & portaAuryn, .TokenApiAuryn = "tk2", .IntervaloMinutos = "0"}, Enumerados.pathArquivo.Configuracao)
        File.WriteAllText(Pasta & "venda.xml", "<venda><numero>7</numero></venda>")

        Dim pedido = RespondeUmaVez(porta, "application/json", """ok""")
        Dim pedidoAuryn = RespondeUmaVez(portaAuryn, "application/json", """ok""")
        Using start As New frmStart
            GetType(frmStart).GetMethod("AbreTela", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(start, Nothing)
            Dim frm As frmSigiAuryn = Application.OpenForms.OfType(Of frmSigiAuryn)().Single()
            Try
                ' The screen opens with both jobs stopped; the buttons start them and the timer runs them.
                CType(frm.Controls.Find("btnStatusSIGI", True).Single(), Button).PerformClick()
                CType(frm.Controls.Find("btnStatusAURYN", True).Single(), Button).PerformClick()
                ' One 30-second limit covers both waits, so a stuck job fails the asserts instead
                ' of hanging the test.
                Dim limite As DateTime = DateTime.Now.AddSeconds(30)
                ' The jobs report through the screen, so messages must be pumped while waiting.
                ' The wait ends when the xml has left the folder and the second request has
                ' arrived.
                While (File.Exists(Pasta & "venda.xml") OrElse Not pedidoAuryn.IsCompleted) AndAlso DateTime.Now < limite
                    Application.DoEvents()
                    Threading.Thread.Sleep(20)
                End While
                ' Stopped again, the jobs end their last pass (which reports through the screen) before it goes.
                CType(frm.Controls.Find("btnStatusSIGI", True).Single(), Button).PerformClick()
                CType(frm.Controls.Find("btnStatusAURYN", True).Single(), Button).PerformClick()
                Dim ativa = Function(campo As String) As Boolean
                                ' threadSigi and threadAuryn are private fields, read through
                                ' reflection to see whether each job is still running.
                                Dim tarefa = CType(GetType(frmSigiAuryn).GetField(campo, BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(frm), Threading.Thread)
                                Return tarefa IsNot Nothing AndAlso tarefa.IsAlive
                            End Function
                While (ativa("threadSigi") OrElse ativa("threadAuryn")) AndAlso DateTime.Now < limite
                    Application.DoEvents()
                    Threading.Thread.Sleep(20)
                End While
            Finally
                frm.Hide()
                frm.Dispose()
            End Try
        End Using

        Assert.True(pedido.Wait(TimeSpan.FromSeconds(5)))
        ' The xml is posted unchanged as the request body.
        Assert.Equal({"/api/sigiimportacaoxml", "Bearer tk1", "<venda><numero>7</numero></venda>"}, pedido.Result)
        ' After posting, the file is moved to XMLsImportados and renamed with a 17-digit suffix.
        Assert.Matches("^venda_[0-9]{17}\.xml$", Path.GetFileName(Directory.GetFiles(Pasta & "XMLsImportados").Single()))
        Assert.True(pedidoAuryn.Wait(TimeSpan.FromSeconds(5)))
        ' The second import is triggered with an empty JSON string as its body.
        Assert.Equal({"/api/aurynimportacao", "Bearer tk2", """"""}, pedidoAuryn.Result)
    End Sub

    <Fact>
    Public Sub ModuleCheckRefusesWhenTheERPCannotAnswer()
        ' The URL points at a free port with nothing listening, so the module check gets no
        ' answer.
        Serializacao(Of Configuracoes).Serialize(New Configuracoes With {.UrlWebServiceEvraLixPDVSQL = "http://127.0.0.1:" & ServicosERP.PortaLivre() & "/WS_AlvoLin.asmx"}, Enumerados.pathArquivo.Configuracao)

        Assert.Throws(Of Jalritor.Util.Forms.Menssagens.RegraDeNegocioException)(Function() UtilPDVSinc.ModuloAtivoERP(UtilPDVSinc.ModulosERP.Uniagro))
    End Sub

    ''' <summary>
    ''' Answers one HTTP request on 127.0.0.1:porta with corpo and gives back its path, its
    ''' Authorization header and its body.
    ''' </summary>
    Private Shared Function RespondeUmaVez(porta As Integer, tipo As String, corpo As String) As Threading.Tasks.Task(Of String())
        ' Starting the listener before the task ensures that a request made right after the call
        ' finds the port open.
        Dim servico As New Net.HttpListener
        servico.Prefixes.Add("http://127.0.0.1:" & porta & "/")
        servico.Start()
        Return Threading.Tasks.Task.Run(
            Function()
                Try
                    ' GetContext blocks until one request arrives. If none comes, the task never
                    ' finishes, and the caller's Wait fails on its timeout.
                    Dim contexto = servico.GetContext()
                    Dim recebido As String() = {contexto.Request.Url.AbsolutePath, contexto.Request.Headers("Authorization"), New StreamReader(contexto.Request.InputStream).ReadToEnd()}
                    Dim resposta As Byte() = Text.Encoding.UTF8.GetBytes(corpo)
                    contexto.Response.ContentType = tipo
                    contexto.Response.ContentLength64 = resposta.Length
                    ' The length is set and keep-alive is off, so the client sees the whole body
                    ' and the connection closes after this one answer.
                    contexto.Response.KeepAlive = False
                    contexto.Response.OutputStream.Write(resposta, 0, resposta.Length)
                    contexto.Response.Close()
                    Return recebido
                Finally
                    ' Closing in Finally frees the port even when reading the request fails.
                    servico.Close()
                End Try
            End Function)
    End Function

    ''' <summary>
    ''' One sale today, by company 1 to customer 9, of product 10 of supplier 50 (and of product 11 of no
    ''' supplier), with a stock lot of product 10.
    ''' </summary>
    Private Shared Sub CriaVendaDoFornecedor()
        ' ExecutaSQL reports a failure in its returned text rather than throwing, so each
        ' statement is checked for "Erro", which stops the setup at the first one that fails.
        Dim db As New MOD_DB
        ' Note 321, dated today, has two items: 4 of product 10 for 100, and 1 of product 11 for
        ' 7. Only product 10 has a row in TAB_ProdutosFornecedores for supplier 50, so exports
        ' filtered by that supplier leave product 11 out.
        For Each comando In {
            "Create Table TAB_Empresas (Cod int, CNPJ varchar(18), Descricao varchar(60))",
            "Create Table TAB_Cidades (Cod int, Descricao varchar(50), Estado varchar(2), CodCidadeIBGE int)",
            "Create Table TAB_Clientes (Cod int, Descricao varchar(60), Endereco varchar(60), Bairro varchar(30), CEP varchar(9), CodCidades int, CPF varchar(14), CNPJ varchar(18), NomeFantasia varchar(60), CodAtividades int, TipoPessoa int)",
            "Create Table TAB_Funcionarios (Cod int, Descricao varchar(60), CodFuncionarios int)",
            "Create Table TAB_Produtos (Cod int, Descricao varchar(60), Referencia varchar(20), Ativo bit)",
            "Create Table TAB_ProdutosFornecedores (CodClientes int, CodProdutos int)",
            "Create Table TAB_Notas (Cod int, CodEmpresas int, CodClientes int, NumeroNota int, DataEmissao datetime, Situacao char(1), CodVendedor int, CodNaturezaOperacao int, Serie varchar(3))",
            "Create Table TAB_NaturezaOperacao (Cod int, Bonificacao bit, IntegraRedBull bit, RemessaEntregaFutura bit, VendaMercadorias bit, DevolucaoNotaOrigem bit, Tipo int)",
            "Insert Into TAB_NaturezaOperacao Values (5, 0, 1, 0, 1, 0, 1)",
            "Create Table TAB_FinanceiroTitulos (Cod int, CodNotas int, DataVencimento datetime)",
            "Create Table TAB_NotasItens (Cod int, CodNotas int, CodProdutos int, QuantidadeLiquida decimal(18,4), ValorTotal money, CFOP varchar(5))",
            "Create Table TAB_Kardex (Cod int, CodProdutos int, Lote varchar(13), CodEmpresas int, TipoEstoque int, EstoqueAtual decimal(18,4), Data datetime)",
            "Insert Into TAB_Empresas Values (1, '11.222.333/0001-44', 'Loja Centro')",
            "Insert Into TAB_Cidades Values (1, 'Blumenau', 'SC', 4202404)",
            "Insert Into TAB_Clientes Values (50, 'Campari do Brasil', '', '', '', 1, '', '55.666.777/0001-88', '', 0, 1)",
            "Insert Into TAB_Clientes Values (9, 'Bar do Zé', 'Rua A', 'Centro', '89010-000', 1, '123.456.789-01', '', 'Zé Bar', 4, 0)",
            "Insert Into TAB_Funcionarios Values (3, 'Vera', 2)",
            "Insert Into TAB_Funcionarios Values (2, 'Gil', 0)",
            "Insert Into TAB_Produtos Values (10, 'Bitter 900ml', '7891234', 1)",
            "Insert Into TAB_Produtos Values (11, 'Outro', '', 1)",
            "Insert Into TAB_ProdutosFornecedores Values (50, 10)",
            "Insert Into TAB_Notas Values (1, 1, 9, 321, getdate(), 'N', 3, 5, '1')",
            "Insert Into TAB_NotasItens Values (1, 1, 10, 4, 100, '5.102')",
            "Insert Into TAB_NotasItens Values (2, 1, 11, 1, 7, '5.102')",
            "Insert Into TAB_Kardex Values (1, 10, 'L1', 1, 1, 12, getdate())"}
            Assert.DoesNotContain("Erro", db.ExecutaSQL(comando))
        Next
    End Sub

End Class
