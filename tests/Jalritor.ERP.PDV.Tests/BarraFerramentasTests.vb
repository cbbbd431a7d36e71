Imports System.Drawing
Imports System.Reflection
Imports Jalritor.ERP.PDV

''' <summary>
''' The sale screen's toolbar after login: each button opens its screen, which is driven through
''' its handlers.
''' </summary>
Public Class BarraFerramentasTests
    Implements IClassFixture(Of TerminalComBanco)

    ''' <summary>
    ''' One logged-in terminal with its database is shared by every test in the class. This is why
    ''' the tests insert rows with distinct Cod values (900, 901/902, 960).
    ''' </summary>
    Private ReadOnly Banco As TerminalComBanco

    Public Sub New(Banco As TerminalComBanco)
        Me.Banco = Banco
    End Sub

    ''' <summary>
    ''' A handler called as its control raises it (a button on a tab page not shown ignores
    ''' PerformClick).
    ''' </summary>
    Private Shared Sub Chama(Tela As Form, Metodo As String, Optional e As EventArgs = Nothing)
        ' GetMethod with NonPublic and Instance finds the form's private handler. It is invoked
        ' with the form as sender and EventArgs.Empty unless e is given.
        Tela.GetType().GetMethod(Metodo, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(Tela, {Tela, If(e, EventArgs.Empty)})
    End Sub

    ''' <summary>
    ''' Carries the Enter character and is reused wherever a key-press handler must see Enter.
    ''' </summary>
    Private Shared ReadOnly Enter As New KeyPressEventArgs(ChrW(Keys.Enter))

    ''' <summary>
    ''' Logs in, opens the sale screen and presses the toolbar button; Acao runs on the screen of
    ''' type T it opens, which is closed afterwards if Acao left it open.
    ''' </summary>
    Private Function Botao(Of T As Form)(Respostas As Dialogos, Nome As String, Acao As Action(Of T), Optional Ajuste As Action(Of Entidades.Configuracoes) = Nothing) As frmVenda
        ' Entra runs before frmVenda is created, so Ajuste's settings are in place when the sale
        ' screen loads.
        Banco.Entra(Ajuste)
        Dim Venda As New frmVenda
        Venda.Show()
        ' The action is registered before the click because the click itself opens T.
        Respostas.Quando(Of T)(Sub(f)
                                   Try
                                       Acao(f)
                                   Finally
                                       ' Finally closes the screen even when Acao throws, but only
                                       ' if Acao did not already close or dispose it.
                                       If Not f.IsDisposed AndAlso f.Visible Then f.Close()
                                   End Try
                               End Sub)
        ' PerformClick works here because the toolbar belongs to the visible sale screen.
        Campo(Of ToolStripButton)(Venda, Nome).PerformClick()
        Return Venda
    End Function

    ''' <summary>
    ''' F10: the customer pop-up searches by name, a click picks the customer for the sale; an
    ''' unknown name gives the pop-up's message.
    ''' </summary>
    <Fact>
    Public Sub Clientes_EscolheOClienteDaVenda()
        Using Respostas As New Dialogos
            Using Venda = Botao(Of frmPopUpClientes)(Respostas, "tsbClientes", Sub(f)
                                                                                   ' An unknown name is searched first to produce the
                                                                                   ' message, then "Maria", and the click on cell (0,
                                                                                   ' 0) picks the first row found.
                                                                                   Campo(Of TextBox)(f, "txtDescricao").Text = "Ninguem"
                                                                                   Chama(f, "txtDescricao_KeyPress", Enter)
                                                                                   Campo(Of TextBox)(f, "txtDescricao").Text = "Maria"
                                                                                   Chama(f, "txtDescricao_KeyPress", Enter)
                                                                                   Chama(f, "dgwClientes_CellClick", New DataGridViewCellEventArgs(0, 0))
                                                                               End Sub)
                Assert.Empty(Respostas.Erros)
                ' Only the unknown-name search shows a message. The successful pick shows none.
                Assert.Equal({"Erro: Cliente Não Encontrado!, Verifique."}, Respostas.Mensagens)
                Assert.Equal("2", Campo(Of Label)(Venda, "lblCodCliente").Text)
                Assert.Equal("Maria Souza", Campo(Of Label)(Venda, "lblCliente").Text)
            End Using
        End Using
        ' The pick must survive the sale screen being closed: the sale file read back through
        ' Entidades.Serializacao holds customer 2.
        Dim Venda2 As New Entidades.Venda
        Entidades.Serializacao(Of Entidades.Venda).Deserialize(Venda2, Entidades.Enumerados.pathArquivo.Venda)
        Assert.Equal(2, Venda2.CodClientes)
    End Sub

    ''' <summary>
    ''' Settings: a colour picked shows in its sample and, once saved, on the sale screen; the TEF
    ''' type, a Windows printer (its list enabled) and the message are written to Configuracao.xml.
    ''' </summary>
    <Fact>
    Public Sub Configuracoes_GravaCorTEFEMensagem()
        Using Respostas As New Dialogos
            ' These values are captured while the screen is open and asserted after Botao returns,
            ' when the screen has been closed.
            Dim Amostra As Color, PainelLinx, ListaImpressoras As Boolean
            Using Venda = Botao(Of frmConfiguracoes)(Respostas, "tsbConfig", Sub(f)
                                                                                 Campo(Of ComboBox)(f, "cmbCor1").SelectedItem = "LightYellow"
                                                                                 Amostra = Campo(Of PictureBox)(f, "picCor1").BackColor
                                                                                 Campo(Of RadioButton)(f, "rbtTipoTEFLinx").Checked = True
                                                                                 ' Checks that the TEF choice enables the IP field
                                                                                 ' and disables the folder field.
                                                                                 PainelLinx = Campo(Of TextBox)(f, "txtIPServidorTEF").Enabled AndAlso Not Campo(Of TextBox)(f, "txtDiretorioTEF").Enabled
                                                                                 Campo(Of TextBox)(f, "txtMensagemPDV").Text = "Boas compras"
                                                                                 Campo(Of RadioButton)(f, "rbtImpressoraWindows").Checked = True
                                                                                 ' Choosing the Windows printer must enable the
                                                                                 ' printer list.
                                                                                 ListaImpressoras = Campo(Of ComboBox)(f, "cmbImpressoraNFCe").Enabled
                                                                                 ' btnOK saves, which produces the single success
                                                                                 ' message asserted below.
                                                                                 Campo(Of Button)(f, "btnOK").PerformClick()
                                                                             End Sub)
                Assert.Empty(Respostas.Erros)
                Assert.Equal({"Configurações gravadas com sucesso!"}, Respostas.Mensagens)
                Assert.Equal(Color.LightYellow.ToArgb, Amostra.ToArgb)
                Assert.True(PainelLinx)
                Assert.True(ListaImpressoras)
                ' The saved colour must already be applied to the open sale screen, not only
                ' written to the file.
                Assert.Equal(Color.LightYellow.ToArgb, Venda.BackColor.ToArgb)
            End Using
        End Using
        Dim Conf = New MOD_PDV().Configuracao
        ' The four saved values are read back through a new MOD_PDV and compared as one tuple.
        Assert.Equal(("LightYellow", 4, "Boas compras", Jalritor.NF_e.ModeloImpressora_NFCE.ImpressoraTermicaWindows), (Conf.Cor1, Conf.TipoTEF, Conf.MensagemPDV, Conf.ModeloImpressora))
        ' Saving must not change the database name the fixture set.
        Assert.Equal(Banco.BaseDados, Conf.BaseDados)
    End Sub

    ''' <summary>
    ''' Settings, numbering grid: a numbering needs company, model and series; one added shows in
    ''' the grid and is kept in the database.
    ''' </summary>
    <Fact>
    Public Sub Configuracoes_NumeracaoDasNotas()
        Using Respostas As New Dialogos
            Dim Linhas As Integer
            Using Venda = Botao(Of frmConfiguracoes)(Respostas, "tsbConfig", Sub(f)
                                                                                 ' The first click, with empty fields, gives the
                                                                                 ' message and adds no row.
                                                                                 Chama(f, "btnAdicionarNumeracoes_Click")
                                                                                 Campo(Of TextBox)(f, "txtNumeracoesCodEmpresas").Text = "1"
                                                                                 Campo(Of TextBox)(f, "txtNumeracoesModelo").Text = "65"
                                                                                 Campo(Of TextBox)(f, "txtNumeracoesSerie").Text = "2"
                                                                                 Chama(f, "btnAdicionarNumeracoes_Click")
                                                                                 ' The grid's placeholder new row is excluded from
                                                                                 ' the count.
                                                                                 Linhas = Campo(Of DataGridView)(f, "dgwNumeracoes").Rows.Cast(Of DataGridViewRow).Count(Function(r) Not r.IsNewRow)
                                                                             End Sub)
                Assert.Empty(Respostas.Erros)
                Assert.Equal({"Informe a empresa, o modelo e a série da numeração."}, Respostas.Mensagens)
                Assert.Equal(1, Linhas)
            End Using
        End Using
        ' The numbering must be written to TAB_ConfiguradorNumeracoes, not only shown in the grid.
        Assert.Equal("2", Banco.Db().PegaCampo("", "Serie", 0, "", "SELECT Serie FROM TAB_ConfiguradorNumeracoes WHERE CodEmpresas = 1 AND Modelo = '65'", "Cod"))
    End Sub

    ''' <summary>
    ''' Settings, scale file: the products sold by weight go to ITENSMGV.TXT in the folder given; no
    ''' folder gives the screen's message.
    ''' </summary>
    <Fact>
    Public Sub Configuracoes_ArquivoDaBalanca()
        ' A unique temporary folder receives ITENSMGV.TXT and is deleted in Finally.
        Dim Pasta = IO.Path.Combine(IO.Path.GetTempPath(), "balanca-" & Guid.NewGuid().ToString("N"))
        IO.Directory.CreateDirectory(Pasta)
        Try
            Using Respostas As New Dialogos
                Using Venda = Botao(Of frmConfiguracoes)(Respostas, "tsbConfig", Sub(f)
                                                                                     Campo(Of TextBox)(f, "txtBalancaCaminhoArquivo").Text = ""
                                                                                     Chama(f, "btnGeraArquivoBalanca_Click")
                                                                                     Campo(Of TextBox)(f, "txtBalancaCaminhoArquivo").Text = Pasta
                                                                                     Chama(f, "btnGeraArquivoBalanca_Click")
                                                                                 End Sub)
                    Assert.Empty(Respostas.Erros)
                    ' The second message gives the product count and the full path, joined the
                    ' same way as Path.Combine.
                    Assert.Equal({"Informe a pasta do arquivo da balança.", "1 produto(s) gravado(s) em " & IO.Path.Combine(Pasta, "ITENSMGV.TXT")}, Respostas.Mensagens)
                End Using
            End Using
            ' The file must hold exactly this one line, which corresponds to the single product
            ' counted in the message.
            Assert.Equal({"010000011000800000Feijao 1kg               "}, IO.File.ReadAllLines(IO.Path.Combine(Pasta, "ITENSMGV.TXT")))
        Finally
            IO.Directory.Delete(Pasta, True)
        End Try
    End Sub

    ''' <summary>
    ''' Till: with the till control the button opens the till screen; the till is opened with its
    ''' starting value and then closed, in the local database.
    ''' </summary>
    <Fact>
    Public Sub Caixa_AbreEFechaOCaixa()
        Using Respostas As New Dialogos
            ' The value screen opened by the open-till button gets a starting value of 100,00.
            Respostas.Quando(Of frmCaixaValores)(Sub(f)
                                                     Campo(Of TextBox)(f, "txtValor").Text = "100,00"
                                                     Chama(f, "btnAdicionar_Click")
                                                 End Sub)
            Dim Aberto As Integer
            Using Venda = Botao(Of frmCaixa)(Respostas, "tsbFechamentoCaixa", Sub(f)
                                                                                  Chama(f, "btnAbrirCaixa_Click")
                                                                                  ' Read between opening and closing, the open-till
                                                                                  ' bank code must be set.
                                                                                  Aberto = New MOD_PDV().Configuracao.CodBancosCaixaAberto
                                                                                  Chama(f, "btnFecharCaixa_Click")
                                                                              End Sub)
                Assert.Empty(Respostas.Erros)
                ' The confirmation question is recorded among the messages, and the close goes
                ' ahead.
                Assert.Equal({"Caixa aberto com sucesso!", "Confirma o fechamento do caixa?", "Caixa fechado com sucesso!"}, Respostas.Mensagens)
                Assert.True(Aberto > 0)
                ' Closing resets the open-till bank code to 0.
                Assert.Equal(0, New MOD_PDV().Configuracao.CodBancosCaixaAberto)
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' Till withdrawal: on a till opened with 100,00, a withdrawal of 30,00 prints its receipt on the
    ''' terminal's printer (the ESC/POS model has it printed rather than shown).
    ''' </summary>
    <Fact>
    Public Sub Caixa_SangriaImprimeOComprovante()
        ' The withdrawal receipt is set to one copy directly in the local database. The empty
        ' return is the success value that ExecutaSQLDBLocal gives here.
        Assert.Equal("", Banco.Db().ExecutaSQLDBLocal("Update TAB_ConfiguradorGeral Set NumeroViasSangria = 1 Where Cod = 1"))
        Using Respostas As New Dialogos
            Respostas.Quando(Of frmCaixaValores)(Sub(f)
                                                     Campo(Of TextBox)(f, "txtValor").Text = "100,00"
                                                     Chama(f, "btnAdicionar_Click")
                                                 End Sub, "Informe o valor inicial do caixa")
            ' The second argument ties each action to its prompt: the opening-value screen gets
            ' 100,00, and the withdrawal screen gets 30,00 in cash.
            Respostas.Quando(Of frmCaixaValores)(Sub(f)
                                                     Campo(Of TextBox)(f, "txtValor").Text = "30,00"
                                                     Campo(Of RadioButton)(f, "rbtDinheiro").Checked = True
                                                     Chama(f, "btnAdicionar_Click")
                                                 End Sub, "Informe o valor da sangria")
            ' Impresso returns what was printed while the code inside it ran, including the till
            ' closing.
            Dim Texto = ImpressaoTests.Impresso(Sub()
                                                    Using Venda = Botao(Of frmCaixa)(Respostas, "tsbFechamentoCaixa", Sub(f)
                                                                                                                          Chama(f, "btnAbrirCaixa_Click")
                                                                                                                          Chama(f, "btnSangria_Click")
                                                                                                                          Chama(f, "btnFecharCaixa_Click")
                                                                                                                      End Sub, Sub(c)
                                                                                                                                   c.ImpressoraNFCe = "PDF"
                                                                                                                                   c.ModeloImpressora = Jalritor.NF_e.ModeloImpressora_NFCE.ESCPOS
                                                                                                                               End Sub)
                                                    End Using
                                                End Sub)
            Assert.Empty(Respostas.Erros)
            Assert.Contains("Sangria realizado com sucesso!", Respostas.Mensagens)
            ' Value, company, its CNPJ and cash (0) on the receipt, with the till's bank.
            Assert.Contains("| 30,00 | | Loja | 11222333000181 | 0 |", Texto)
            Assert.Contains("Caixa PDV", Texto)
        End Using
    End Sub

    ''' <summary>
    ''' Delivery: the one emitted sale not yet delivered is picked with its items when the screen
    ''' opens; confirming marks it delivered, and confirming again, with none left, gives the
    ''' screen's message.
    ''' </summary>
    <Fact>
    Public Sub Entrega_MarcaAVendaEntregue()
        Dim Db = Banco.Db()
        ' Sale 900 is emitted and not delivered, with one item, so the delivery screen picks it
        ' when it opens.
        For Each Comando In {"Insert Into TAB_PreVenda (Cod, CodNaturezaOperacao, CodClientes, CodFuncionarios, Emitido, NumeroControle, CodEmpresas, CodTerminal) Values (900, 1, 2, 1, 1, 77, 1, 1)",
                             "Insert Into TAB_PreVendaItens (Cod, CodProdutos, Quantidade, Preco, CodPreVenda, Total) Values (900, 11, 1, 8, 900, 8)"}
            Dim Retorno = Db.ExecutaSQLDBLocal(Comando)
            Assert.True(Retorno = "", Retorno)
        Next
        Using Respostas As New Dialogos
            Dim Cupons, Itens As Integer
            Using Venda = Botao(Of frmEntrega)(Respostas, "tsbEntrega", Sub(f)
                                                                            ' The counts are read before confirming, while the
                                                                            ' picked sale and its items are still shown.
                                                                            Cupons = Campo(Of DataGridView)(f, "dgwCupons").Rows.Count
                                                                            Itens = Campo(Of DataGridView)(f, "dgwItens").Rows.Count
                                                                            Chama(f, "btnConfirmar_Click")
                                                                            ' The second confirm finds no sale left and gives
                                                                            ' the error message.
                                                                            Chama(f, "btnConfirmar_Click")
                                                                        End Sub)
                Assert.Empty(Respostas.Erros)
                Assert.Equal({"Entrega registrada com sucesso!", "Erro: Nenhuma venda selecionada! Verifique."}, Respostas.Mensagens)
                Assert.Equal((1, 1), (Cupons, Itens))
            End Using
        End Using
        ' The first confirm must have stored 'S' in Entregue.
        Assert.Equal("S", Db.PegaCampo("TAB_PreVenda", "Entregue", "900"))
    End Sub

    ''' <summary>
    ''' Delivery of one of two sales: the sale left is picked with its items shown, so Confirm
    ''' marks a sale the operator sees.
    ''' </summary>
    <Fact>
    Public Sub Entrega_AVendaQueSobraMostraOsItens()
        Dim Db = Banco.Db()
        For Each Comando In {"Insert Into TAB_PreVenda (Cod, CodNaturezaOperacao, CodClientes, CodFuncionarios, Emitido, NumeroControle, CodEmpresas, CodTerminal) Values (901, 1, 2, 1, 1, 78, 1, 1)",
                             "Insert Into TAB_PreVenda (Cod, CodNaturezaOperacao, CodClientes, CodFuncionarios, Emitido, NumeroControle, CodEmpresas, CodTerminal) Values (902, 1, 2, 1, 1, 79, 1, 1)",
                             "Insert Into TAB_PreVendaItens (Cod, CodProdutos, Quantidade, Preco, CodPreVenda, Total) Values (901, 11, 1, 8, 901, 8)",
                             "Insert Into TAB_PreVendaItens (Cod, CodProdutos, Quantidade, Preco, CodPreVenda, Total) Values (902, 11, 1, 8, 902, 8)"}
            Dim Retorno = Db.ExecutaSQLDBLocal(Comando)
            Assert.True(Retorno = "", Retorno)
        Next
        Using Respostas As New Dialogos
            Dim Itens As Integer
            Using Venda = Botao(Of frmEntrega)(Respostas, "tsbEntrega", Sub(f)
                                                                            ' Clicking the first row picks one sale and the
                                                                            ' confirm marks it. The other sale is then picked on
                                                                            ' its own with its item shown.
                                                                            Chama(f, "dgwCupons_CellClick", New DataGridViewCellEventArgs(0, 0))
                                                                            Chama(f, "btnConfirmar_Click")
                                                                            Itens = Campo(Of DataGridView)(f, "dgwItens").Rows.Count
                                                                            Chama(f, "btnConfirmar_Click")
                                                                        End Sub)
                Assert.Empty(Respostas.Erros)
                Assert.Equal(1, Itens)
            End Using
        End Using
        ' Both sales end up delivered: one through the click and one through the automatic pick.
        Assert.Equal(("S", "S"), (CStr(Db.PegaCampo("TAB_PreVenda", "Entregue", "901")), CStr(Db.PegaCampo("TAB_PreVenda", "Entregue", "902"))))
    End Sub

    ''' <summary>
    ''' Pending NFC-e: the screen lists the terminal's notes not yet authorised (none here).
    ''' </summary>
    <Fact>
    Public Sub NFCePendentes_ListaAsNotasDoTerminal()
        Using Respostas As New Dialogos
            Dim Mensagem As String = ""
            ' Single fails unless the screen has exactly one Panel holding exactly one Label,
            ' which must show the empty-list text.
            Using Venda = Botao(Of frmNFCePendentes)(Respostas, "tsbNFCePendentes", Sub(f) Mensagem = f.Controls.OfType(Of Panel).Single().Controls.OfType(Of Label).Single().Text)
                Assert.Empty(Respostas.Erros)
                Assert.Empty(Respostas.Mensagens)
                Assert.Equal("Nenhuma NFC-e pendente.", Mensagem)
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' Cash drawer: the drawer command goes to the configured receipt printer (the Bematech
    ''' MP-2032 stand-in writes what it receives to IMPRESSORA_ARQUIVO).
    ''' </summary>
    <Fact>
    Public Sub Gaveta_AbrePelaImpressora()
        Dim Spool = IO.Path.Combine(IO.Path.GetTempPath(), "gaveta-" & Guid.NewGuid().ToString("N") & ".txt")
        ' The variable is cleared in Finally so later tests do not write to this file.
        Environment.SetEnvironmentVariable("IMPRESSORA_ARQUIVO", Spool)
        Try
            Using Respostas As New Dialogos
                Banco.Entra(Sub(c) c.ModeloImpressora = CType(1, Jalritor.NF_e.ModeloImpressora_NFCE))
                Using Venda As New frmVenda
                    Venda.Show()
                    ' The drawer button opens no screen, so it is clicked directly, without Botao.
                    Campo(Of ToolStripButton)(Venda, "tsbAbreGaveta").PerformClick()
                    Assert.Empty(Respostas.Erros)
                    ' Any message shown is joined into the failure text.
                    Assert.True(Respostas.Mensagens.Count = 0, String.Join("|", Respostas.Mensagens))
                End Using
            End Using
            Assert.Contains("[comando 3 bytes]", IO.File.ReadAllText(Spool))
        Finally
            Environment.SetEnvironmentVariable("IMPRESSORA_ARQUIVO", Nothing)
            IO.File.Delete(Spool)
        End Try
    End Sub

    ''' <summary>
    ''' Settings, SAT signature: generating it needs the ERP's service (unreachable here), and
    ''' associating it needs a terminal that uses the SAT (a SAT model set); each refusal is the
    ''' code's message.
    ''' </summary>
    <Fact>
    Public Sub Configuracoes_AssinaturaSAT()
        Using Respostas As New Dialogos
            Using Venda = Botao(Of frmConfiguracoes)(Respostas, "tsbConfig", Sub(f)
                                                                                 ' Ajuste set a SAT model at login, so generating
                                                                                 ' gets past the SAT check and fails on the
                                                                                 ' connection. The model is then cleared and saved,
                                                                                 ' so associating refuses on the SAT check.
                                                                                 Chama(f, "btnGerarAssinaturaAC_Click")
                                                                                 Dim Conf = New MOD_PDV().Configuracao
                                                                                 Conf.ModeloSat = ""
                                                                                 Call New MOD_PDV().SalvaConfiguracao(Conf)
                                                                                 Chama(f, "btnAssociarAssinaturaAC_Click")
                                                                             End Sub, Sub(c) c.ModeloSat = "Emulador")
                Assert.Empty(Respostas.Erros)
                ' The messages come in that order: the connection error from generating, then the
                ' SAT refusal from associating.
                Assert.Equal({"Erro: Não foi possível efetuar a conexão com o servidor", "Erro: PDV não configurado para usar o SAT"}, Respostas.Mensagens)
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' Settings, SAT off: generating the AC signature says the PDV does not use the SAT, as
    ''' associating it does.
    ''' </summary>
    <Fact>
    Public Sub Configuracoes_AssinaturaACSemSAT()
        Using Respostas As New Dialogos
            Using Venda = Botao(Of frmConfiguracoes)(Respostas, "tsbConfig", Sub(f)
                                                                                 ' Without Ajuste the terminal has no SAT model, so
                                                                                 ' both buttons refuse with the same message.
                                                                                 Chama(f, "btnGerarAssinaturaAC_Click")
                                                                                 Chama(f, "btnAssociarAssinaturaAC_Click")
                                                                             End Sub)
                Assert.Empty(Respostas.Erros)
                Assert.Equal({"Erro: PDV não configurado para usar o SAT", "Erro: PDV não configurado para usar o SAT"}, Respostas.Mensagens)
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' Promotions: the toolbar's buttons show (an image, or their text) inside the screen and clear of
    ''' the logo; the promotions button lists the active rules with their product group and product.
    ''' </summary>
    <Fact>
    Public Sub Promocoes_ListaAsRegrasAtivas()
        Using Respostas As New Dialogos
            Dim Linha As String = ""
            Using Venda = Botao(Of frmPromocoesAtivas)(Respostas, "tsbPromocoes", Sub(f)
                                                                                      Dim Grade = Campo(Of DataGridView)(f, "dgwConsulta")
                                                                                      ' The first row's product group and product are
                                                                                      ' joined with a space.
                                                                                      Linha = Grade.Rows(0).Cells("GrupoProdutos").Value & " " & Grade.Rows(0).Cells("Produto").Value
                                                                                  End Sub)
                Assert.Empty(Respostas.Erros)
                Assert.Equal("Vestuario Camiseta", Linha)
                Dim Barra = Campo(Of ToolStrip)(Venda, "ToolStrip1"), Logo = Campo(Of PictureBox)(Venda, "picLogoEvvavex")
                ' Every toolbar item must lie inside the form's client area and must not overlap
                ' the logo. It must either be text-only or have an image whose pixel (8, 8) is not
                ' fully transparent. The item's name is the failure text.
                Assert.All(Barra.Items.Cast(Of ToolStripItem), Sub(i) Assert.True(Venda.RectangleToScreen(Venda.ClientRectangle).Contains(Barra.RectangleToScreen(i.Bounds)) AndAlso
                                                                                 Not Logo.RectangleToScreen(Logo.ClientRectangle).IntersectsWith(Barra.RectangleToScreen(i.Bounds)) AndAlso
                                                                                 (i.DisplayStyle = ToolStripItemDisplayStyle.Text OrElse CType(i.Image, Bitmap).GetPixel(8, 8).A > 0), i.Name))
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' Pending coupons: the list is as wide as its columns; a pre-sale picked from it becomes the
    ''' sale on the sale screen.
    ''' </summary>
    <Fact>
    Public Sub CuponsPendentes_AbreAPreVendaNaVenda()
        Dim Db = Banco.Db()
        ' Pre-sale 960 is not emitted and not integrated and is dated now, with one item of 3 × 8
        ' = 24.
        For Each Comando In {"Insert Into TAB_PreVenda (Cod, CodNaturezaOperacao, CodClientes, CodFuncionarios, Emitido, Integrado, NumeroControle, CodEmpresas, CodTerminal, Data) Values (960, 1, 2, 1, 0, 0, 79, 1, 1, getdate())",
                             "Insert Into TAB_PreVendaItens (Cod, CodProdutos, Quantidade, Preco, CodPreVenda, Total) Values (960, 11, 3, 8, 960, 24)"}
            Dim Retorno = Db.ExecutaSQLDBLocal(Comando)
            Assert.True(Retorno = "", Retorno)
        Next
        Using Respostas As New Dialogos
            Dim Largura As Integer
            Using Venda = Botao(Of frmCuponsPendentes)(Respostas, "tsbCuponsPendentes", Sub(f)
                                                                                          Largura = Campo(Of DataGridView)(f, "dgwCupons").Width
                                                                                          ' A content click on the first row loads that
                                                                                          ' pre-sale into the sale screen.
                                                                                          Chama(f, "dgwCupons_CellContentClick", New DataGridViewCellEventArgs(0, 0))
                                                                                      End Sub)
                Assert.Empty(Respostas.Erros)
                ' The grid is wider than 500 pixels, with the width in the failure text.
                Assert.True(Largura > 500, "grid " & Largura)
                Dim Itens = Campo(Of DataGridView)(Venda, "dgwVenda").Rows.Cast(Of DataGridViewRow).ToList
                ' The sale screen's only row shows product 11 with a total of "24,00".
                Assert.Equal(("11", "24,00"), (CStr(Itens.Single().Cells("Codigo").Value), CStr(Itens.Single().Cells("Total").Value)))
            End Using
        End Using
        ' Opening the pre-sale on the sale screen marks it VendaReservada.
        Assert.True(CBool(Db.PegaCampo("TAB_PreVenda", "VendaReservada", "960")))
    End Sub

End Class
