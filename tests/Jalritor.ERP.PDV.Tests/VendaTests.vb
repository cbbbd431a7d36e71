Imports System.Reflection
Imports Jalritor.ERP.PDV

''' <summary>
''' The jobs of the sale screen (frmVenda) after login, on the local database: its handlers are
''' called as the controls raise them.
''' </summary>
Public Class VendaTests
    Implements IClassFixture(Of TerminalComBanco)

    ''' <summary>
    ''' Rows a test adds through Banco.Db() stay in the database for the later tests of this class.
    ''' Tests do not run in parallel, so they never see each other half done.
    ''' </summary>
    Private ReadOnly Banco As TerminalComBanco

    Public Sub New(Banco As TerminalComBanco)
        Me.Banco = Banco
    End Sub

    ''' <summary>
    ''' Calls a non-public instance handler of the form by name through reflection, with the form as
    ''' sender and EventArgs.Empty when no arguments are given. A misspelled name makes GetMethod
    ''' return Nothing, and Invoke then fails. An exception thrown inside the handler comes back
    ''' wrapped in a TargetInvocationException.
    ''' </summary>
    Private Shared Sub Chama(Tela As Form, Metodo As String, Optional e As EventArgs = Nothing)
        Tela.GetType().GetMethod(Metodo, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(Tela, {Tela, If(e, EventArgs.Empty)})
    End Sub

    ''' <summary>
    ''' Types the text and then raises the box's KeyPress handler with Enter, as a keyboard would.
    ''' It relies on the handler being named after the box plus "_KeyPress".
    ''' </summary>
    Private Shared Sub Tecla(Tela As Form, Caixa As String, Texto As String)
        Campo(Of TextBox)(Tela, Caixa).Text = Texto
        Chama(Tela, Caixa & "_KeyPress", New KeyPressEventArgs(ChrW(Keys.Enter)))
    End Sub

    ''' <summary>
    ''' Takes every row of dgwVenda as it stands, without the IsNewRow filter the product lists
    ''' below use.
    ''' </summary>
    Private Shared Function Itens(Tela As frmVenda) As List(Of DataGridViewRow)
        Return Campo(Of DataGridView)(Tela, "dgwVenda").Rows.Cast(Of DataGridViewRow).ToList
    End Function

    Private Shared Function Texto(Tela As Form, Rotulo As String) As String
        Return Campo(Of Label)(Tela, Rotulo).Text
    End Function

    ''' <summary>
    ''' Product by code, quantity and price as typed, then Add: one line on the grid and the totals.
    ''' </summary>
    Private Shared Sub Adiciona(Tela As frmVenda, Codigo As String, Quantidade As String, Optional DescontoAcrescimo As String = "")
        ' The discount box is always written, even with an empty string, so the value from a
        ' previous item never carries over.
        Tecla(Tela, "txtProduto", Codigo)
        Campo(Of TextBox)(Tela, "txtQuantidade").Text = Quantidade
        Campo(Of TextBox)(Tela, "txtDescontoAcrescimo").Text = DescontoAcrescimo
        Campo(Of Button)(Tela, "btnAdicionar").PerformClick()
    End Sub

    ''' <summary>
    ''' Logs in again first, which rewrites the settings and clears the sale files, then shows a new
    ''' screen. The caller's Using disposes it, and VB disposes the screen before the Dialogos that
    ''' was declared first.
    ''' </summary>
    Private Function AbreVenda(Respostas As Dialogos) As frmVenda
        Banco.Entra()
        Dim Tela As New frmVenda
        Tela.Show()
        Return Tela
    End Function

    <Fact>
    Public Sub ItemPorCodigo_EntraNaVendaComQuantidadeEPreco()
        Using Respostas As New Dialogos, Tela = AbreVenda(Respostas)
            Tecla(Tela, "txtProduto", "10")
            Assert.Equal("Arroz 5kg", Texto(Tela, "lblDescricaoProdutos"))
            ' The screen shows prices with a comma as the decimal separator, and the asserted text
            ' depends on that.
            Assert.Equal("25,50", Campo(Of TextBox)(Tela, "txtPreco").Text)
            Campo(Of TextBox)(Tela, "txtQuantidade").Text = "2"
            Campo(Of Button)(Tela, "btnAdicionar").PerformClick()

            Assert.Equal(1, Itens(Tela).Count)
            ' 2 x 25,50 = 51,00.
            Assert.Equal("51,00", Texto(Tela, "lblValorTotalVenda"))
            Assert.Empty(Respostas.Mensagens)
            Assert.Empty(Respostas.Erros)
        End Using
    End Sub

    <Fact>
    Public Sub ItemPorReferencia_SelecionaOProduto()
        Using Respostas As New Dialogos, Tela = AbreVenda(Respostas)
            Tecla(Tela, "txtReferencia", "FJ1")
            ' Reference FJ1 belongs to product 11, seeded at 8,00.
            Assert.Equal("11", Texto(Tela, "lblCodProdutos"))
            Assert.Equal("8,00", Campo(Of TextBox)(Tela, "txtPreco").Text)
        End Using
    End Sub

    <Fact>
    Public Sub DescricaoComVariosProdutos_MostraALista()
        Using Respostas As New Dialogos, Tela = AbreVenda(Respostas)
            ' "o" matches Arroz 5kg and Feijao 1kg but not Camiseta, so two real rows. The
            ' placeholder new row is left out of the count.
            Tecla(Tela, "txtProduto", "o")
            Dim Lista = Campo(Of DataGridView)(Tela, "dgwProdutos")
            Assert.True(Lista.Visible)
            Assert.Equal(2, Lista.Rows.Cast(Of DataGridViewRow).Count(Function(r) Not r.IsNewRow))
            ' Picks the second row and compares against that row's own cod cell, so the test holds
            ' whatever order the list uses.
            Lista.CurrentCell = Lista.Rows(1).Cells(0)
            Chama(Tela, "dgwProdutos_KeyDown", New KeyEventArgs(Keys.Enter))
            Assert.False(Lista.Visible)
            Assert.Equal(CStr(Lista.Rows(1).Cells("cod").Value), Texto(Tela, "lblCodProdutos"))
        End Using
    End Sub

    <Fact>
    Public Sub EntradasErradas_DaoAsMensagensDoPrograma()
        Using Respostas As New Dialogos, Tela = AbreVenda(Respostas)
            ' Four wrong entries, each expected to give exactly one message, in this order: an
            ' empty code, the unknown code 999, quantity 0, and finishing with no items.
            Tecla(Tela, "txtProduto", "")
            Tecla(Tela, "txtProduto", "999")
            Adiciona(Tela, "10", "0")
            Campo(Of Button)(Tela, "btnFinalizaVenda").PerformClick()

            Assert.Equal({"Informe o código, o código de barras ou a descrição do produto.", "Produto não encontrado! Verifique.",
                          "Quantidade inválida! Verifique.", "Nenhum produto na venda! Verifique."}, Respostas.Mensagens)
            Assert.Empty(Itens(Tela))
        End Using
    End Sub

    <Fact>
    Public Sub CancelaItem_TiraALinhaERenumera()
        Using Respostas As New Dialogos, Tela = AbreVenda(Respostas)
            Adiciona(Tela, "10", "1")
            Adiciona(Tela, "11", "3")
            ' Cancels item 1 (product 10). Product 11 becomes item 1, and the total is 3 x 8,00 =
            ' 24,00.
            Campo(Of DataGridView)(Tela, "dgwVenda").CurrentCell = Itens(Tela)(0).Cells(0)
            Campo(Of Button)(Tela, "btnCancelaItem").PerformClick()

            Assert.Equal(1, Itens(Tela).Count)
            Assert.Equal(1, CInt(Itens(Tela)(0).Cells("Item").Value))
            Assert.Equal(11, CInt(Itens(Tela)(0).Cells("Codigo").Value))
            Assert.Equal("24,00", Texto(Tela, "lblValorTotalVenda"))
        End Using
    End Sub

    <Fact>
    Public Sub DescontoEAcrescimo_NoItemENaVenda()
        Using Respostas As New Dialogos, Tela = AbreVenda(Respostas)
            Adiciona(Tela, "10", "2", "-10")
            Adiciona(Tela, "11", "1", "10")
            ' 2 x 25,50 less 10% and 8,00 plus 10%
            Assert.Equal("54,70", Texto(Tela, "lblValorTotalVenda"))

            ' A general discount of 10 is typed without a sign and no handler is called. 54,70
            ' less 10% is 54,70 − 5,47 = 49,23, so the net label must follow the text change by
            ' itself. The line above follows the same arithmetic: 51,00 − 5,10 + 8,00 + 0,80 =
            ' 54,70.
            Campo(Of TextBox)(Tela, "txtDescontoGeral").Text = "10"
            Assert.Equal("49,23", Texto(Tela, "lblValorTotalVendaLiquido"))
            Assert.Empty(Respostas.Mensagens)
        End Using
    End Sub

    <Fact>
    Public Sub NovaVenda_DescartaOsItensDepoisDaConfirmacao()
        Using Respostas As New Dialogos, Tela = AbreVenda(Respostas)
            Adiciona(Tela, "10", "1")
            Campo(Of TextBox)(Tela, "txtDescontoGeral").Text = "5"
            ' The only message expected is the confirmation question. The emptied grid, the
            ' cleared discount and the 0,00 total show the discard went through.
            Campo(Of Button)(Tela, "btnNovaVenda").PerformClick()

            Assert.Equal({"Descartar a venda atual e iniciar uma nova?"}, Respostas.Mensagens)
            Assert.Empty(Itens(Tela))
            Assert.Equal("", Campo(Of TextBox)(Tela, "txtDescontoGeral").Text)
            Assert.Equal("0,00", Texto(Tela, "lblValorTotalVenda"))
        End Using
    End Sub

    ''' <summary>
    ''' F9: the product pop-up searches by description; the product picked there is selected on
    ''' the sale screen and added with the quantity typed.
    ''' </summary>
    <Fact>
    Public Sub ItemPelaListaDeProdutos_F9()
        Using Respostas As New Dialogos, Tela = AbreVenda(Respostas)
            Dim Linhas As Integer
            ' Registers what to do when frmPopUpProdutos opens. Searching "kg" lists products 10
            ' and 11. Product 11 is found by its cod cell and left as the only selected row before
            ' Add. Linhas is written inside the callback and read once F9 returns.
            Respostas.Quando(Of frmPopUpProdutos)(Sub(f)
                                                      Campo(Of TextBox)(f, "txtPesquisa").Text = "kg"
                                                      Chama(f, "txtPesquisa_KeyPress", New KeyPressEventArgs(ChrW(Keys.Enter)))
                                                      Dim Grade = Campo(Of DataGridView)(f, "dgwProdutos")
                                                      Linhas = Grade.Rows.Cast(Of DataGridViewRow).Count(Function(r) Not r.IsNewRow)
                                                      Dim Feijao = Grade.Rows.Cast(Of DataGridViewRow).First(Function(r) CInt(r.Cells("cod").Value) = 11)
                                                      Grade.ClearSelection()
                                                      Feijao.Selected = True
                                                      Chama(f, "btnAdicionar_Click")
                                                  End Sub)
            Chama(Tela, "frmVenda_KeyDown", New KeyEventArgs(Keys.F9))
            Assert.Equal(2, Linhas)
            Assert.Equal("Feijao 1kg", Texto(Tela, "lblDescricaoProdutos"))
            Campo(Of TextBox)(Tela, "txtQuantidade").Text = "3"
            ' F4 adds the selected product with the quantity typed: 3 x 8,00 = 24,00.
            Chama(Tela, "frmVenda_KeyDown", New KeyEventArgs(Keys.F4))
            Assert.Equal("24,00", Texto(Tela, "lblValorTotalVenda"))
            Assert.Empty(Respostas.Erros)
            Assert.Empty(Respostas.Mensagens)
        End Using
    End Sub

    ''' <summary>
    ''' A product under grade control asks for its grade when added; the item carries it.
    ''' </summary>
    <Fact>
    Public Sub ProdutoComGrade_PedeAGrade()
        Using Respostas As New Dialogos, Tela = AbreVenda(Respostas)
            ' Picks the last grade in the list. The seed has only grade type 1, which is why the
            ' saved item carries 1.
            Respostas.Quando(Of frmVendaGrade)(Sub(g)
                                                   Campo(Of ComboBox)(g, "cmbCodGrade").SelectedIndex = Campo(Of ComboBox)(g, "cmbCodGrade").Items.Count - 1
                                                   Chama(g, "btnAdicionar_Click")
                                               End Sub)
            Adiciona(Tela, "12", "1")
            Assert.Empty(Respostas.Erros)
            Assert.Empty(Respostas.Mensagens)
            Assert.Empty(Respostas.Fechados)
            Assert.Equal(1, Itens(Tela).Count)
        End Using
        ' Read after the screen is gone. Entra deleted the file at the start, so the single item
        ' in it comes from this test.
        Dim Salvos As New List(Of Entidades.ItemVenda)
        Entidades.Serializacao(Of Entidades.ItemVenda).Deserialize(Salvos, Entidades.Enumerados.pathArquivo.ItemVenda)
        Assert.Equal((12, 1), (Salvos.Single().CodProdutos, Salvos.Single().CodProdutosGradeTipo))
    End Sub

    ''' <summary>
    ''' The lot list of a product with no stock loads empty, without an error.
    ''' </summary>
    <Fact>
    Public Sub ProdutoSemEstoque_ListaDeLotesVazia()
        Banco.Entra()
        Using Lista As New ComboBox
            ' No stock row was seeded for product 13, so the list must stay empty and the call
            ' must still return an empty string.
            Assert.Equal("", New MOD_PDV().CarregaComboProdutosLote(Lista, 1, 13))
            Assert.Empty(Lista.Items)
        End Using
    End Sub

    ''' <summary>
    ''' The stock of a lot (or grade) less only what the sale in progress takes from that lot.
    ''' </summary>
    <Fact>
    Public Sub EstoqueDoLote_DescontaSoOLoteDaVenda()
        ' Lots A and B of product 14 hold 10 each. These rows stay for the class's later tests.
        Assert.Equal("", Banco.Db().ExecutaSQLDBLocal("Insert Into TAB_ProdutosEstoque (CodEmpresas, CodProdutos, EstoqueAtual, Lote) Values (1, 14, 10, 'A'), (1, 14, 10, 'B')"))
        Banco.Entra()
        Dim ComLotes As New Entidades.ItemVenda With {.Item = 1, .CodProdutos = 14, .Quantidade = 3}
        ComLotes.Lotes.Add(New Entidades.ItemVendaLotes With {.Lote = "A", .Quantidade = 1})
        ComLotes.Lotes.Add(New Entidades.ItemVendaLotes With {.Lote = "B", .Quantidade = 2})
        Dim ComGrade As New Entidades.ItemVenda With {.Item = 2, .CodProdutos = 12, .Quantidade = 2, .CodProdutosGradeTipo = 1}
        ' The sale in progress is written only after Entra, which would otherwise delete the file.
        Entidades.Serializacao(Of Entidades.ItemVenda).Serialize(New List(Of Entidades.ItemVenda) From {ComLotes, ComGrade}, Entidades.Enumerados.pathArquivo.ItemVenda)

        ' Lot B: 10 − 2 = 8. Lot A's unit is not subtracted, even though the item's total quantity
        ' is 3.
        Assert.Equal(8D, New MOD_PDV().RetornaEstoque(1, 14, "B"))
        ' Product 12 has 5 in stock under lot 1, and the grade item takes 2 of grade type 1, so 5
        ' − 2 = 3. The grade is passed as the lot text "1".
        Assert.Equal(3D, New MOD_PDV().RetornaEstoque(1, 12, "1"))
    End Sub

    ''' <summary>
    ''' The list of price tables shows the active ones of the terminal's company that the user is not kept from; an
    ''' item added with the second chosen carries it.
    ''' </summary>
    <Fact>
    Public Sub TabelaDePrecoEscolhida_VaiComOItem()
        ' Type 2 is tied to company 1 and type 3 only to company 2. Type 4 is linked to user 1 in
        ' TAB_UsuariosProdutosPrecosTipos, and type 5 is inactive. Type 1 has no company row and
        ' is still expected in the list.
        For Each Comando In {"Insert Into TAB_ProdutosPrecosTipos (Cod, Descricao, Inativo) Values (1, 'A vista', 0), (2, 'Atacado', 0), (3, 'Filial', 0), (4, 'Gerente', 0), (5, 'Antiga', 1)",
                             "Insert Into TAB_ProdutosPrecosTiposEmpresas (Cod, CodProdutosPrecosTipos, CodEmpresas) Values (1, 2, 1), (2, 3, 2)",
                             "Insert Into TAB_UsuariosProdutosPrecosTipos (Cod, CodUsuarios, CodProdutosPrecosTipos) Values (1, 1, 4)"}
            Assert.Equal("", Banco.Db().ExecutaSQLDBLocal(Comando))
        Next
        Using Respostas As New Dialogos, Tela = AbreVenda(Respostas)
            Dim Lista = Campo(Of ComboBox)(Tela, "cmbCodProdutosPrecosTipos")
            ' Only A vista and Atacado must remain, and in this order.
            Assert.Equal({"A vista", "Atacado"}, Lista.Items.Cast(Of DataRowView).Select(Function(r) r("Descricao").ToString))
            ' Index 1 is Atacado, whose code is 2. That is the value the saved item must carry.
            Lista.SelectedIndex = 1
            Adiciona(Tela, "10", "1")
            Assert.Empty(Respostas.Erros)
        End Using
        Dim Salvos As New List(Of Entidades.ItemVenda)
        Entidades.Serializacao(Of Entidades.ItemVenda).Deserialize(Salvos, Entidades.Enumerados.pathArquivo.ItemVenda)
        Assert.Equal(2, Salvos.Single().CodProdutosPrecosTipos)
    End Sub

End Class
