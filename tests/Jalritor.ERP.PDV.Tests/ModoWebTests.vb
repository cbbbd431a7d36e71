Imports AtualizacaoDataBase
Imports Jalritor.ERP.PDV

''' <summary>
''' The ERP's database as the web host's start makes it (001's Atualizar) on the SQL Server stand-in, with
''' the rows the tests sell and sync with recorded by hand in its tables, the stand-in of the ERP's SOAP
''' services working on it, and a terminal's empty local database (Local).
''' </summary>
Public NotInheritable Class ERPComServicos
    Implements IDisposable

    Public ReadOnly Servidor As New SqlServerStub
    ''' <summary>
    ''' Assigned only after the ERP's database and its rows exist. If the constructor throws before
    ''' that, the field stays Nothing, which is why Dispose checks it.
    ''' </summary>
    Public ReadOnly Servicos As ServicosERP
    ''' <summary>
    ''' A fresh name for each fixture: "PDV" followed by the first 8 hex digits of a new GUID, 11
    ''' characters in all. The terminal's local database of one run then never meets an earlier one
    ''' on the same server.
    ''' </summary>
    Public ReadOnly Local As String = "PDV" & Guid.NewGuid().ToString("N").Substring(0, 8)

    ''' <summary>
    ''' An insert into a table whose Cod is an identity, with the code given.
    ''' </summary>
    Private Shared Function ComCodigo(Tabela As String, Insert As String) As String
        ' Builds the statement with IDENTITY_INSERT switched on only around the one insert, so the
        ' seed rows keep the fixed codes that the tests refer to, such as product 10, customer 2
        ' and bank 3. For example, ComCodigo("TAB_Cidades", "(Cod, ...) Values (1, ...)") gives
        ' "SET IDENTITY_INSERT TAB_Cidades ON; INSERT INTO TAB_Cidades (Cod, ...) Values (1, ...);
        ' SET IDENTITY_INSERT TAB_Cidades OFF". SQL Server lets only one table per session have it
        ' on, so the next table's ON depends on this OFF.
        Return "SET IDENTITY_INSERT " & Tabela & " ON; INSERT INTO " & Tabela & " " & Insert & "; SET IDENTITY_INSERT " & Tabela & " OFF"
    End Function

    ''' <summary>
    ''' The order matters. First the ERP's database is created, then its rows are inserted through
    ''' it, then the SOAP services start on it, and last the terminal's local database is created
    ''' and updated.
    ''' </summary>
    Public Sub New()
        ' A fixture that fails to build is not disposed by the runner: stop what it started.
        Try
            ServicosERP.CriaBancoERP(Servidor.Porta)
            ' Worked values the tests rely on. Product 10 costs 25.50 with stock 100, and product
            ' 11 costs 8. Customer 2 has a title of 120 with 20 paid, due 10 days ago, and one of
            ' 50 unpaid, due in 20 days. That makes 100 overdue and 150 open. Of notes 71 and 70,
            ' only 71 has an empty NFeProtocoloEnvio. Nature 2 is inserted without EmiteNota.
            For Each Comando In {ComCodigo("TAB_Usuarios", "(Cod, Login, Senha, Ativo, Descricao) Values (1, 'caixa', '123', 1, 'Caixa')"),
                                 ComCodigo("TAB_Cidades", "(Cod, Descricao, Estado) Values (1, 'Curitiba', 'PR')"),
                                 ComCodigo("TAB_Empresas", "(Cod, Descricao, CodCidades, RazaoSocial, CNPJ, InscricaoEstadual, Ativo) Values (1, 'Loja', 1, 'Loja Ltda', '11222333000181', '1234567890', 1)"),
                                 ComCodigo("TAB_Produtos", "(Cod, Descricao, UnidadeVenda, Ativo, Referencia) Values (10, 'Arroz 5kg', 'UN', 1, 'ARZ5')"),
                                 ComCodigo("TAB_Produtos", "(Cod, Descricao, UnidadeVenda, Ativo, Referencia) Values (11, 'Feijao 1kg', 'UN', 1, 'FJ1')"),
                                 ComCodigo("TAB_ProdutosPrecos", "(Cod, CodProdutosPrecosTipos, CodProdutos, CodEmpresas, Preco) Values (1, 1, 10, 1, 25.50)"),
                                 ComCodigo("TAB_ProdutosPrecos", "(Cod, CodProdutosPrecosTipos, CodProdutos, CodEmpresas, Preco) Values (2, 1, 11, 1, 8)"),
                                 "INSERT INTO TAB_ProdutosEstoque (CodEmpresas, CodProdutos, EstoqueAtual) Values (1, 10, 100)",
                                 ComCodigo("TAB_Clientes", "(Cod, Descricao, TipoPessoa, CodCidades, Ativo) Values (1, 'Consumidor Final', 0, 1, 1)"),
                                 ComCodigo("TAB_Clientes", "(Cod, Descricao, TipoPessoa, CPF, LimiteCredito, CodCidades, Ativo) Values (2, 'Maria Souza', 0, '52998224725', 50, 1, 1)"),
                                 ComCodigo("TAB_Funcionarios", "(Cod, Descricao, Ativo, CodEmpresas, Senha) Values (1, 'Ana Vendedora', 1, 1, '4321')"),
                                 ComCodigo("TAB_Bancos", "(Cod, Descricao, ControlarFechamentoCaixa, IntegrarPDV) Values (3, 'Caixa PDV', 1, 1)"),
                                 "INSERT INTO TAB_UsuariosBancos (CodUsuarios, CodBancos) Values (1, 3)",
                                 "INSERT INTO TAB_UsuariosPermissoes (CodUsuarios, UsarControleFechamentoCaixa, UsarControleFechamentoCaixaPDVOffline) Values (1, 1, 1)",
                                 ComCodigo("TAB_NaturezaOperacao", "(Cod, Tipo, Descricao, EmiteNota, FormaPagamentoDinheiro, FormaPagamentoCheque, FormaPagamentoCartao, FormaPagamentoBoleto, FormaPagamentoAprazo, CFOPDentro) Values (1, 1, 'Venda', 1, 1, 1, 1, 1, 1, '5102')"),
                                 ComCodigo("TAB_NaturezaOperacao", "(Cod, Tipo, Descricao) Values (2, 1, 'Remessa')"),
                                 "INSERT INTO TAB_FinanceiroTitulos (CodEmpresas, CodClientes, Valor, ValorPago, DataVencimento) VALUES (1, 2, 120, 20, dateadd(day, -10, getdate()))",
                                 "INSERT INTO TAB_FinanceiroTitulos (CodEmpresas, CodClientes, Valor, ValorPago, DataVencimento) VALUES (1, 2, 50, NULL, dateadd(day, 20, getdate()))",
                                 "INSERT INTO TAB_Notas (CodEmpresas, CodClientes, NumeroNota, Serie, Modelo, DataEmissao, Situacao, NFeProtocoloEnvio, ValorContabil, CodTerminal) VALUES (1, 2, 71, '1', '65', getdate(), 'N', '', 51, 1)",
                                 "INSERT INTO TAB_Notas (CodEmpresas, CodClientes, NumeroNota, Serie, Modelo, DataEmissao, Situacao, NFeProtocoloEnvio, ValorContabil, CodTerminal) VALUES (1, 2, 70, '1', '65', getdate(), 'N', '141', 8, 1)"}
                ' An empty string back from ExecutaSQLDBLocal is how success shows, as the
                ' assertion below expects.
                Dim Retorno = Db().ExecutaSQLDBLocal(Comando)
                ' The failure message carries both the command and the returned text, so a seed
                ' row that fails names itself.
                Assert.True(Retorno = "", Comando & ": " & Retorno)
            Next
            Servicos = New ServicosERP(Servidor.Porta)
            ' Run against master, because the database named Local does not exist yet. An empty
            ' return means it was created.
            Assert.Equal(String.Empty, New RealizaAtualizacao().CriarDataBasePDV(Servidor.StrSQL("master"), Local))
            ' Needs the creation above, since this connection string names Local itself. It brings
            ' the new database up to the terminal's schema.
            Assert.Equal(String.Empty, New RealizaAtualizacao().AtualizarPDV(Servidor.StrSQL(Local)))
        Catch
            ' Dispose copes with Servicos still being Nothing, so whatever had started is stopped
            ' before the exception goes on to the runner.
            Dispose()
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Web mode on the stand-in (Configuracao.xml as TerminalComBanco.Entra writes it, with Rede 0 and the
    ''' service's address), the sale files of a previous test gone, the ERP's user logged in; the terminal's
    ''' own database (PDV) is not there.
    ''' </summary>
    Public Sub EntraWeb()
        ' Passes "PDV", not Local, as the database. In web mode the terminal then has no database
        ' of its own, and every read and write has to go through the service.
        TerminalComBanco.Entra(Servidor, "PDV", Sub(c)
                                                    c.Rede = 0
                                                    c.URLWebService = Servicos.UrlAlvoLin
                                                    ' Makes a finished sale a pre-sale, which is why the
                                                    ' first test looks for it in TAB_PreVenda.
                                                    c.PreVenda = 1
                                                End Sub)
    End Sub

    ''' <summary>
    ''' The ERP's database.
    ''' </summary>
    Public Function Db() As MOD_DB
        Return New MOD_DB With {.StrSql = Servidor.StrSQL("ERP")}
    End Function

    ''' <summary>
    ''' The terminal's local database.
    ''' </summary>
    Public Function DbLocal() As MOD_DB
        ' Points at the terminal's local database created in the constructor. Only the sync test,
        ' which runs the terminal on its own database, uses it.
        Return New MOD_DB With {.StrSql = Servidor.StrSQL(Local)}
    End Function

    ''' <summary>
    ''' Services are stopped before the server they work on.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Nothing when the constructor failed before the services were started.
        If Servicos IsNot Nothing Then Servicos.Dispose()
        Servidor.Dispose()
    End Sub

End Class

''' <summary>
''' The terminal in web mode (Rede 0): it reads and writes the ERP's database through the ERP's SOAP
''' service (the stand-in), which URLWebService names.
''' </summary>
Public Class ModoWebTests
    Implements IClassFixture(Of ERPComServicos)

    ''' <summary>
    ''' One fixture for the whole class. Every test shares the same ERP database, so rows that one
    ''' test adds, such as pre-sales and tills, stay there for the tests that follow.
    ''' </summary>
    Private ReadOnly Erp As ERPComServicos

    ''' <summary>
    ''' xUnit passes in the class fixture here.
    ''' </summary>
    Public Sub New(Erp As ERPComServicos)
        Me.Erp = Erp
    End Sub

    ''' <summary>
    ''' formStart finds the service, the user of the ERP logs in, sells 2 x 25,50 in cash on a
    ''' pre-sale terminal, and the pre-sale is in the ERP's database.
    ''' </summary>
    <Fact>
    Public Sub FormStart_EntraEFinalizaAPreVendaNoERP()
        ' Rewrites the terminal's configuration and logs the user in again, so no test depends on
        ' what the one before it left.
        Erp.EntraWeb()
        Using Respostas As New Dialogos
            ' The login uses the user seeded in the ERP's TAB_Usuarios. In web mode there is no
            ' local database to hold one.
            Respostas.Quando(Of frmLogin)(Sub(f)
                                              f.Controls.Find("txtLogin", True).Single().Text = "caixa"
                                              f.Controls.Find("txtSenha", True).Single().Text = "123"
                                              CType(f.Controls.Find("btnEntrar", True).Single(), Button).PerformClick()
                                          End Sub)
            ' The closing screen's handler is registered inside the sale screen's handler. It is
            ' in place before finishing the sale opens that screen.
            Respostas.Quando(Of frmVenda)(Sub(f)
                                              Respostas.Quando(Of frmVendaFechamento)(Sub(t)
                                                                                          For Each Tecla In {Keys.F6, Keys.F2}
                                                                                              ' Calls the form's private KeyDown handler directly
                                                                                              ' with F6 and then F2, in that order, as if the keys
                                                                                              ' were pressed on the closing screen.
                                                                                              t.GetType().GetMethod("frmVendaFechamento_KeyDown", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(t, {t, New KeyEventArgs(Tecla)})
                                                                                          Next
                                                                                      End Sub)
                                              ' Product code 10, the rice at 25.50.
                                              Campo(Of TextBox)(f, "txtProduto").Text = "10"
                                              ' Sends Enter (character 13) through the private
                                              ' KeyPress handler, so the code is looked up the way
                                              ' typing it and pressing Enter would do.
                                              f.GetType().GetMethod("txtProduto_KeyPress", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(f, {f, New KeyPressEventArgs(ChrW(Keys.Enter))})
                                              ' Quantity 2 gives a total of 2 × 25.50 = 51, the
                                              ' value the asserts check below.
                                              Campo(Of TextBox)(f, "txtQuantidade").Text = "2"
                                              Campo(Of Button)(f, "btnAdicionar").PerformClick()
                                              ' Finishing the sale opens frmVendaFechamento, which
                                              ' the handler registered above answers.
                                              Campo(Of Button)(f, "btnFinalizaVenda").PerformClick()
                                              ' Closing the sale screen ends the login flow, and
                                              ' after that formStart disposes itself, which ends
                                              ' the wait loop.
                                              Campo(Of ToolStripButton)(f, "tsbSair").PerformClick()
                                          End Sub)
            Dim Inicio As New formStart
            Inicio.Show()
            ' The loop pumps the message queue every 20 ms for up to 90 seconds. If formStart is
            ' still alive after that, the IsDisposed assertion fails instead of the test hanging.
            Dim Limite = Now.AddSeconds(90)
            While Not Inicio.IsDisposed AndAlso Now < Limite
                Application.DoEvents()
                Threading.Thread.Sleep(20)
            End While
            Assert.True(Inicio.IsDisposed)
            Assert.Empty(Respostas.Erros)
            ' Any dialog message at all, not only an error, fails this path.
            Assert.Empty(Respostas.Mensagens)
        End Using
        Dim Db = Erp.Db()
        ' The pre-sale with the highest Cod is taken, because the shared database may already hold
        ' pre-sales from other tests.
        Dim PreVenda = Db.ConsultaSQLDataSet("SELECT TOP 1 * FROM TAB_PreVenda ORDER BY Cod DESC").Tables(0).Rows(0)
        ' Customer 1 is the seeded Consumidor Final, since no customer was chosen, and user 1 is
        ' the user who logged in.
        Assert.Equal((1, 1), (CInt(PreVenda("CodClientes")), CInt(PreVenda("CodUsuariosUltimaAlteracao"))))
        Dim Item = Db.ConsultaSQLDataSet("SELECT * FROM TAB_PreVendaItens WHERE CodPreVenda = " & PreVenda("Cod")).Tables(0).Rows.Cast(Of DataRow).Single()
        ' Product 10, quantity 2, total 51 (2 × 25.50).
        Assert.Equal((10, 2D, 51D), (CInt(Item("CodProdutos")), CDec(Item("Quantidade")), CDec(Item("Total"))))
        Dim Titulo = Db.ConsultaSQLDataSet("SELECT * FROM TAB_PreVendaFormasPagamento WHERE CodPreVenda = " & PreVenda("Cod")).Tables(0).Rows.Cast(Of DataRow).Single()
        ' A single payment line of type 1 for the whole 51.
        Assert.Equal((1, 51D), (CInt(Titulo("Tipo")), CDec(Titulo("Valor"))))
    End Sub

    ''' <summary>
    ''' The closing screen's financial position of the sale's customer lists the customer's open and
    ''' overdue titles in the ERP, overdue in red.
    ''' </summary>
    <Fact>
    Public Sub Fechamento_PosicaoFinanceiraMostraOsTitulosDoClienteNoERP()
        Erp.EntraWeb()
        ' Filled inside the position screen's handler and checked after the dialogs are gone.
        Dim Linhas As New List(Of String)
        Using Respostas As New Dialogos
            Respostas.Quando(Of frmPosicaoCliente)(Sub(f)
                                                       For Each Linha As DataGridViewRow In Campo(Of DataGridView)(f, "dgwPosicaoCliente").Rows
                                                           ' Rows with no Descricao are skipped. The colour
                                                           ' name of the Valor cell is recorded to tell overdue
                                                           ' from open.
                                                           If Linha.Cells("Descricao").Value IsNot Nothing Then Linhas.Add(Linha.Cells("Descricao").Value & " " & Linha.Cells("Valor").Value & " " & Linha.Cells("Valor").Style.ForeColor.Name)
                                                       Next
                                                       f.Close()
                                                   End Sub)
            Respostas.Quando(Of frmVendaFechamento)(Sub(f)
                                                        ' Customer 2 is the seeded one with the two titles.
                                                        Campo(Of TextBox)(f, "txtCodClientes").Text = "2"
                                                        ' Invokes the private click handler of the position
                                                        ' picture, which opens frmPosicaoCliente, answered
                                                        ' above.
                                                        f.GetType().GetMethod("picPosicaoFinanceira_Click", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(f, {f, EventArgs.Empty})
                                                        f.Close()
                                                    End Sub)
            Using Venda As New frmVenda
                Venda.Show()
                ' No quantity is typed here. This test only needs the closing screen, not a
                ' particular total.
                Campo(Of TextBox)(Venda, "txtProduto").Text = "10"
                Venda.GetType().GetMethod("txtProduto_KeyPress", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(Venda, {Venda, New KeyPressEventArgs(ChrW(Keys.Enter))})
                Campo(Of Button)(Venda, "btnAdicionar").PerformClick()
                Campo(Of Button)(Venda, "btnFinalizaVenda").PerformClick()
            End Using
            Assert.Empty(Respostas.Erros)
        End Using
        ' Worked from the seed: 120 − 20 = 100 overdue, plus 50 not yet due, gives 150 open over 2
        ' titles, and 1 title overdue. Only the first two rows are compared.
        Assert.Equal({"Títulos em aberto (2) 150,00 DeepSkyBlue", "Títulos vencidos (1) 100,00 Red"}, Linhas.Take(2))
    End Sub

    ''' <summary>
    ''' Till in web mode: the till screen opens the logged user's till in the ERP with its starting
    ''' value and closes it there.
    ''' </summary>
    <Fact>
    Public Sub Caixa_AbreEFechaOCaixaNoERP()
        Erp.EntraWeb()
        Dim Aberto As Integer
        Using Respostas As New Dialogos
            ' Enters the till's starting value and confirms it through the private click handler.
            Respostas.Quando(Of frmCaixaValores)(Sub(f)
                                                     Campo(Of TextBox)(f, "txtValor").Text = "100,00"
                                                     f.GetType().GetMethod("btnAdicionar_Click", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(f, {f, EventArgs.Empty})
                                                 End Sub)
            Respostas.Quando(Of frmCaixa)(Sub(f)
                                              ' Opens and then closes the till through the private
                                              ' handlers, in that order.
                                              For Each Botao In {"btnAbrirCaixa_Click", "btnFecharCaixa_Click"}
                                                  f.GetType().GetMethod(Botao, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(f, {f, EventArgs.Empty})
                                                  ' Reads the open till's code right after opening.
                                                  ' The zero guard keeps that first value when the
                                                  ' loop goes on to the close.
                                                  If Aberto = 0 Then Aberto = New MOD_PDV().Configuracao.CodBancosCaixaAberto
                                              Next
                                              f.Close()
                                          End Sub)
            Using Venda As New frmVenda
                Venda.Show()
                ' This button on the sale screen opens frmCaixa, which the handler above drives.
                Campo(Of ToolStripButton)(Venda, "tsbFechamentoCaixa").PerformClick()
            End Using
            Assert.Empty(Respostas.Erros)
            ' The exact list and order of messages, including the confirmation before the close.
            Assert.Equal({"Caixa aberto com sucesso!", "Confirma o fechamento do caixa?", "Caixa fechado com sucesso!"}, Respostas.Mensagens)
        End Using
        Dim Caixa = Erp.Db().ConsultaSQLDataSet("SELECT * FROM TAB_FinanceiroBancosCaixaFechamento WHERE Cod = " & Aberto).Tables(0).Rows(0)
        ' Bank 3 is the seeded bank linked to user 1, the creator is user 1, and status 2 is the
        ' state the till is in after the close.
        Assert.Equal((3, 1, 2), (CInt(Caixa("CodBancos")), CInt(Caixa("CodUsuariosCriacao")), CInt(Caixa("Status"))))
        ' ToString("0.00") uses the current culture here, so "100,00" matches only where that
        ' culture's decimal separator is a comma.
        Assert.Equal("100,00", CDec(Erp.Db().PegaCampo("TAB_FinanceiroBancosCaixaFechamentoLancamento", "Valor", CStr(Aberto), "", "", "CodFinanceiroBancosCaixaFechamento")).ToString("0.00"))
    End Sub

    ''' <summary>
    ''' Withdrawal in web mode: the till screen opens the till in the ERP and takes 30,00 out of it in
    ''' cash, which the ERP records as a withdrawal of the till, and closes it.
    ''' </summary>
    <Fact>
    Public Sub Caixa_SangriaNoERP()
        Erp.EntraWeb()
        Dim Aberto As Integer
        Using Respostas As New Dialogos
            Respostas.Quando(Of frmCaixaValores)(Sub(f)
                                                     ' The first values dialog comes while Aberto is
                                                     ' still 0 and gets the opening value of 100,00. Any
                                                     ' later one gets the 30,00 withdrawal.
                                                     Campo(Of TextBox)(f, "txtValor").Text = If(Aberto = 0, "100,00", "30,00")
                                                     ' Cash is chosen for each value entered, the opening
                                                     ' and the withdrawal alike.
                                                     Campo(Of RadioButton)(f, "rbtDinheiro").Checked = True
                                                     f.GetType().GetMethod("btnAdicionar_Click", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(f, {f, EventArgs.Empty})
                                                 End Sub)
            Respostas.Quando(Of frmCaixa)(Sub(f)
                                              ' Open, withdraw and close, in that order. Each
                                              ' handler is invoked directly on the form.
                                              For Each Botao In {"btnAbrirCaixa_Click", "btnSangria_Click", "btnFecharCaixa_Click"}
                                                  f.GetType().GetMethod(Botao, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(f, {f, EventArgs.Empty})
                                                  If Aberto = 0 Then Aberto = New MOD_PDV().Configuracao.CodBancosCaixaAberto
                                              Next
                                              f.Close()
                                          End Sub)
            Using Venda As New frmVenda
                Venda.Show()
                Campo(Of ToolStripButton)(Venda, "tsbFechamentoCaixa").PerformClick()
            End Using
            Assert.Empty(Respostas.Erros)
            Assert.Equal({"Caixa aberto com sucesso!", "Sangria realizado com sucesso!", "Confirma o fechamento do caixa?", "Caixa fechado com sucesso!"}, Respostas.Mensagens)
        End Using
        ' Only entries flagged TipoSangriaSuprimento = 1 on this till are read, so the opening
        ' value of 100 is left out.
        Dim Sangria = Erp.Db().ConsultaSQLDataSet("SELECT Valor FROM TAB_FinanceiroBancosCaixaFechamentoLancamento WHERE TipoSangriaSuprimento = 1 AND CodFinanceiroBancosCaixaFechamento = " & Aberto).Tables(0)
        ' Exactly one withdrawal, of 30.
        Assert.Equal({30D}, Sangria.Rows.Cast(Of DataRow).Select(Function(r) CDec(r("Valor"))))
    End Sub

    ''' <summary>
    ''' Pix in web mode: the charge is created by the ERP's API and its QR code shown; once the ERP holds
    ''' the charge's confirmation (written here, as the bank's notice would), the screen closes and the
    ''' charge's id is the parcel's Pix transaction.
    ''' </summary>
    <Fact>
    Public Sub Pix_CobrancaPagaNoERPConcluiOPagamento()
        Erp.EntraWeb()
        Dim TxId As String = Nothing
        Dim Retorno As String
        Using Respostas As New Dialogos
            Respostas.Quando(Of frmQrCodePix)(Sub(f)
                                                  ' Reads the charge's id from the screen's private
                                                  ' field while the QR code is shown.
                                                  TxId = CStr(f.GetType().GetField("_txId", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(f))
                                                  ' Writes the confirmation row into the ERP's table
                                                  ' with the charge's id and the value 51, standing in
                                                  ' for the bank's notice that the screen waits for.
                                                  Assert.Equal("", Erp.Db().ExecutaSQLDBLocal("INSERT INTO TAB_PixConfirmadoWebhook (IDTransacaoPix, Valor, Data) VALUES ('" & TxId & "', 51, getdate())"))
                                              End Sub)
            ' The returned value must be the same id the screen held, as the asserts below check.
            Retorno = New MOD_Pix(Nothing, 2).CriarCobrancaPix(5, 51D)
            Assert.Empty(Respostas.Erros)
            ' Fechados has to stay empty here as well.
            Assert.Empty(Respostas.Fechados)
        End Using
        Assert.False(String.IsNullOrEmpty(TxId))
        Assert.Equal(TxId, Retorno)
    End Sub

    ''' <summary>
    ''' Pending NFC-e in web mode: the screen lists the company's NFC-e in the ERP not yet authorised.
    ''' </summary>
    <Fact>
    Public Sub NFCePendentes_ListaAsNotasNaoAutorizadasDoERP()
        Erp.EntraWeb()
        Dim Mensagem As String = ""
        Dim Notas As New List(Of String)
        Using Respostas As New Dialogos
            Respostas.Quando(Of frmNFCePendentes)(Sub(f)
                                                      ' The screen's summary text, taken from its single
                                                      ' Panel's single Label.
                                                      Mensagem = f.Controls.OfType(Of Panel).Single().Controls.OfType(Of Label).Single().Text
                                                      For Each Linha As DataGridViewRow In f.Controls.OfType(Of DataGridView).Single().Rows
                                                          ' Each grid row gives its note number and customer
                                                          ' name.
                                                          Notas.Add(Linha.Cells("NumeroNota").Value & " " & Linha.Cells("Cliente").Value)
                                                      Next
                                                      f.Close()
                                                  End Sub)
            Using Venda As New frmVenda
                Venda.Show()
                Campo(Of ToolStripButton)(Venda, "tsbNFCePendentes").PerformClick()
            End Using
            Assert.Empty(Respostas.Erros)
        End Using
        Assert.Equal("1 NFC-e pendente(s).", Mensagem)
        ' Of the two seeded notes, only 71 has an empty NFeProtocoloEnvio, so note 70, with '141',
        ' is not listed.
        Assert.Equal({"71 Maria Souza"}, Notas)
    End Sub

    ''' <summary>
    ''' The operator's release (asked before a pending pre-sale is deleted) checks the salesperson's
    ''' password in the ERP: a wrong one is refused with the screen's message, the right one releases.
    ''' </summary>
    <Fact>
    Public Sub Operador_ConfereASenhaDoVendedorNoERP()
        Erp.EntraWeb()
        Using Respostas As New Dialogos
            Using Operador As New frmOperador
                Operador.Show()
                ' Salesperson 1 is the seeded one, with password 4321.
                Campo(Of ComboBox)(Operador, "cmbVendedores").SelectedValue = 1
                ' The wrong password comes first. It must be refused with a message, and then the
                ' right one must release in the same open screen.
                For Each Senha In {"1111", "4321"}
                    Campo(Of TextBox)(Operador, "txtSenha").Text = Senha
                    Operador.GetType().GetMethod("btnEntrar_Click", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(Operador, {Operador, EventArgs.Empty})
                Next
                ' Checked after both tries, so it shows that the refusal did not stop the later
                ' release.
                Assert.Equal((True, 1), (Operador.Liberado, Operador.CodVendedor))
            End Using
            Assert.Empty(Respostas.Erros)
            ' Exactly one message, the one for the wrong password.
            Assert.Equal({"Senha Inválida! Verifique."}, Respostas.Mensagens)
        End Using
    End Sub

    ''' <summary>
    ''' The sale screen's Sync of a terminal on its own database (Rede 1): Receive brings the ERP's
    ''' users, products, prices (the terminal's price of the same code replaced, a new one added),
    ''' customers and natures (an empty EmiteNota at the terminal's default) into the local database;
    ''' Send records the terminal's till opening and finished sale in the ERP and marks them sent.
    ''' </summary>
    <Fact>
    Public Sub Sincronizacao_RecebeOCadastroDoERPEEnviaAVendaEOCaixa()
        Dim Db = Erp.DbLocal()
        Terminal.Configura(Erp.Servidor, Erp.Local, Sub(c)
                                                             c.URLWebService = Erp.Servicos.UrlAlvoLin
                                                             c.CodTabelaPreco = 1
                                                         End Sub)
        ' Local rows the test checks. Price 1 at 20 will be replaced by the ERP's 25.50. The till,
        ' with its GUID and not yet integrated, and pre-sale 950 (IDVenda A7, total 51, Integrado
        ' 0) are to be sent.
        For Each Comando In {"Insert Into TAB_Usuarios (Cod, Login, Senha, Ativo) Values (1, 'caixa', '123', 1)",
                             "Insert Into TAB_ProdutosPrecos (Cod, CodProdutosPrecosTipos, CodProdutos, CodEmpresas, Preco) Values (1, 1, 10, 1, 20)",
                             "Insert Into TAB_FinanceiroBancosCaixaFechamento (IDGuid, CodEmpresas, CodBancos, DataAbertura, HoraAbertura, CodUsuariosCriacao, DataCriacao, Status, IntegradoAbertura, IntegradoFechamento) " &
                             "Values ('0f8fad5b-d9cb-469f-a165-70867728950e', 1, 3, getdate(), '08:00', 2, getdate(), 1, 0, 0)",
                             "Insert Into TAB_PreVenda (Cod, CodNaturezaOperacao, CodClientes, CodFuncionarios, Emitido, Integrado, NumeroControle, CodEmpresas, CodTerminal, Data, IDVenda, CodFinanceiroBancosCaixaFechamento) " &
                             "Values (950, 1, 2, 1, 1, 0, 78, 1, 1, getdate(), 'A7', 1)",
                             "Insert Into TAB_PreVendaItens (Cod, CodProdutos, Quantidade, Preco, CodPreVenda, Total) Values (950, 10, 2, 25.5, 950, 51)"}
            Dim Retorno = Db.ExecutaSQLDBLocal(Comando)
            Assert.True(Retorno = "", Comando & ": " & Retorno)
        Next
        ' The user has to be accepted from the local table before the sale screen opens. An empty
        ' return is the success case.
        Assert.Equal("", New MOD_PDV().VerificaUsuario("caixa", "123"))
        Using Respostas As New Dialogos
            Respostas.Quando(Of frmSincronizacao)(Sub(f)
                                                      ' Receive runs before Send, both through the private
                                                      ' click handlers.
                                                      For Each Botao In {"btnIniciarRecebimento_Click", "btnEnvio_Click"}
                                                          f.GetType().GetMethod(Botao, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(f, {f, EventArgs.Empty})
                                                      Next
                                                      f.Close()
                                                  End Sub)
            Using Venda As New frmVenda
                Venda.Show()
                Campo(Of ToolStripButton)(Venda, "tsbSincronizar").PerformClick()
            End Using
            Assert.Empty(Respostas.Erros)
            ' The only message expected is the one at the end of the send.
            Assert.Equal({"Envio concluído!"}, Respostas.Mensagens)
        End Using
        Assert.Equal("Arroz 5kg", Db.PegaCampo("TAB_Produtos", "Descricao", "10"))
        Dim Precos = Db.ConsultaSQLDataSet("SELECT Cod, Preco FROM TAB_ProdutosPrecos ORDER BY Cod").Tables(0).Rows.Cast(Of DataRow)
        ' Price 1 now has the ERP's 25.5 instead of the local 20, and price 2 at 8 was added.
        Assert.Equal({(1, 25.5D), (2, 8D)}, Precos.Select(Function(r) (CInt(r("Cod")), CDec(r("Preco")))))
        ' Nature 2 was seeded in the ERP without EmiteNota, yet it arrives locally as True.
        Assert.Equal("True", Db.PegaCampo("TAB_NaturezaOperacao", "EmiteNota", "2"))
        Assert.Equal("Maria Souza", Db.PegaCampo("TAB_Clientes", "Descricao", "2"))
        Assert.Equal("caixa", Db.PegaCampo("TAB_Usuarios", "Login", "1"))
        Dim ErpDb = Erp.Db()
        ' The ERP's code for the till is found by the GUID the local row carried.
        Dim Caixa = ErpDb.PegaCampo("TAB_FinanceiroBancosCaixaFechamento", "Cod", "0", "WHERE IDGuid = '0f8fad5b-d9cb-469f-a165-70867728950e'")
        ' The local till, Cod 1, records that ERP code as its sent counterpart.
        Assert.Equal(Caixa, Db.PegaCampo("TAB_FinanceiroBancosCaixaFechamento", "CodSincCaixaFechamentoERP", "1"))
        Assert.Equal("2", ErpDb.PegaCampo("TAB_SincVendas", "CodClientes", "A7", "", "", "IDVenda"))
        ' The invariant culture gives "51.00" whatever the current culture's decimal separator is.
        Assert.Equal("51.00", CDec(ErpDb.PegaCampo("TAB_SincVendasItens", "Total", "A7", "", "", "IDVenda")).ToString("0.00", Globalization.CultureInfo.InvariantCulture))
        ' After a successful send, the local pre-sale 950 is marked as integrated.
        Assert.Equal("1", Db.PegaCampo("TAB_PreVenda", "Integrado", "950"))
    End Sub

End Class
