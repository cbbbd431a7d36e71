Imports System.Reflection
Imports Jalritor.ERP.PDV

''' <summary>
''' Finishing the sale in frmVendaFechamento, opened from the sale screen's Finish button.
''' </summary>
Public Class FechamentoTests
    Implements IClassFixture(Of TerminalComBanco)

    ''' <summary>
    ''' As a class fixture, one TerminalComBanco is shared by every test here, so rows written by
    ''' one test stay for the next.
    ''' </summary>
    Private ReadOnly Banco As TerminalComBanco

    Public Sub New(Banco As TerminalComBanco)
        Me.Banco = Banco
    End Sub

    ''' <summary>
    ''' Calls a private event handler by name, with the form as sender and EventArgs.Empty when no
    ''' argument is given; a wrong name leaves GetMethod with Nothing and the call fails with a
    ''' NullReferenceException.
    ''' </summary>
    Private Shared Sub Chama(Tela As Form, Metodo As String, Optional e As EventArgs = Nothing)
        Tela.GetType().GetMethod(Metodo, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(Tela, {Tela, If(e, EventArgs.Empty)})
    End Sub

    ''' <summary>
    ''' The handler name is built from the form's type, so a frmVendaFechamento gets
    ''' frmVendaFechamento_KeyDown; calling it directly does not depend on which control has focus.
    ''' </summary>
    Private Shared Sub Tecla(Tela As Form, Tecla As Keys)
        Chama(Tela, Tela.GetType().Name & "_KeyDown", New KeyEventArgs(Tecla))
    End Sub

    ''' <summary>
    ''' A sale of 2 x 25,50 on the sale screen, then Finish: Acao runs on the closing screen.
    ''' </summary>
    Private Function Fecha(Respostas As Dialogos, Acao As Action(Of frmVendaFechamento), Optional Ajuste As Action(Of Entidades.Configuracoes) = Nothing) As frmVenda
        ' Entra runs before the sale screen is created, so the screen is built under whatever
        ' settings Ajuste applies.
        Banco.Entra(Ajuste)
        Dim Venda As New frmVenda
        ' Show, not ShowDialog, keeps the test in control while the screen's controls are filled
        ' in.
        Venda.Show()
        Campo(Of TextBox)(Venda, "txtProduto").Text = "10"
        ' Enter is delivered through the key-press handler, which takes product 10 before the
        ' quantity of 2 is typed; at 25,50 each the sale totals 51,00.
        Chama(Venda, "txtProduto_KeyPress", New KeyPressEventArgs(ChrW(Keys.Enter)))
        Campo(Of TextBox)(Venda, "txtQuantidade").Text = "2"
        Campo(Of Button)(Venda, "btnAdicionar").PerformClick()
        ' The rule must exist before the click, because the click opens the closing screen as a
        ' modal window and only returns once it closes. Finally closes a screen that Acao left
        ' open, so the click returns at once instead of after Dialogos' time limit.
        Respostas.Quando(Of frmVendaFechamento)(Sub(f)
                                                    Try
                                                        Acao(f)
                                                    Finally
                                                        If f.Visible Then f.Close()
                                                    End Try
                                                End Sub)
        Campo(Of Button)(Venda, "btnFinalizaVenda").PerformClick()
        Return Venda
    End Function

    ''' <summary>
    ''' The pre-sale just recorded: header, items and titles.
    ''' </summary>
    Private Function PreVenda() As (Cabecalho As DataRow, Itens As DataTable, Titulos As DataTable)
        Dim Db = Banco.Db()
        ' The fixture's database builds up across tests, so the highest Cod is the pre-sale that
        ' the current test just recorded.
        Dim Cabecalho = Db.ConsultaSQLDataSet("SELECT TOP 1 * FROM TAB_PreVenda ORDER BY Cod DESC").Tables(0).Rows(0)
        ' Items are ordered by Cod and titles by date then Cod, so the tuple comparisons below see
        ' the rows in a stable order.
        Return (Cabecalho, Db.ConsultaSQLDataSet("SELECT * FROM TAB_PreVendaItens WHERE CodPreVenda = @Cod ORDER BY Cod", New SqlParameter("@Cod", Cabecalho("Cod"))).Tables(0),
                Db.ConsultaSQLDataSet("SELECT * FROM TAB_PreVendaTitulos WHERE CodPreVenda = @Cod ORDER BY Data, Cod", New SqlParameter("@Cod", Cabecalho("Cod"))).Tables(0))
    End Function

    ''' <summary>
    ''' F6 pays what is missing in cash; F2 records the sale (a terminal of pre-sales only) and the
    ''' sale screen starts a new one.
    ''' </summary>
    <Fact>
    Public Sub Dinheiro_PagaOQueFaltaEGravaAVenda()
        ' Dialogos is created first so its timer is already ticking when the closing screen's
        ' modal loop starts.
        Using Respostas As New Dialogos
            Dim Total, Falta As String
            ' Total and Falta are set inside the modal loop; they can be read afterwards because
            ' Fecha only returns after the closing screen has closed.
            Using Venda = Fecha(Respostas, Sub(f)
                                               Total = Campo(Of Label)(f, "lblValorLiquido").Text
                                               Tecla(f, Keys.F6)
                                               Falta = Campo(Of Label)(f, "lblFalta").Text
                                               Tecla(f, Keys.F2)
                                           End Sub, Sub(c) c.PreVenda = 1)
                ' 2 x 25,50 = 51,00 net; after F6 pays that in cash, nothing is missing.
                Assert.Equal("51,00", Total)
                Assert.Equal("0,00", Falta)
                Assert.Empty(Respostas.Mensagens)
                Assert.Empty(Respostas.Erros)
                Assert.Empty(Respostas.Fechados)
                ' An empty item grid shows that the sale screen started a new sale after
                ' recording.
                Assert.Empty(Campo(Of DataGridView)(Venda, "dgwVenda").Rows)
            End Using
        End Using
        Dim Gravada = PreVenda()
        ' No client was typed on the closing screen, so the header holds client 1.
        Assert.Equal(1, CInt(Gravada.Cabecalho("CodClientes")))
        Dim Item = Gravada.Itens.Rows.Cast(Of DataRow).Single()
        Assert.Equal((10, 2D, 51D), (CInt(Item("CodProdutos")), CDec(Item("Quantidade")), CDec(Item("Total"))))
        ' One title of form 1 for the whole 51,00.
        Assert.Equal({(1, 51D)}, Gravada.Titulos.Rows.Cast(Of DataRow).Select(Function(r) (CInt(r("CodFormasPagamento")), CDec(r("Valor")))))
    End Sub

    ''' <summary>
    ''' A sale paid in cash alone goes on its NFC-e as paid in cash (indicator 0).
    ''' </summary>
    <Fact>
    Public Sub Dinheiro_NFCeIndicaPagamentoAVista()
        Using Respostas As New Dialogos
            Using Venda = Fecha(Respostas, Sub(f)
                                               Tecla(f, Keys.F6)
                                               Tecla(f, Keys.F2)
                                           End Sub, Sub(c) c.Serie2 = "1")
                Assert.Empty(Respostas.Erros)
            End Using
        End Using
        ' The NCM is set after the sale is recorded but before CarregarDados reads product 10; an
        ' empty result means the update succeeded.
        Assert.Equal("", Banco.Db().ExecutaSQLDBLocal("Update TAB_Produtos Set NCM = '10063021' Where Cod = 10"))
        Dim Dados As DataTable = Nothing
        Dim NFCe As New Jalritor.NF_e.Entidade.NFe
        ' Dados starts as Nothing and is filled by reference; the empty string is CarregarDados'
        ' success result for the latest pre-sale.
        Assert.Equal("", New MOD_NFCe31().CarregarDados(Dados, NFCe, CInt(PreVenda().Cabecalho("Cod"))))
        Assert.Equal(0, NFCe.Ide_IndicadorFormaPgto)
    End Sub

    Private Shared Function Rotulo(Tela As Form, Nome As String) As String
        Return Campo(Of Label)(Tela, Nome).Text
    End Function

    ''' <summary>
    ''' An observation with the word Erro in it is recorded with the sale.
    ''' </summary>
    <Fact>
    Public Sub ObservacaoComAPalavraErro_GravaAVenda()
        Using Respostas As New Dialogos
            Using Venda = Fecha(Respostas, Sub(f)
                                               ' The text contains Erro, yet the test expects no
                                               ' message and no error, and it expects the
                                               ' observation stored unchanged.
                                               Campo(Of TextBox)(f, "txtObservacoes").Text = "Erro de troca corrigido"
                                               Tecla(f, Keys.F6)
                                               Tecla(f, Keys.F2)
                                           End Sub, Sub(c) c.PreVenda = 1)
                Assert.Empty(Respostas.Mensagens)
                Assert.Empty(Respostas.Erros)
            End Using
        End Using
        Assert.Equal("Erro de troca corrigido", CStr(PreVenda().Cabecalho("Observacoes")))
    End Sub

    ''' <summary>
    ''' Card (F7) pays what is missing as one card parcel; the sale is recorded with it.
    ''' </summary>
    <Fact>
    Public Sub Cartao_GravaAParcelaDeCartao()
        Using Respostas As New Dialogos
            Using Venda = Fecha(Respostas, Sub(f)
                                               Tecla(f, Keys.F7)
                                               Tecla(f, Keys.F2)
                                           End Sub, Sub(c) c.PreVenda = 1)
                Assert.Empty(Respostas.Erros)
                Assert.Empty(Respostas.Mensagens)
            End Using
        End Using
        ' F7 leaves a single title of form 3 covering the full 51,00.
        Assert.Equal({(3, 51D)}, PreVenda().Titulos.Rows.Cast(Of DataRow).Select(Function(r) (CInt(r("CodFormasPagamento")), CDec(r("Valor")))))
    End Sub

    ''' <summary>
    ''' Instalments (F8) without a payment condition: one parcel in 30 days, which the consumer may
    ''' not have.
    ''' </summary>
    <Fact>
    Public Sub APrazo_UmaParcelaEm30DiasRecusadaAoConsumidor()
        Using Respostas As New Dialogos
            Dim Parcelas As String = ""
            Using Venda = Fecha(Respostas, Sub(f)
                                               ' No Ajuste is given, so no client is set, which is
                                               ' why the message below refuses the on-term sale.
                                               Tecla(f, Keys.F8)
                                               ' Each parcel is written as its date and value, and
                                               ' parcels are joined by ";"; a single parcel
                                               ' therefore has no separator.
                                               Parcelas = String.Join(";", Campo(Of DataGridView)(f, "dgwParcelas").Rows.Cast(Of DataGridViewRow).Select(Function(r) r.Cells("Data").Value & " " & r.Cells("Valor").Value))
                                               Tecla(f, Keys.F2)
                                           End Sub)
                ' One parcel, 30 days from today in dd/MM/yyyy format, for the whole 51,00.
                Assert.Equal(Today.AddDays(30).ToString("dd/MM/yyyy") & " 51,00", Parcelas)
                Assert.Equal({"Atenção! Venda a Prazo não é permitida para consumidor final, verifique!"}, Respostas.Mensagens)
                Assert.Empty(Respostas.Erros)
                ' The refusal leaves the sale unrecorded, so the sale screen still holds its
                ' single item.
                Assert.Single(Campo(Of DataGridView)(Venda, "dgwVenda").Rows)
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' Gift voucher (F12): the first press asks for the voucher code, an empty code is refused,
    ''' a code pays what is missing.
    ''' </summary>
    <Fact>
    Public Sub ValePresente_PedeOCodigoEPagaOQueFalta()
        Using Respostas As New Dialogos
            Dim Erro As String = "", Falta As String = ""
            Using Venda = Fecha(Respostas, Sub(f)
                                               ' The first F12 asks for the code; the second F12,
                                               ' pressed while the code is still empty, puts the
                                               ' refusal in lblErrosVenda.
                                               Tecla(f, Keys.F12)
                                               Tecla(f, Keys.F12)
                                               Erro = Rotulo(f, "lblErrosVenda")
                                               Campo(Of TextBox)(f, "txtIDValePresente").Text = "7"
                                               ' With code 7 typed, the third F12 pays the missing
                                               ' 51,00, so Falta drops to 0,00.
                                               Tecla(f, Keys.F12)
                                               Falta = Rotulo(f, "lblFalta")
                                           End Sub)
                Assert.Equal("Atenção! Informe o código do vale presente.", Erro)
                Assert.Equal("0,00", Falta)
            End Using
        End Using
        Dim Parcelas As New List(Of Entidades.ParcelasVenda)
        ' F2 is never pressed here, so the parcels are read back from the serialized ParcelasVenda
        ' file that the closing screen left behind.
        Entidades.Serializacao(Of Entidades.ParcelasVenda).Deserialize(Parcelas, Entidades.Enumerados.pathArquivo.ParcelasVenda)
        Assert.Equal({(7, 51D, 7)}, Parcelas.Select(Function(p) (p.CodFormasPagamento, p.Valor, p.CodValesPresente)))
    End Sub

    ''' <summary>
    ''' Totals of the closing screen: the sale screen's general discount, freight typed here, and
    ''' the auxiliary salesperson picked by code (an unknown code is refused).
    ''' </summary>
    <Fact>
    Public Sub DescontoGeralFreteEVendedorAuxiliar_EntramNoFechamento()
        ' Built by hand instead of through Fecha, because the general discount has to be typed on
        ' the sale screen before Finish is clicked.
        Using Respostas As New Dialogos
            Dim Totais As String = "", Auxiliar As Object = Nothing, Erro As String = ""
            Banco.Entra(Sub(c) c.SolicitarVendedorAuxiliar = True)
            Using Venda As New frmVenda
                Venda.Show()
                Campo(Of TextBox)(Venda, "txtProduto").Text = "10"
                Chama(Venda, "txtProduto_KeyPress", New KeyPressEventArgs(ChrW(Keys.Enter)))
                Campo(Of TextBox)(Venda, "txtQuantidade").Text = "2"
                Campo(Of Button)(Venda, "btnAdicionar").PerformClick()
                ' The discount of 10 gives 5,10 on 51,00; freight 5,00 then makes 51,00 - 5,10 +
                ' 5,00 = 50,90, as asserted below.
                Campo(Of TextBox)(Venda, "txtDescontoGeral").Text = "10"
                Respostas.Quando(Of frmVendaFechamento)(Sub(f)
                                                            Campo(Of TextBox)(f, "txtValorFrete").Text = "5"
                                                            Chama(f, "txtValorFrete_KeyPress", New KeyPressEventArgs(ChrW(Keys.Enter)))
                                                            Totais = Rotulo(f, "lblTotalDescontos") & " " & Rotulo(f, "lblTotalFrete") & " " & Rotulo(f, "lblValorLiquido")
                                                            ' Code 9 must be refused with the message in
                                                            ' lblErrosVenda; code 2 is then accepted and
                                                            ' selected in the combo.
                                                            Campo(Of TextBox)(f, "txtVendedorAuxiliar").Text = "9"
                                                            Chama(f, "txtVendedorAuxiliar_KeyPress", New KeyPressEventArgs(ChrW(Keys.Enter)))
                                                            Erro = Rotulo(f, "lblErrosVenda")
                                                            Campo(Of TextBox)(f, "txtVendedorAuxiliar").Text = "2"
                                                            Chama(f, "txtVendedorAuxiliar_KeyPress", New KeyPressEventArgs(ChrW(Keys.Enter)))
                                                            Auxiliar = Campo(Of ComboBox)(f, "cmbVendedoresAuxiliar").SelectedValue
                                                            ' Closed without finishing, so nothing is recorded
                                                            ' in TAB_PreVenda.
                                                            f.Close()
                                                        End Sub)
                Campo(Of Button)(Venda, "btnFinalizaVenda").PerformClick()
            End Using
            Assert.Empty(Respostas.Erros)
            Assert.Equal("5,10 5,00 50,90", Totais)
            Assert.Equal("Atenção! Vendedor auxiliar não encontrado.", Erro)
            Assert.Equal(2, CInt(Auxiliar))
        End Using
        ' Left without finishing: the header keeps what was typed.
        Dim Venda2 As New Entidades.Venda
        ' The serialized sale header keeps the freight and the auxiliary salesperson even though
        ' the sale was never finished.
        Entidades.Serializacao(Of Entidades.Venda).Deserialize(Venda2, Entidades.Enumerados.pathArquivo.Venda)
        Assert.Equal((5D, 2), (Venda2.ValorFrete, Venda2.CodFuncionariosAuxiliar))
    End Sub

    ''' <summary>
    ''' A normal terminal, by mouse: Cash, then the parcel edited to 60,00 (double click on it)
    ''' shows the change; Finish takes the consumer's ICMS rule and bills the pre-sale.
    ''' </summary>
    <Fact>
    Public Sub TerminalNormal_DinheiroComTrocoPeloMouse()
        Using Respostas As New Dialogos
            Dim Troco As String = ""
            ' The payment window opens from the parcel double click; setting 60,00 there and
            ' pressing Alterar makes the change 60,00 - 51,00 = 9,00.
            Respostas.Quando(Of frmPagamentosModal)(Sub(m)
                                                        Campo(Of TextBox)(m, "txtValor").Text = "60,00"
                                                        Campo(Of Button)(m, "btnAlterar").PerformClick()
                                                    End Sub)
            Using Venda = Fecha(Respostas, Sub(f)
                                               Campo(Of Button)(f, "btnFormaPagamentoDinheiro").PerformClick()
                                               ' Row 0, column 0 is the single cash parcel that the
                                               ' Cash button just created.
                                               Chama(f, "dgwParcelas_CellDoubleClick", New DataGridViewCellEventArgs(0, 0))
                                               Troco = Rotulo(f, "lblValorTroco")
                                               Campo(Of Button)(f, "btnFinalizaVenda").PerformClick()
                                           End Sub, Sub(c) c.Serie2 = "1")
                Assert.Equal("9,00", Troco)
                Assert.Empty(Respostas.Erros)
                ' Messages may appear, but none may contain Erro; on failure, the assertion text
                ' lists them all joined by "|".
                Assert.True(Not Respostas.Mensagens.Any(Function(m) m.Contains("Erro")), String.Join("|", Respostas.Mensagens))
            End Using
        End Using
        Dim Gravada = PreVenda()
        ' The header's series is the "1" set through Serie2 in Ajuste.
        Assert.Equal("1", CStr(Gravada.Cabecalho("Serie")))
        ' With no client typed, the item takes an ICMS rate of 18, where client 2 in the next test
        ' gets 12.
        Assert.Equal(18D, CDec(Gravada.Itens.Rows(0)("PercentualAliquotaICM")))
        Assert.Equal({(1, 51D)}, Gravada.Titulos.Rows.Cast(Of DataRow).Select(Function(r) (CInt(r("CodFormasPagamento")), CDec(r("Valor")))))
    End Sub

    ''' <summary>
    ''' On term to a client over the credit limit (LimiteCredito 3): a supervisor releases the sale,
    ''' and the pre-sale records who did; the client's own ICMS rule is taken.
    ''' </summary>
    <Fact>
    Public Sub APrazo_LiberacaoDoLimiteGravaOSupervisor()
        Using Respostas As New Dialogos
            ' The release window is answered with the "caixa" login and password "999"; that login
            ' is what the header records.
            Respostas.Quando(Of frmSenhaLiberacao)(Sub(s)
                                                       Campo(Of TextBox)(s, "txtLogin").Text = "caixa"
                                                       Campo(Of TextBox)(s, "txtSenha").Text = "999"
                                                       Campo(Of Button)(s, "btnOK").PerformClick()
                                                   End Sub)
            Using Venda = Fecha(Respostas, Sub(f)
                                               Campo(Of TextBox)(f, "txtCodClientes").Text = "2"
                                               Campo(Of Button)(f, "btnFormaPagamentoAPrazo").PerformClick()
                                               Campo(Of Button)(f, "btnFinalizaVenda").PerformClick()
                                           End Sub, Sub(c)
                                                        c.Serie2 = "1"
                                                        ' A credit limit of 3 leaves the 51,00 on term above
                                                        ' client 2's limit, so the release window opens.
                                                        c.LimiteCredito = 3
                                                    End Sub)
                Assert.Empty(Respostas.Erros)
                Assert.Contains("Venda Liberada!", Respostas.Mensagens)
            End Using
        End Using
        Dim Gravada = PreVenda()
        Assert.Equal((2, "caixa"), (CInt(Gravada.Cabecalho("CodClientes")), CStr(Gravada.Cabecalho("UsuarioLiberacaoLimiteCredito"))))
        Assert.Equal(12D, CDec(Gravada.Itens.Rows(0)("PercentualAliquotaICM")))
        ' On-term payment is recorded as a single title of form 5 for 51,00.
        Assert.Equal({(5, 51D)}, Gravada.Titulos.Rows.Cast(Of DataRow).Select(Function(r) (CInt(r("CodFormasPagamento")), CDec(r("Valor")))))
    End Sub

    ''' <summary>
    ''' A terminal with the SAT (the emulator) and a nature that emits the note on a series numbered
    ''' as model 59: F6 and F2, the emulator authorises the CF-e, the sale keeps its key and XML and
    ''' the receipt is printed.
    ''' </summary>
    <Fact>
    Public Sub SAT_GravaChaveEXmlDoCFe()
        ' Each seed statement must return an empty string to pass: a nature that emits the note, a
        ' model 59 numbering row on series 5, and an NCM for product 10.
        For Each Comando In {"Insert Into TAB_NaturezaOperacao (Cod, Tipo, Descricao, ContasReceber, FormaPagamentoDinheiro, FormaPagamentoCheque, FormaPagamentoCartao, FormaPagamentoBoleto, FormaPagamentoAprazo, CFOPDentro, EmiteNota) Values (2, 1, 'Venda SAT', 1, 1, 1, 1, 1, 1, '5102', 1)",
                             "Insert Into TAB_ConfiguradorNumeracoes (Cod, CodEmpresas, Serie, Numero, Modelo) Values (59, 1, '5', 0, '59')",
                             "Update TAB_Produtos Set NCM = '10063021' Where Cod = 10"}
            Assert.Equal("", Banco.Db().ExecutaSQLDBLocal(Comando))
        Next
        ' Recibo is what Impresso returns for the printing done inside the action; the last assert
        ' searches it for the key.
        Dim Recibo = ImpressaoTests.Impresso(Sub()
                                                 Using Respostas As New Dialogos, Venda = Fecha(Respostas, Sub(f)
                                                                                                               Tecla(f, Keys.F6)
                                                                                                               Tecla(f, Keys.F2)
                                                                                                           End Sub, Sub(c)
                                                                                                                        ' Nature 2 and series 5 point the sale at the rows
                                                                                                                        ' seeded above; the remaining settings select the
                                                                                                                        ' SAT emulator.
                                                                                                                        c.CodNaturezaOperacaoPadrao = 2
                                                                                                                        c.Serie = "5"
                                                                                                                        c.ModeloSat = "Emulador"
                                                                                                                        c.CodigoAtivacaoSat = "123456789"
                                                                                                                        c.AssinaturaAc = "SGR-SAT SISTEMA DE GESTAO E RETAGUARDA DO SAT"
                                                                                                                    End Sub)
                                                     Assert.Empty(Respostas.Erros)
                                                     Assert.Empty(Respostas.Mensagens)
                                                 End Using
                                             End Sub)
        Dim Chave = CStr(PreVenda().Cabecalho("NFeID"))
        ' The key stored in NFeID must be exactly 44 digits.
        Assert.Matches("^[0-9]{44}$", Chave)
        ' The CF-e XML writes its Id attribute in single quotes, prefixed with CFe.
        Assert.Contains("<infCFe Id='CFe" & Chave & "'", CStr(PreVenda().Cabecalho("CfeXml")))
        ' The receipt prints the key in groups of four: the regex adds a space after each four
        ' characters except the last group, so 44 digits become 11 groups with 10 spaces between
        ' them.
        Assert.Contains(Text.RegularExpressions.Regex.Replace(Chave, "(.{4})(?!$)", "$1 "), Recibo)
    End Sub

End Class
