Imports System.Reflection
Imports Jalritor.ERP.PDVSinc
Imports Jalritor.ERP.PDVSinc.Entidades

''' <summary>
''' The ERP's database as 001 makes it on the SQL Server stand-in, with a company, city, customer, seller,
''' supplier, product of that supplier with its price and stock made by hand, and the stand-in for the ERP's
''' services working on it: made once for the tests of a class.
''' </summary>
Public NotInheritable Class BancoERP
    Implements IDisposable

    ''' <summary>
    ''' The SQL Server instance shared by every test of the class. Its Porta is the TCP port that
    ''' Executa, Tabela and the ERP services all connect to. The meaning of the False argument is
    ''' not shown here, so leave it as it stands.
    ''' </summary>
    Public ReadOnly Sql As New SqlServerStub(False)
    ''' <summary>
    ''' This field is only assigned after the seed rows are in, at the end of the constructor.
    ''' Dispose depends on it being set.
    ''' </summary>
    Public ReadOnly Servicos As ServicosERP

    ''' <summary>
    ''' xUnit builds this once per test class through IClassFixture, so every test in
    ''' PDVSincERPTests sees the same rows. Anything one test inserts stays in the database for the
    ''' tests that run after it.
    ''' </summary>
    Public Sub New()
        ' The database has to exist on the port before the inserts below can run against its
        ' tables.
        ServicosERP.CriaBancoERP(Sql.Porta)
        ' Identity_Insert lets the seed rows take fixed codes, so the tests can name them
        ' directly: company 1, city 1, customer 9, supplier 50, seller 3 and product 10. Price
        ' type 2 at 12.5 is the table that CodTabelaPreco "2" selects in the exports. Lot L1 with
        ' stock 12 is the stock the exports report. Customer 9's CPF is what the pre-sale import
        ' looks the customer up by.
        Executa("Set Identity_Insert TAB_Empresas On; Insert Into TAB_Empresas (Cod, RazaoSocial, Descricao, CNPJ, Ativo, CodCidades, Email, Endereco, EnderecoNr, Bairro, CEP, Telefone) " &
                "Values (1, 'Loja Centro Ltda', 'Loja Centro', '11.222.333/0001-44', 1, 1, 'a@b.c', 'Rua A', '5', 'Centro', '89010-000', '4733')",
                "Set Identity_Insert TAB_Cidades On; Insert Into TAB_Cidades (Cod, Descricao, Estado, CodCidadeIBGE) Values (1, 'Blumenau', 'SC', 4202404)",
                "Set Identity_Insert TAB_Clientes On; Insert Into TAB_Clientes (Cod, Descricao, Endereco, EnderecoNumero, EnderecoComplemento, Bairro, CEP, CodCidades, CPF, CNPJ, Ativo, DataUltimaAlteracao) " &
                "Values (9, 'Bar do Zé', 'Rua A', '5', '', 'Centro', '89010-000', 1, '12345678901', '', 1, '20260305'); " &
                "Insert Into TAB_Clientes (Cod, Descricao, CNPJ, Ativo) Values (50, 'Campari do Brasil', '55.666.777/0001-88', 1)",
                "Set Identity_Insert TAB_Funcionarios On; Insert Into TAB_Funcionarios (Cod, Descricao, Ativo, NaoRealizaVendas, DataUltimaAlteracao) Values (3, 'Vera', 1, 0, getdate())",
                "Set Identity_Insert TAB_Produtos On; Insert Into TAB_Produtos (Cod, Descricao, CodExterno, Ativo, NCM, CEST, UnidadeVendaEmbalagem, QuantidadeProdutosEmbalagem, ControlarLote, DataUltimaAlteracao) " &
                "Values (10, 'Bitter 900ml', 909, 1, '22089000', '', 'GL', 5, 0, getdate())",
                "Insert Into TAB_ProdutosPrecos (CodEmpresas, CodProdutosPrecosTipos, CodProdutos, Preco, DataUltimaAlteracao) Values (1, 2, 10, 12.5, getdate())",
                "Insert Into TAB_ProdutosFornecedores (CodClientes, CodProdutos) Values (50, 10)",
                "Insert Into TAB_Kardex (CodProdutos, Lote, CodEmpresas, TipoEstoque, EstoqueAtual, Data) Values (10, 'L1', 1, 1, 12, getdate())")
        ' The services are built on the same port as the database, so any request a test makes
        ' through them reads and writes the rows seeded above.
        Servicos = New ServicosERP(Sql.Porta)
    End Sub

    ''' <summary>
    ''' All commands run in order on one open connection, so session settings such as
    ''' Identity_Insert carry over to the next command. ExecuteNonQuery throws on a failing
    ''' statement, which stops the remaining commands and fails the test.
    ''' </summary>
    Public Sub Executa(ParamArray comandos As String())
        ' The catalog is ERP, the database that CriaBancoERP made on this port.
        Using cn As New SqlClient.SqlConnection("User ID=sa;Password=x;Initial Catalog=ERP;Data Source=127.0.0.1," & Sql.Porta)
            cn.Open()
            For Each comando In comandos
                Call New SqlClient.SqlCommand(comando, cn).ExecuteNonQuery()
            Next
        End Using
    End Sub

    ''' <summary>
    ''' SqlDataAdapter.Fill opens and closes the connection itself, so only its disposal is needed
    ''' here. The parameter sql hides the Sql field, which is why the port is read through Me.Sql.
    ''' </summary>
    Public Function Tabela(sql As String) As DataTable
        Tabela = New DataTable
        Using cn As New SqlClient.SqlConnection("User ID=sa;Password=x;Initial Catalog=ERP;Data Source=127.0.0.1," & Me.Sql.Porta)
            Call New SqlClient.SqlDataAdapter(sql, cn).Fill(Tabela)
        End Using
    End Function

    ''' <summary>
    ''' The services are disposed before the database server they connect to.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        Servicos.Dispose()
        Sql.Dispose()
    End Sub

End Class

''' <summary>
''' The jobs that go through the ERP's services, run against their stand-in on the ERP's database as 001 makes it.
''' </summary>
Public Class PDVSincERPTests
    Implements IClassFixture(Of BancoERP), IDisposable

    ''' <summary>
    ''' The shared fixture that xUnit hands to the constructor.
    ''' </summary>
    Private ReadOnly Erp As BancoERP
    ''' <summary>
    ''' xUnit makes a new instance for each test, so each test gets its own empty temp folder. The
    ''' trailing slash matters because file names are appended to Pasta by plain concatenation, both
    ''' here and in the program's settings.
    ''' </summary>
    Private ReadOnly Pasta As String = Path.Combine(Path.GetTempPath(), "pdvsinc-" & Guid.NewGuid().ToString("N")) & "/"

    ''' <summary>
    ''' Runs before each test. It sets pt-BR both as the default culture for new threads and as the
    ''' culture of the current thread, since threads that already exist keep their own.
    ''' </summary>
    Public Sub New(erp As BancoERP)
        Me.Erp = erp
        Globalization.CultureInfo.DefaultThreadCurrentCulture = New Globalization.CultureInfo("pt-BR")
        Threading.Thread.CurrentThread.CurrentCulture = Globalization.CultureInfo.DefaultThreadCurrentCulture
        Directory.CreateDirectory(Pasta)
        ' Deleting the settings file makes each test start from the settings that Configura
        ' writes, rather than from those left by an earlier test.
        File.Delete(Serializacao(Of Configuracoes).CarregaPathArquivo(Enumerados.pathArquivo.Configuracao))
    End Sub

    ''' <summary>
    ''' Deletes the temp folder recursively, including LIDOS, GERACAO and any files the program
    ''' wrote.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        Directory.Delete(Pasta, True)
    End Sub

    ''' <summary>
    ''' Every test here starts with this, so that the program's two web service URLs lead to the
    ''' fixture's ERP services. The rest of config goes through Erp.Sql.Configura, which gets the
    ''' settings as already changed.
    ''' </summary>
    Private Sub Configura(config As Configuracoes)
        config.UrlWebServiceSQL = Erp.Servicos.UrlPDV
        config.UrlWebServiceEvraLixPDVSQL = Erp.Servicos.UrlAlvoLin
        Erp.Sql.Configura(config)
    End Sub

    ''' <summary>
    ''' A sale of the ERP's own terminal goes as an NFC-e (WS_AlvoLin), another as a till sale (WS_PDV), and the
    ''' cancellation of the second cancels its invoice.
    ''' </summary>
    <Fact>
    Public Sub TillSalesAreSentToTheERPAndMarkedAsUpdated()
        ' The template's slots are {0} IDVenda, {1} NumeroNota, {2} AlvoLin and {3} Cancelamento.
        ' Series 7, nature 5, seller 3 and creating user 8 are what the note's assertions below
        ' check.
        Configura(New Configuracoes)
        Dim venda As String = "Insert Into TAB_SincVendas (IDVenda, CodEmpresas, CodClientes, DescricaoCliente, CNPJCPFCliente, DataEmissao, HoraEmissao, NumeroNota, Serie, CodNaturezaOperacao, " &
                              "ValorTotalNota, CodFuncionarios, ValorFrete, CodTerminal, NFeDataRecebimento, AlvoLin, Cancelamento, EmailAlertaEnviado, CodUsuariosCriacao) Values ('{0}', 1, 9, 'Bar do Zé', '', getdate(), '10:15', '{1}', '7', 5, 25, 3, 0, 2, '', '{2}', {3}, 0, 8)"
        ' V-1 is flagged AlvoLin. V-2 appears twice: once as the sale and once with Cancelamento
        ' 1. Both sales get one item of product 10 (2 × 12.5 = 25), and only V-1 gets a payment
        ' row.
        Erp.Executa(String.Format(venda, "V-1", 77, "TRUE", 0), String.Format(venda, "V-2", 78, "", 0), String.Format(venda, "V-2", 78, "", 1),
                    "Insert Into TAB_SincVendasItens (IDVenda, CodProdutos, Quantidade, Unitario, Total) Values ('V-1', 10, 2, 12.5, 25)",
                    "Insert Into TAB_SincVendasItens (IDVenda, CodProdutos, Quantidade, Unitario, Total) Values ('V-2', 10, 2, 12.5, 25)",
                    "Insert Into TAB_SincVendasFormasPagamento (IDVenda, CodFormasPagamento, Valor) Values ('V-1', 1, 25)")

        ' MudaStatus is not public, so it is invoked through reflection. It runs before the queue
        ' is loaded and imported, the same order used by every test of this screen.
        Using frm As New frmPrincipal
            GetType(frmPrincipal).GetMethod("MudaStatus", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(frm, Nothing)
            frm.ImportaNotas(frm.CarregaFilaVendasPDV())
        End Using

        ' Single() fails unless exactly one note with series 7 and number 77 exists, so a
        ' duplicate import would also fail the test.
        Dim nota As DataRow = Erp.Tabela("Select * From TAB_Notas Where Serie = '7' And NumeroNota = 77").Rows.Cast(Of DataRow).Single()
        ' Each expected value pairs by position with the column name beside it. For example, the
        ' sale's CodFuncionarios 3 must arrive as the note's CodVendedor.
        Assert.Equal({1, 9, 5, 3, 8}, {"CodEmpresas", "CodClientes", "CodNaturezaOperacao", "CodVendedor", "CodUsuariosCriacao"}.Select(Function(n) CInt(nota(n))))
        Dim item As DataRow = Erp.Tabela("Select * From TAB_NotasItens Where CodNotas = " & nota("Cod")).Rows.Cast(Of DataRow).Single()
        ' The item keeps product 10 and the sale's unit price and total: 12.5 × 2 = 25.
        Assert.Equal({10D, 12.5D, 25D}, {"CodProdutos", "ValorUnitario", "ValorTotal"}.Select(Function(n) CDec(item(n))))
        ' Only V-1 had a payment row, and its 25 must land on the note.
        Assert.Equal(25D, CDec(Erp.Tabela("Select Valor From TAB_NotasFormasPagamento Where CodNotas = " & nota("Cod")).Rows(0)(0)))
        ' Situacao "C" on note 78 shows that the second V-2 row, the one with Cancelamento 1,
        ' cancelled the invoice the first V-2 row created.
        Assert.Equal("C", Erp.Tabela("Select Situacao From TAB_Notas Where Serie = '7' And NumeroNota = 78").Rows(0)(0))
        ' Ordering by Cod gives the rows in insertion order, so the expected numbers are 77, 78,
        ' 78. All three rows, including the cancellation, must end up marked Atualizado.
        Dim vendas As DataTable = Erp.Tabela("Select Atualizado, NumeroNota From TAB_SincVendas Where IDVenda In ('V-1', 'V-2') Order By Cod")
        Assert.All(vendas.Rows.Cast(Of DataRow), Sub(r) Assert.True(CBool(r("Atualizado"))))
        Assert.Equal({"77", "78", "78"}, vendas.Rows.Cast(Of DataRow).Select(Function(r) r("NumeroNota").ToString))
    End Sub

    ''' <summary>
    ''' A till sale sent as an invoice (WS_PDV.AtualizaCupomPDV) is listed by the ERP's sales view V_Notas, which the
    ''' sales reports read: in its client's city, with its salesperson and auxiliary salesperson.
    ''' </summary>
    <Fact>
    Public Sub TillSaleSentToTheERPIsListedInTheSalesView()
        ' These extra rows give the view what it joins through: a second employee as auxiliary
        ' seller, a nature flagged VendaMercadorias, and product 11 in group 1.
        Configura(New Configuracoes)
        ' Employee 4 is the one placed in CodFuncionariosSuplente below, so it must come out as
        ' VendedorAuxiliar.
        Erp.Executa("Set Identity_Insert TAB_Funcionarios On; Insert Into TAB_Funcionarios (Cod, Descricao, Ativo) Values (4, 'Rui', 1)",
                    "Set Identity_Insert TAB_NaturezaOperacao On; Insert Into TAB_NaturezaOperacao (Cod, Descricao, VendaMercadorias, DevolucaoNotaOrigem) Values (8, 'Venda PDV', 1, 0)",
                    "Set Identity_Insert TAB_ProdutosGrupos On; Insert Into TAB_ProdutosGrupos (Cod, Descricao, Nivel) Values (1, 'Bebidas', '01')",
                    "Set Identity_Insert TAB_Produtos On; Insert Into TAB_Produtos (Cod, Descricao, CodProdutosGrupos, Ativo) Values (11, 'Tonica 350ml', 1, 1)",
                    "Insert Into TAB_SincVendas (IDVenda, CodEmpresas, CodClientes, DataEmissao, HoraEmissao, NumeroNota, Serie, CodNaturezaOperacao, CodFuncionarios, CodFuncionariosSuplente, " &
                    "CodTerminal, NFeDataRecebimento, Cancelamento, EmailAlertaEnviado) Values ('V-3', 1, 9, getdate(), '11:00', '90', '8', 8, 3, 4, 2, '', 0, 0)",
                    "Insert Into TAB_SincVendasItens (IDVenda, CodProdutos, Quantidade, Unitario, Total) Values ('V-3', 11, 2, 4, 8)")

        ' Same sequence as the previous test: MudaStatus through reflection, then load the till
        ' queue and import it.
        Using frm As New frmPrincipal
            GetType(frmPrincipal).GetMethod("MudaStatus", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(frm, Nothing)
            frm.ImportaNotas(frm.CarregaFilaVendasPDV())
        End Using

        ' Single() requires the view to return exactly one row for number 90, so a join that
        ' duplicates the sale would fail the test.
        Dim venda As DataRow = Erp.Tabela("Select Cliente, Cidade, Vendedor, VendedorAuxiliar, Produto, Valor From V_Notas Where NumeroNota = 90").Rows.Cast(Of DataRow).Single()
        ' Take(5) relies on the column order of the Select above. The city comes through customer
        ' 9's CodCidades 1, not through the company.
        Assert.Equal({"Bar do Zé", "Blumenau", "Vera", "Rui", "Tonica 350ml"}, venda.ItemArray.Take(5).Select(Function(v) CStr(v)))
        ' The value is the item total, 2 × 4 = 8.
        Assert.Equal(8D, CDec(venda("Valor")))
    End Sub

    <Fact>
    Public Sub QionOrdersAreSentToTheERPAndMarkedWithTheERPCodes()
        ' This sync type sends the screen to the order queue instead of the till queue.
        Configura(New Configuracoes With {.TipoSincronizador = Enumerados.TipoSincronizador.Pedidos_Qion})
        ' Every Id in the order is text. IdLocal '9' becomes customer 9, IdTipoPedido '2' becomes
        ' the nature, IdUsuario '3' the employee, IdLocalFilialVenda '1' the company and
        ' IdCondicaoPagamento '6' the payment terms, as the assertion below pairs them.
        Erp.Executa("Insert Into qion.Qion_Pedido (IdPedido, NumeroPedido, ObservacaoPedido, ObservacaoEntrega, DataPedido, IdTipoPedido, IdLocal, IdUsuario, IdLocalFilialVenda, IdCondicaoPagamento) " &
                    "Values ('4', '900', 'urgente', 'portaria', getdate(), '2', '9', '3', '1', '6')",
                    "Insert Into qion.Qion_PedidoProduto (IdPedidoProduto, IdPedido, IdProduto, IdTabelaPreco, PrecoVenda, Quantidade) Values ('4-1', '4', '10', '1', 12.5, 2)")

        Using frm As New frmPrincipal
            GetType(frmPrincipal).GetMethod("MudaStatus", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(frm, Nothing)
            ' Both Qion methods are private, so they are called through reflection. The name
            ' CarregaFilaPorjetoQion is spelled exactly as the member is declared. The empty
            ' string is its one argument, and its result is passed unchanged into the import.
            Dim fila = GetType(frmPrincipal).GetMethod("CarregaFilaPorjetoQion", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(frm, {""})
            GetType(frmPrincipal).GetMethod("ImportaPedidosProjetoQion", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(frm, {fila})
        End Using

        Dim pedido As DataRow = Erp.Tabela("Select * From TAB_Pedidos").Rows.Cast(Of DataRow).Single()
        ' The two observations are joined with a single space into "urgente portaria", and the
        ' order is written with Tipo "V".
        Assert.Equal({"1", "900", "9", "2", "3", "urgente portaria", "6", "V"}, {"CodEmpresas", "Numero", "CodClientes", "CodNaturezaOperacao", "CodFuncionarios", "Observacoes", "CodCondicoes", "Tipo"}.Select(Function(n) pedido(n).ToString))
        Dim item As DataRow = Erp.Tabela("Select * From TAB_PedidosItens Where CodPedidos = " & pedido("Cod")).Rows.Cast(Of DataRow).Single()
        ' The item total is 2 × 12.5 = 25.
        Assert.Equal({10D, 2D, 12.5D, 25D}, {"CodProdutos", "Quantidade", "ValorUnidade", "ValorTotal"}.Select(Function(n) CDec(item(n))))
        ' After the import, the source order is marked as written (IdnGravadoErp 1). Its ERP
        ' number is the order number, and its CodigoERP is the Cod of the new TAB_Pedidos row.
        Dim gravado As DataRow = Erp.Tabela("Select IdnGravadoErp, NumeroPedidoERP, CodigoERP From qion.Qion_Pedido").Rows(0)
        Assert.Equal({"1", "900", pedido("Cod").ToString}, {"IdnGravadoErp", "NumeroPedidoERP", "CodigoERP"}.Select(Function(n) gravado(n).ToString))
        ' Each source product line likewise gets the Cod of the TAB_PedidosItens row made from it.
        Assert.Equal(item("Cod").ToString, Erp.Tabela("Select CodigoERP From qion.Qion_PedidoProduto").Rows(0)(0))
    End Sub

    <Fact>
    Public Sub DJPDVSaleFileIsSentToTheERPAndMovedToLIDOS()
        ' The company, nature, cash bank and user in these settings fill the parts of the sale
        ' that the file does not carry. For example, CodUsuario "4" becomes CodUsuariosCriacao.
        Configura(New Configuracoes With {.DiretorioLeituraDJPDV = Pasta, .CodEmpresaDJPDV = "1", .CodNaturezaOperacaoDJPDV = "5", .BancoCaixaVendasDJPDV = "2", .CodUsuario = "4"})
        ' The test creates LIDOS itself before the read, and the processed file must end up in it.
        Directory.CreateDirectory(Pasta & "LIDOS")
        ' The DOC record has 32 pipe-separated fields, all empty except those set below.
        Dim doc As String() = Enumerable.Repeat("", 32).ToArray()
        ' Field 4 is the number (123), field 7 the date, field 12 the customer, field 17 the gross
        ' total and field 18 the discount, written as a negative value.
        doc(0) = "DOC" : doc(1) = "3" : doc(4) = "123" : doc(5) = "RV" : doc(7) = "20240305" : doc(12) = "9" : doc(17) = "12.50" : doc(18) = "-2.50"
        ' Field 26 is the seller and field 31 the model, as the assertions below show.
        doc(23) = "N" : doc(25) = "0" : doc(26) = "7" : doc(29) = "obrigado" : doc(31) = "2D"
        Dim dit As String() = Enumerable.Repeat("", 14).ToArray()
        ' In the DIT item, field 7 is the product, field 8 the quantity and field 9 the unit
        ' price: 2.000 × 6.25 = 12.50, which matches DOC field 17.
        dit(0) = "DIT" : dit(4) = "123" : dit(7) = "10" : dit(8) = "2.000" : dit(9) = "6.25" : dit(10) = "0" : dit(11) = "T" : dit(12) = "17.00" : dit(13) = "N"
        ' DPG carries the payment of 10.00, and FIM closes the document. All four records share
        ' document number 123.
        File.WriteAllLines(Pasta & "cx1.djm", {String.Join("|", doc), String.Join("|", dit), "DPG|3|||123||DH||10.00", "FIM"})

        Using frm As New frmDJPDV
            ' VerificaArquivos is private, so it is invoked through reflection. It reads the .djm
            ' files in the read folder.
            GetType(frmDJPDV).GetMethod("VerificaArquivos", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(frm, Nothing)
        End Using

        ' The sale is stored as series CF under the document number, as text.
        Dim venda As DataRow = Erp.Tabela("Select * From TAB_SincVendas Where Serie = 'CF' And NumeroNota = '123'").Rows.Cast(Of DataRow).Single()
        ' AlvoLin True and Atualizado False mean the sale is queued for the ERP but not sent yet.
        ' The terminal comes from DOC field 1.
        Assert.Equal({"1", "9", "7", "2D", "5", "3", "4", "True", "False"},
                     {"CodEmpresas", "CodClientes", "CodFuncionarios", "Modelo", "CodNaturezaOperacao", "CodTerminal", "CodUsuariosCriacao", "AlvoLin", "Atualizado"}.Select(Function(n) venda(n).ToString))
        Assert.Equal(New Date(2024, 3, 5), CDate(venda("DataEmissao")))
        ' The discount is stored as a positive 2.5, and the note total is 12.50 − 2.50 = 10.
        Assert.Equal({12.5D, 2.5D, 10D}, {"ValorTotalProduto", "ValorDesconto", "ValorTotalNota"}.Select(Function(n) CDec(venda(n))))
        Dim item As DataRow = Erp.Tabela("Select * From TAB_SincVendasItens Where IDVenda = '" & venda("IDVenda").ToString & "'").Rows.Cast(Of DataRow).Single()
        Assert.Equal({10D, 2D, 6.25D, 12.5D}, {"CodProdutos", "Quantidade", "Unitario", "Total"}.Select(Function(n) CDec(item(n))))
        Dim pagamento As DataRow = Erp.Tabela("Select Data, Valor From TAB_SincVendasFormasPagamento Where IDVenda = '" & venda("IDVenda").ToString & "'").Rows(0)
        ' The payment takes the document's date, not a date of its own.
        Assert.Equal(New Date(2024, 3, 5), CDate(pagamento("Data")))
        Assert.Equal(10D, CDec(pagamento("Valor")))
        ' No .djm file may remain in the read folder, and exactly one file must be in LIDOS.
        Assert.Empty(Directory.GetFiles(Pasta, "*.djm"))
        Assert.Single(Directory.GetFiles(Pasta & "LIDOS"))
    End Sub

    <Fact>
    Public Sub DJPDVExportWritesTheChangedCustomersSellersAndProductsReadThroughTheERPService()
        ' CodTabelaPrecoDJPDV "2" selects the 12.5 price seeded for product 10. The output goes to
        ' the folder in DiretorioGravacaoDJPDV.
        Configura(New Configuracoes With {.DiretorioGravacaoDJPDV = Pasta, .CodEmpresaDJPDV = "1", .CodTabelaPrecoDJPDV = "2"})
        Directory.CreateDirectory(Pasta & "GERACAO")

        Using frm As New frmDJPDV
            ' GerarArquivos is private and returns text. An empty string is what the test treats
            ' as success.
            Assert.Equal("", GetType(frmDJPDV).GetMethod("GerarArquivos", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(frm, Nothing))
        End Using

        ' Each seller line is the code padded to 6 characters, then the name padded to 30.
        Assert.Equal({"3".PadRight(6) & "Vera".PadRight(30)}, File.ReadAllLines(Pasta & "VENDEDOR.txt"))
        ' The customer name is written as code, " - ", then the name with its accent removed,
        ' padded to 50. After 30 blank characters comes the date of the customer's last change,
        ' written day, month, year.
        Assert.StartsWith("9".PadRight(20) & " " & "9 - Bar do Ze".PadRight(50) & "".PadRight(30) & "05032026", File.ReadAllLines(Pasta & "CLIENTE.txt").Single())
        ' The price is written as 12 digits with three implied decimals: 12.5 × 1000 = 12500
        ' becomes 000000012500.
        Assert.StartsWith("10".PadRight(20) & "10".PadRight(20) & "Bitter 900ml".PadRight(64) & "000000012500", File.ReadAllLines(Pasta & "PRODUTO.txt").Single())
        Dim config As New Configuracoes
        Serializacao(Of Configuracoes).Deserialize(config, Enumerados.pathArquivo.Configuracao)
        ' A successful run saves today as DataUltimaGeracao in the settings file.
        Assert.Equal(Today, config.DataUltimaGeracao.Date)
    End Sub

    <Fact>
    Public Sub PreSaleFileIsLookedUpAndSentToTheERPAndMovedToLIDOS()
        ' CodStatusPreVenda "3" and CodUsuario "4" become the pre-sale's Status and last-change
        ' user. CodTabelaPrecoDJPDV "2" becomes the item's price table.
        Configura(New Configuracoes With {.DiretorioLeituraDJPDV = Pasta, .CodEmpresaDJPDV = "1", .CodTabelaPrecoDJPDV = "2", .CodStatusPreVenda = "3", .CodUsuario = "4"})
        ' The header holds the control number, a field the import passes over, and the customer's
        ' CPF. The item holds the product's external code 909, the quantity, the price and a note.
        File.WriteAllLines(Pasta & "pv.txt", {"P000123;x;12345678901", "I;909;2.5;10.40;sem gelo"})

        Using frm As New frmImportacaoPreVenda
            Assert.Equal("", GetType(frmImportacaoPreVenda).GetMethod("LerArquivos", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(frm, Nothing))
        End Using

        Dim venda As DataRow = Erp.Tabela("Select * From TAB_PreVenda Where NumeroControle = '123'").Rows.Cast(Of DataRow).Single()
        ' The CPF is matched to customer 9, whose name fills DescricaoConsumidorFinal. The control
        ' number P000123 is stored as 123.
        Assert.Equal({"1", "9", "Bar do Zé", "4", "3"}, {"CodEmpresas", "CodClientes", "DescricaoConsumidorFinal", "CodUsuariosUltimaAlteracao", "Status"}.Select(Function(n) venda(n).ToString))
        Dim item As DataRow = Erp.Tabela("Select * From TAB_PreVendaItens Where CodPreVenda = " & venda("Cod")).Rows.Cast(Of DataRow).Single()
        ' Code 909 resolves to product 10, and the total is 2.5 × 10.40 = 26.
        Assert.Equal({10D, 2.5D, 10.4D, 26D, 2D}, {"CodProdutos", "Quantidade", "Preco", "Total", "CodTabelaPreco"}.Select(Function(n) CDec(item(n))))
        Assert.Empty(Directory.GetFiles(Pasta, "*.txt"))
        ' The test does not create LIDOS here, so the single file found in it shows that the
        ' import makes the folder and moves the read file into it.
        Assert.Single(Directory.GetFiles(Pasta & "LIDOS"))
    End Sub

    <Fact>
    Public Sub PreSaleFileIsReadPastABlankLine()
        Configura(New Configuracoes With {.DiretorioLeituraDJPDV = Pasta, .CodEmpresaDJPDV = "1", .CodTabelaPrecoDJPDV = "2", .CodStatusPreVenda = "3", .CodUsuario = "4"})
        ' A blank line sits between the header and the item, and the item has an empty note.
        File.WriteAllLines(Pasta & "pv.txt", {"P000124;x;12345678901", "", "I;909;1;10.40;"})

        Using frm As New frmImportacaoPreVenda
            Assert.Equal("", GetType(frmImportacaoPreVenda).GetMethod("LerArquivos", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(frm, Nothing))
        End Using

        Dim venda As DataRow = Erp.Tabela("Select * From TAB_PreVenda Where NumeroControle = '124'").Rows.Cast(Of DataRow).Single()
        ' Exactly one item means the blank line neither ended the read nor produced a second item.
        Assert.Single(Erp.Tabela("Select * From TAB_PreVendaItens Where CodPreVenda = " & venda("Cod")).Rows)
    End Sub

    ''' <summary>
    ''' Neogrid's daily run lists the active sellers (a filled CEP is sent as the seller's code) and today's invoice
    ''' of the supplier's product, with its freight type and item.
    ''' </summary>
    <Fact>
    Public Sub NeogridExportWritesTheSellersAndTodaysSalesOfTheSupplier()
        ' SeqArquivo "7" is the sequence for this run, and the run must save it back as 8.
        ' CodTabelaPrecos "2" supplies the 12.50 unit price.
        Configura(New Configuracoes With {.Diretorio = Pasta, .CodEmpresas = "1", .CodFornecedores = "50", .CodTabelaPrecos = "2", .SeqArquivo = "7", .HorarioSalvar = "23:59"})
        ' Seller 3 gets CEP 777, which comes out as the seller's code. Customer 9 gets fiscal
        ' activity 1.
        Erp.Executa("Update TAB_Funcionarios Set CEP = '777' Where Cod = 3",
                    "Set Identity_Insert TAB_ClientesAtividadeFiscal On; Insert Into TAB_ClientesAtividadeFiscal (Cod, Descricao) Values (1, 'Revenda'); Update TAB_Clientes Set CodClientesAtividadeFiscal = 1 Where Cod = 9",
                    "Set Identity_Insert TAB_NaturezaOperacao On; Insert Into TAB_NaturezaOperacao (Cod, Descricao, VendaMercadorias, Tipo) Values (6, 'Venda', 1, 1)",
                    "Set Identity_Insert TAB_Notas On; Insert Into TAB_Notas (Cod, CodEmpresas, CodClientes, CodNaturezaOperacao, CodVendedor, NumeroNota, Serie, Modelo, Tipo, Situacao, DataEmissao, TipoFrete) " &
                    "Values (900, 1, 9, 6, 3, 1234, '1', '55', 1, 'N', getdate(), 1)",
                    "Insert Into TAB_NotasItens (CodNotas, CodProdutos, QuantidadeLiquida, ValorTotal, ValorDesconto, ValorIPI, ValorPIS, ValorSubstituicaoTributaria, ValorICM) Values (900, 10, 12, 150, 15, 0, 2.5, 0, 18)")

        Using frm As New frmNeogrid
            ' GerarArquivos is private and is invoked with False. An empty result is success.
            Assert.Equal("", GetType(frmNeogrid).GetMethod("GerarArquivos", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(frm, {False}))
        End Using

        ' File names start with the report name and the company's CNPJ without punctuation, so
        ' Single() finds each report by that prefix.
        Dim relatorio = Function(nome As String) File.ReadAllLines(Directory.GetFiles(Pasta, nome & "_11222333000144_*").Single())
        ' Skip(1) passes over the header line, leaving the one active seller.
        Assert.Equal("02|Vera|777||0||0|A|" & Format(Today, "yyyyMMdd") & "|", relatorio("RELVEN").Skip(1).Single())
        Dim vendas As String() = relatorio("VENDAS")
        ' The file holds three lines: a header, the invoice and its one item.
        Assert.Equal(3, vendas.Length)
        Assert.StartsWith("02|02|1234|1|01|" & Format(Today, "yyyyMMdd"), vendas(1))
        Assert.EndsWith("|3|12345678901|SC|89010000|SC|89010000|CIF|0|", vendas(1))
        ' The item line gives 150.00 gross and 135.00 net (150 − 15). The discount of 15.00 comes
        ' last.
        Assert.Equal("03|1234|1|01|10|12.00000|12.50|N|150.00|135.00|0.00|2.50|0.00|18.00|15.00|", vendas(2))
        Dim config As New Configuracoes
        Serializacao(Of Configuracoes).Deserialize(config, Enumerados.pathArquivo.Configuracao)
        ' The sequence is incremented from 7 to 8 and saved to the settings file.
        Assert.Equal("8", config.SeqArquivo)
    End Sub

    ''' <summary>
    ''' The export behind Uniagro's module check (which the ERP refuses) reads the ERP through its service.
    ''' </summary>
    <Fact>
    Public Sub UniagroExportWritesBranchesProductsAndStockReadThroughTheERPService()
        Configura(New Configuracoes With {.Diretorio = Pasta, .CodEmpresas = "1", .CodFornecedores = "50"})
        ' The pre-sale status 5 is flagged Disponivel, and the pre-sale reserves one unit of
        ' product 10. The INSERT…SELECT takes max(Cod) so the item attaches to the pre-sale just
        ' created.
        Erp.Executa("Set Identity_Insert TAB_PreVendaConfiguradorStatus On; Insert Into TAB_PreVendaConfiguradorStatus (Cod, Descricao, Disponivel) Values (5, 'Aberta', 1)",
                    "Insert Into TAB_PreVenda (CodEmpresas, Status, Situacao, Data) Values (1, 5, 'N', getdate())",
                    "Insert Into TAB_PreVendaItens (CodPreVenda, CodProdutos, Quantidade) Select max(Cod), 10, 1 From TAB_PreVenda Where Status = 5")

        Using frm As New frmUniagro
            ' DataCorrente is a private field. Setting it to Today makes the file names end in
            ' today's date, as the assertions expect.
            GetType(frmUniagro).GetField("DataCorrente", BindingFlags.NonPublic Or BindingFlags.Instance).SetValue(frm, Today)
            Assert.Equal("", GetType(frmUniagro).GetMethod("GerarArquivos", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(frm, {False}))
        End Using

        Dim hoje As String = Format(Today, "yyyyMMdd")
        ' The branch line begins with the CNPJ digits, then names, e-mail, address, number, an
        ' empty complement, district, CEP digits and city.
        Assert.StartsWith("11222333000144;Loja Centro Ltda;Loja Centro;a@b.c;Rua A;5;;Centro;89010000;Blumenau;", File.ReadAllLines(Pasta & "UNIAGRO_CADFILIAL_" & hoje & ".txt").Single())
        Assert.Contains("Bitter 900ml", File.ReadAllLines(Pasta & "UNIAGRO_CADPROD_" & hoje & ".txt").Single())
        Dim estoque As String() = File.ReadAllLines(Pasta & "UNIAGRO_POSEST_" & hoje & ".txt")
        ' The stock file has two lines, an EF line and then an EC line, in that order.
        Assert.Equal(2, estoque.Length)
        Assert.StartsWith("EF", estoque(0))
        Assert.StartsWith("EC", estoque(1))
    End Sub

    ''' <summary>
    ''' The export behind Accera's module check (which the ERP refuses) reads the ERP through its service.
    ''' </summary>
    <Fact>
    Public Sub AcceraExportReadsTheERPThroughItsServiceAndWritesItsSixFiles()
        Configura(New Configuracoes With {.Diretorio = Pasta, .CodEmpresas = "1", .CodEmpresasMatriz = "1", .CodFornecedores = "50", .SeqArquivo = "1"})

        Using frm As New frmRalsarexAccera
            ' DataCorrente sets the date in the file names. DataMovimento, one day earlier, is the
            ' other date the screen takes.
            GetType(frmRalsarexAccera).GetField("DataCorrente", BindingFlags.NonPublic Or BindingFlags.Instance).SetValue(frm, Today)
            GetType(frmRalsarexAccera).GetField("DataMovimento", BindingFlags.NonPublic Or BindingFlags.Instance).SetValue(frm, Today.AddDays(-1))
            Assert.Equal("", GetType(frmRalsarexAccera).GetMethod("GerarArquivos", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(frm, {False}))
        End Using

        ' Each of the six files must exist under its prefix and today's date. The prefix is passed
        ' as the assert message so a failure names the missing file.
        For Each arquivo In {"ACC_CADSITE_", "ACC_PDVS_", "ACC_CADPROD_", "ACC_SELLOUT_", "ACC_POSESTQ_", "ACC_NFS_"}
            Assert.True(File.Exists(Pasta & arquivo & Format(Today, "yyyyMMdd") & ".TXT"), arquivo)
        Next
        ' The site file starts with an H record carrying the company's CNPJ exactly as stored,
        ' punctuation included.
        Assert.StartsWith("H;11.222.333/0001-44;" & Format(Today, "yyyyMMdd"), File.ReadAllText(Pasta & "ACC_CADSITE_" & Format(Today, "yyyyMMdd") & ".TXT"))
        Assert.Contains("Bitter 900ml", File.ReadAllText(Pasta & "ACC_CADPROD_" & Format(Today, "yyyyMMdd") & ".TXT"))
    End Sub

    ''' <summary>
    ''' Accera and Uniagro open with their jobs off: the ERP (the services' stand-in) answers that the
    ''' module is not contracted.
    ''' </summary>
    <Theory>
    <InlineData(Enumerados.TipoSincronizador.Accera, GetType(frmRalsarexAccera))>
    <InlineData(Enumerados.TipoSincronizador.Uniagro, GetType(frmUniagro))>
    Public Sub ModuleNotContractedKeepsTheScreenOff(tipo As Enumerados.TipoSincronizador, tela As Type)
        ' UrlSistema points at the fixture's services, and those services answer the module check
        ' that the screen makes when it opens.
        Configura(New Configuracoes With {.TipoSincronizador = tipo, .UrlSistema = Erp.Servicos.Url, .TokenApi = "tk1"})
        Using start As New frmStart
            ' AbreTela is private. It opens the screen that matches TipoSincronizador.
            GetType(frmStart).GetMethod("AbreTela", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(start, Nothing)
            ' Single() assumes that, apart from frmStart, only the newly opened screen exists.
            ' That is why every test disposes the screen it opened.
            Dim aberta As Form = Application.OpenForms.Cast(Of Form).Single(Function(f) Not TypeOf f Is frmStart)
            Try
                Assert.IsType(tela, aberta)
                Assert.Equal("Módulo não contratado! Entre em contato com o suporte.", aberta.Controls.Find("msn", True).Single().Text)
                ' Besides the message shown in msn, the generate button stays hidden.
                Assert.False(aberta.Controls.Find("btnGerar", True).Single().Visible)
            Finally
                ' This runs in Finally so a failed assert still closes the screen, and the next
                ' test's Single() does not find it.
                aberta.Hide()
                aberta.Dispose()
            End Try
        End Using
    End Sub

End Class
