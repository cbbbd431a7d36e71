''' <summary>
''' Code-behind of the sales screen: product search (code, barcode, reference, description list),
''' quantity and price, item discount or surcharge, the sale grid and its totals, and the toolbar
''' that opens the other screens. The sale in progress lives in the sale files (Venda, ItensVenda,
''' ParcelasVenda) that MOD_PDV and frmVendaFechamento read.
''' </summary>
Partial Public Class frmVenda

    ''' <summary>
    ''' Pattern for the money figures on the screen: thousands separators and two decimals, so
    ''' 1234.5 shows as 1,234.50 in the current culture's separators.
    ''' </summary>
    Private Const FormatoValor As String = "###,##0.00"

#Region "Carga e grade da venda"

    Private Sub frmVenda_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' The modules are created here, so any handler that can fire before Load must check
        ' modiPDV for Nothing, as txtDescontoGeral_TextChanged does.
        modiPDV = New MOD_PDV
        modiDB = New MOD_DB
        Me.BackColor = modiPDV.Cor1
        btnAdicionar.BackColor = modiPDV.Cor3
        btnFinalizaVenda.BackColor = modiPDV.Cor3
        btnNovaVenda.BackColor = modiPDV.Cor3
        btnCancelaItem.BackColor = modiPDV.Cor3
        lblUsuario.Text = modiPDV.Configuracao.UltimoUsuarioLogin
        lblMensagemPDV.Text = modiPDV.Configuracao.MensagemPDV
        ' Mono lays a ToolStrip out left to right whatever its RightToLeft: the toolbar's items, aligned right, take the places RightToLeft gives them.
        If Type.GetType("Mono.Runtime") IsNot Nothing Then
            For Each item As ToolStripItem In ToolStrip1.Items
                item.Alignment = ToolStripItemAlignment.Right
            Next
        End If
        ' The price table chosen in this combo goes with each item to GravaItemVenda.
        modiPDV.CarregaComboTabelasPrecos(cmbCodProdutosPrecosTipos)
        ' The product list shows only when a search finds several products.
        dgwProdutos.Visible = False
        LimpaProduto()
        CarregaItensVenda()
        ' The entry starts empty, but the grid and totals show whatever sale is already in the
        ' files.
        txtProduto.Select()
    End Sub

    Private Function ItensVenda() As List(Of Entidades.ItemVenda)
        Dim itens As New List(Of Entidades.ItemVenda)
        ' The sale file is read afresh on every call. The file, not the grid, holds the sale, so
        ' every change writes the file and then reloads the grid from it.
        Entidades.Serializacao(Of Entidades.ItemVenda).Deserialize(itens, Entidades.Enumerados.pathArquivo.ItemVenda)
        Return itens
    End Function

    ''' <summary>
    ''' Shows the items of the sale file and the totals: gross, and net of the general discount.
    ''' </summary>
    Private Sub CarregaItensVenda()
        Dim itens = ItensVenda()
        ' The grid is bound to anonymous projections, so its columns carry these property names
        ' (Item, Codigo and so on), and other handlers read cells by those names. Desconto adds
        ' the item discount and the promotion-rule discount.
        dgwVenda.DataSource = itens.Select(Function(i) New With {.Item = i.Item, .Codigo = i.CodProdutos, .Descricao = i.Descricao, .UN = i.Unidade,
                                                                  .Quantidade = i.Quantidade, .Unitario = Format(i.ValorUnitario, FormatoValor),
                                                                  .Desconto = Format(i.ValorDesconto + i.ValorTotalDescontoRegraPromocao, FormatoValor),
                                                                  .Total = Format(i.ValorTotalLiquido, FormatoValor)}).ToList
        AtualizaTotais(itens)
    End Sub

    Private Sub AtualizaTotais(ByVal itens As List(Of Entidades.ItemVenda))
        ' The gross total sums the items' net values, so item discounts and promotions are already
        ' in it.
        Dim total As Decimal = itens.Sum(Function(i) i.ValorTotalLiquido)
        ' The general discount is a percent of that total, rounded to cents: 200.00 at 10 gives
        ' 20.00 off and 180.00 net. Non-numeric text counts as zero through RetornaZero.
        Dim desconto As Decimal = Math.Round(total * modiPDV.RetornaZero(txtDescontoGeral.Text) / 100, 2)
        lblValorTotalVenda.Text = Format(total, FormatoValor)
        lblValorTotalVendaLiquido.Text = Format(total - desconto, FormatoValor)
    End Sub

    Private Sub txtDescontoGeral_TextChanged(sender As Object, e As EventArgs) Handles txtDescontoGeral.TextChanged
        If modiPDV Is Nothing Then Exit Sub
        ' Caps the percent at 100. Setting the text raises this handler again, which then
        ' recomputes with 100.
        If modiPDV.RetornaZero(txtDescontoGeral.Text) > 100 Then txtDescontoGeral.Text = "100"
        AtualizaTotais(ItensVenda())
    End Sub

    Private Sub dgwVenda_CellClick(sender As Object, e As DataGridViewCellEventArgs) Handles dgwVenda.CellClick
        ' A click on any cell selects the whole row, so CurrentRow is the item that btnCancelaItem
        ' removes.
        If e.RowIndex >= 0 Then dgwVenda.Rows(e.RowIndex).Selected = True
    End Sub

    ''' <summary>
    ''' Clicking an item brings its product back to the entry fields, to sell it again.
    ''' </summary>
    Private Sub dgwVenda_CellContentClick(sender As Object, e As DataGridViewCellEventArgs) Handles dgwVenda.CellContentClick
        If e.RowIndex < 0 Then Exit Sub
        ' Codigo holds the product code, so the lookup selects that single product and reloads its
        ' catalogue price into the entry fields.
        txtProduto.Text = dgwVenda.Rows(e.RowIndex).Cells("Codigo").Value
        PesquisaProduto(CInt(txtProduto.Text), "", "", "")
    End Sub

    Private Sub dgwVenda_ColumnHeaderMouseClick(sender As Object, e As DataGridViewCellMouseEventArgs) Handles dgwVenda.ColumnHeaderMouseClick
        Dim coluna = dgwVenda.Columns(e.ColumnIndex).DataPropertyName
        ' Grid column names are mapped back to ItemVenda properties. A column with no matching
        ' property, such as Desconto or UN, leaves the order as it is.
        Dim propriedade = GetType(Entidades.ItemVenda).GetProperty(If(coluna = "Codigo", "CodProdutos", If(coluna = "Unitario", "ValorUnitario", If(coluna = "Total", "ValorTotal", coluna))))
        If propriedade Is Nothing Then Exit Sub
        ' Each click on a sortable header flips the direction, whichever column it is.
        _ascending = Not _ascending
        Dim itens = ItensVenda()
        itens = If(_ascending, itens.OrderBy(Function(i) propriedade.GetValue(i)), itens.OrderByDescending(Function(i) propriedade.GetValue(i))).ToList
        ' The new order is written to the sale file, so it persists. The Item numbers travel with
        ' their rows and are not renumbered.
        Entidades.Serializacao(Of Entidades.ItemVenda).Serialize(itens, Entidades.Enumerados.pathArquivo.ItemVenda)
        CarregaItensVenda()
    End Sub

#End Region

#Region "Produto"

    Private Sub LimpaProduto()
        lblCodProdutos.Text = ""
        lblDescricaoProdutos.Text = ""
        lblUnidadeProdutos.Text = ""
        ' Quantity resets to 1 for each product entry.
        txtQuantidade.Text = "1"
        txtPreco.Text = ""
        txtDescontoAcrescimo.Text = ""
        txtObservacoesNF.Text = ""
        lblPreco2.Text = ""
        lblPreco3.Text = ""
    End Sub

    ''' <summary>
    ''' Looks the product up. One product is selected at once; several fill the product list.
    ''' </summary>
    Private Sub PesquisaProduto(ByVal codigo As Integer, ByVal descricao As String, ByVal codigoBarras As String, ByVal referencia As String)
        Dim produtos As DataTable = modiPDV.RetornaProdutos(modiPDV.Configuracao.CodEmpresas, codigo, descricao, codigoBarras, referencia, chkEstoque.Checked)
        ' Nothing and an empty table both mean not found. The typed text is selected so it can be
        ' retyped.
        If produtos Is Nothing OrElse produtos.Rows.Count = 0 Then
            MessageBox.Show("Produto não encontrado! Verifique.", "Atenção!", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            dgwProdutos.Visible = False
            txtProduto.SelectAll()
            Exit Sub
        End If
        If produtos.Rows.Count = 1 Then
            SelecionaProduto(produtos.Rows(0))
        Else
            ' With several matches, the user picks a row in the list by Enter or a click, and both
            ' call SelecionaProduto.
            dgwProdutos.DataSource = produtos
            dgwProdutos.Visible = True
            dgwProdutos.Select()
        End If
    End Sub

    Private Sub SelecionaProduto(ByVal produto As DataRow)
        dgwProdutos.Visible = False
        ' The labels filled here hold the product's keys and flags. btnAdicionar reads them back,
        ' so each one must be set for every product selected.
        lblCodProdutos.Text = produto("Cod")
        lblDescricaoProdutos.Text = modiPDV.RetornaBranco(produto("Descricao"))
        lblUnidadeProdutos.Text = modiPDV.RetornaBranco(produto("UN"))
        txtPreco.Text = Format(modiPDV.RetornaZero(produto("Preco")), FormatoValor)
        ' lblPrecoTabela keeps the catalogue price even if txtPreco is edited afterwards, and both
        ' values go to GravaItemVenda.
        lblPrecoTabela.Text = txtPreco.Text
        lblPreco2.Text = Format(modiPDV.RetornaZero(produto("Preco2")), FormatoValor)
        lblPreco3.Text = Format(modiPDV.RetornaZero(produto("Preco3")), FormatoValor)
        lblMarca.Text = modiPDV.RetornaBranco(produto("Marca"))
        lblCodProdutosMarcas.Text = modiPDV.RetornaZero(produto("CodProdutosMarcas"))
        lblControlarLote.Text = modiPDV.RetornaZero(produto("ControlarLote"))
        lblControlarGrade.Text = modiPDV.RetornaZero(produto("ControlarGrade"))
        lblCodProdutosGrupos.Text = modiPDV.RetornaZero(produto("CodProdutosGrupos"))
        lblUsarPesoBalanca.Text = modiPDV.RetornaZero(produto("UsarPesoBalanca"))
        txtObservacoesNF.Text = modiPDV.RetornaBranco(produto("ObservacoesNF"))
        ' Focus moves to the quantity with its text selected, so the next keys replace it.
        txtQuantidade.Select()
        txtQuantidade.SelectAll()
    End Sub

    Private Sub txtProduto_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtProduto.KeyPress
        If e.KeyChar <> ChrW(Keys.Enter) Then Exit Sub
        ' Marking Enter as handled keeps it from going on to the text box.
        e.Handled = True
        Dim texto = txtProduto.Text.Trim
        If texto = "" Then
            MessageBox.Show("Informe o código, o código de barras ou a descrição do produto.", "Atenção!", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Exit Sub
        End If
        ' Non-numeric text is a description, digits longer than 7 characters are a barcode (a
        ' 13-digit barcode, say), and up to 7 digits are the product code: "1234" looks up code
        ' 1234.
        If Not Microsoft.VisualBasic.IsNumeric(texto) Then
            PesquisaProduto(0, texto, "", "")
        ElseIf texto.Length > 7 Then
            PesquisaProduto(0, "", texto, "")
        Else
            PesquisaProduto(CInt(texto), "", "", "")
        End If
    End Sub

    ''' <summary>
    ''' The product pop-up (F9): the product picked there is selected as if its code were typed.
    ''' </summary>
    Private Sub ListaProdutos()
        Using frm As New frmPopUpProdutos
            ' Cancelling the pop-up leaves the current entry untouched.
            If frm.ShowDialog(Me) <> DialogResult.OK Then Exit Sub
            txtProduto.Text = frm.PegarCodigoProdutoSelecionado()
        End Using
        ' The search runs after the pop-up is disposed, using the code it left in txtProduto.
        PesquisaProduto(CInt(txtProduto.Text), "", "", "")
    End Sub

    ''' <summary>
    ''' The keys the screen shows on its captions.
    ''' </summary>
    Private Sub frmVenda_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        ' The keys listed here are marked handled. Any other key goes on unchanged.
        Select Case e.KeyCode
            Case Keys.F1 : txtProduto.Select()
            Case Keys.F2 : txtQuantidade.Select()
            Case Keys.F3 : txtPreco.Select()
            Case Keys.F4 : btnAdicionar.PerformClick()
            Case Keys.F5 : btnCancelaItem.PerformClick()
            Case Keys.F6 : btnNovaVenda.PerformClick()
            Case Keys.F7 : btnFinalizaVenda.PerformClick()
            Case Keys.F8 : dgwVenda.Select()
            Case Keys.F9 : ListaProdutos()
            Case Keys.F10 : tsbClientes.PerformClick()
            Case Else : Exit Sub
        End Select
        e.Handled = True
    End Sub

    Private Sub txtReferencia_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtReferencia.KeyPress
        ' The reference search runs on Enter only when something is typed.
        If e.KeyChar <> ChrW(Keys.Enter) OrElse txtReferencia.Text.Trim = "" Then Exit Sub
        e.Handled = True
        PesquisaProduto(0, "", "", txtReferencia.Text.Trim)
    End Sub

    Private Sub chkEstoque_CheckedChanged(sender As Object, e As EventArgs) Handles chkEstoque.CheckedChanged
        ' Re-runs the description search with the new stock filter, but only while the list of
        ' matches is open.
        If dgwProdutos.Visible AndAlso txtProduto.Text.Trim <> "" Then PesquisaProduto(0, txtProduto.Text.Trim, "", "")
    End Sub

    Private Sub dgwProdutos_CellContentClick(sender As Object, e As DataGridViewCellEventArgs) Handles dgwProdutos.CellContentClick
        ' The list is bound to a DataTable, so each row's bound item is a DataRowView whose Row
        ' holds the product columns.
        If e.RowIndex >= 0 Then SelecionaProduto(CType(dgwProdutos.Rows(e.RowIndex).DataBoundItem, DataRowView).Row)
    End Sub

    Private Sub dgwProdutos_KeyDown(sender As Object, e As KeyEventArgs) Handles dgwProdutos.KeyDown
        If e.KeyCode = Keys.Enter AndAlso dgwProdutos.CurrentRow IsNot Nothing Then
            e.Handled = True
            SelecionaProduto(CType(dgwProdutos.CurrentRow.DataBoundItem, DataRowView).Row)
        ElseIf e.KeyCode = Keys.Escape Then
            dgwProdutos.Visible = False
            txtProduto.Select()
        End If
    End Sub

    Private Shared Sub SomenteValor(ByVal e As KeyPressEventArgs, Optional ByVal negativo As Boolean = False)
        ' Lets through control keys such as Backspace and Enter, digits, comma and dot, and a
        ' minus sign only when negativo is set. Any other character is swallowed.
        If Not Char.IsControl(e.KeyChar) AndAlso Not Char.IsDigit(e.KeyChar) AndAlso e.KeyChar <> ","c AndAlso e.KeyChar <> "."c AndAlso Not (negativo AndAlso e.KeyChar = "-"c) Then e.Handled = True
    End Sub

    Private Sub txtQuantidade_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtQuantidade.KeyPress
        ' Enter walks the entry fields in order: quantity, then price, then discount, and Enter
        ' there adds the item.
        If e.KeyChar = ChrW(Keys.Enter) Then
            e.Handled = True
            txtPreco.Select()
            txtPreco.SelectAll()
        Else
            SomenteValor(e)
        End If
    End Sub

    Private Sub txtPreco_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtPreco.KeyPress
        If e.KeyChar = ChrW(Keys.Enter) Then
            e.Handled = True
            txtDescontoAcrescimo.Select()
        Else
            SomenteValor(e)
        End If
    End Sub

    ''' <summary>
    ''' Item discount (negative) or surcharge (positive), in percent of the price.
    ''' </summary>
    Private Sub txtDescontoAcrescimo_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtDescontoAcrescimo.KeyPress
        If e.KeyChar = ChrW(Keys.Enter) Then
            e.Handled = True
            btnAdicionar.PerformClick()
        Else
            SomenteValor(e, True)
        End If
    End Sub

#End Region

#Region "Itens"

    Private Sub btnAdicionar_Click(sender As Object, e As EventArgs) Handles btnAdicionar.Click
        ' The checks run in order (product, quantity, price), and the first failure focuses its
        ' field and adds nothing. Val of an empty label is 0, so no selected product fails here.
        If Val(lblCodProdutos.Text) = 0 Then
            MessageBox.Show("Produto não informado! Verifique.", "Atenção!", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            txtProduto.Select()
            Exit Sub
        End If
        Dim quantidade As Decimal = modiPDV.RetornaZero(txtQuantidade.Text)
        If quantidade <= 0 Then
            MessageBox.Show("Quantidade inválida! Verifique.", "Atenção!", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            txtQuantidade.Select()
            Exit Sub
        End If
        Dim preco As Decimal = modiPDV.RetornaZero(txtPreco.Text)
        If preco <= 0 Then
            MessageBox.Show("Preço inválido! Verifique.", "Atenção!", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            txtPreco.Select()
            Exit Sub
        End If

        ' A product under grade control takes the grade chosen in frmVendaGrade; none chosen adds nothing.
        Dim grade As New Entidades.ItemVendaGrade
        If modiPDV.RetornaZero(lblControlarGrade.Text) <> 0 Then
            ' frmVendaGrade receives the product code and quantity. Its ItemVendaGrade has Cod 0
            ' when nothing was chosen.
            Using frm As New frmVendaGrade(CInt(lblCodProdutos.Text), quantidade)
                frm.ShowDialog(Me)
                grade = frm.ItemVendaGrade
            End Using
            If grade.Cod = 0 Then
                txtQuantidade.Select()
                Exit Sub
            End If
        End If

        ' GravaItemVenda writes the item to the sale file and returns a message, which
        ' VerificaErro classifies. The discount or surcharge percent goes as typed, with its sign.
        Mensagem = modiPDV.GravaItemVenda(CInt(lblCodProdutos.Text), lblDescricaoProdutos.Text, lblUnidadeProdutos.Text, quantidade, preco, modiPDV.RetornaZero(txtDescontoAcrescimo.Text),
                                          grade.Cod, grade.Descricao, txtObservacoesNF.Text, CInt(modiPDV.RetornaZero(lblControlarLote.Text)), New List(Of Entidades.ItemVendaLotes), "",
                                          CInt(modiPDV.RetornaZero(lblCodProdutosGrupos.Text)), CInt(modiPDV.RetornaZero(cmbCodProdutosPrecosTipos.SelectedValue)), modiPDV.Configuracao.AgruparProdutosIguais,
                                          modiPDV.RetornaZero(lblPrecoTabela.Text), lblMarca.Text, 0, "", CInt(modiPDV.RetornaZero(lblControlarGrade.Text)),
                                          CodProdutosMarcas:=CInt(modiPDV.RetornaZero(lblCodProdutosMarcas.Text)))
        If modiPDV.VerificaErro(Mensagem) <> "" Then
            MessageBox.Show(Mensagem, "Atenção!", MessageBoxButtons.OK, MessageBoxIcon.Error)
            ' On error the entry fields keep their values so the user can correct them and retry.
            Exit Sub
        End If
        ' After a successful add, the entry is cleared and the grid is reloaded from the file.
        LimpaProduto()
        txtProduto.Text = ""
        CarregaItensVenda()
        txtProduto.Select()
    End Sub

    Private Sub btnCancelaItem_Click(sender As Object, e As EventArgs) Handles btnCancelaItem.Click
        If dgwVenda.CurrentRow Is Nothing Then
            MessageBox.Show("Selecione o item a cancelar.", "Atenção!", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Exit Sub
        End If
        ' With the exclusion lock set, removal needs frmSenhaLiberacao to grant release. Closing
        ' it without release keeps the item.
        If modiPDV.Configuracao.BloquearExclusaoItensPreVenda Then
            Using senha As New frmSenhaLiberacao("Cancelamento de item")
                senha.ShowDialog(Me)
                If Not senha.Liberado Then Exit Sub
            End Using
        End If
        ' Item is the sale's own item number, the key to the row in the file.
        Dim numero As Integer = dgwVenda.CurrentRow.Cells("Item").Value
        ' Removes the item by its number and renumbers the rest from 1: removing item 2 of 1, 2, 3
        ' leaves 1 and 2, where the new 2 was the old 3.
        Dim itens = ItensVenda().Where(Function(i) i.Item <> numero).ToList
        For i = 0 To itens.Count - 1
            itens(i).Item = i + 1
        Next
        Entidades.Serializacao(Of Entidades.ItemVenda).Serialize(itens, Entidades.Enumerados.pathArquivo.ItemVenda)
        CarregaItensVenda()
        txtProduto.Select()
    End Sub

    ''' <summary>
    ''' Drops the sale in progress: its files go and the screen is cleared.
    ''' </summary>
    Private Sub NovaVenda()
        For Each arquivo In {Entidades.Enumerados.pathArquivo.Venda, Entidades.Enumerados.pathArquivo.ItemVenda, Entidades.Enumerados.pathArquivo.ParcelasVenda}
            ' All three paths come from the same path helper, keyed by the enum value. Files that
            ' do not exist are skipped.
            Dim caminho As String = Entidades.Serializacao(Of Entidades.Venda).CarregaPathArquivo(arquivo)
            If IO.File.Exists(caminho) Then IO.File.Delete(caminho)
        Next
        ' Clearing the percent fires its TextChanged handler, which recomputes the totals.
        txtDescontoGeral.Text = ""
        LimpaProduto()
        txtProduto.Text = ""
        CarregaItensVenda()
        txtProduto.Select()
    End Sub

    Private Sub btnNovaVenda_Click(sender As Object, e As EventArgs) Handles btnNovaVenda.Click
        ' Asks only when the sale has items; an empty sale is reset without asking.
        If ItensVenda().Count > 0 AndAlso MessageBox.Show("Descartar a venda atual e iniciar uma nova?", "Nova Venda", MessageBoxButtons.YesNo, MessageBoxIcon.Question) <> DialogResult.Yes Then Exit Sub
        NovaVenda()
    End Sub

    Private Sub btnFinalizaVenda_Click(sender As Object, e As EventArgs) Handles btnFinalizaVenda.Click
        If ItensVenda().Count = 0 Then
            MessageBox.Show("Nenhum produto na venda! Verifique.", "Atenção!", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            txtProduto.Select()
            Exit Sub
        End If
        ' The salesperson offered first is the employee of the logged user.
        Dim funcionarioLogado As Integer = CInt(modiPDV.RetornaZero(modiPDV.PegaCampo("TAB_Usuarios", "CodFuncionarios", modiPDV.Configuracao.CodUsuarioLogado)))
        ' The general discount percent goes to the closing screen along with the employee.
        Using fechamento As New frmVendaFechamento(funcionarioLogado, modiPDV.RetornaZero(txtDescontoGeral.Text))
            ' FinalizaVenda closes with OK once the sale is recorded (Yes when its fiscal document
            ' failed after that); leaving with Esc keeps the sale.
            Dim resultado = fechamento.ShowDialog(Me)
            ' Any other result keeps the files and reloads the grid from them.
            If resultado = DialogResult.OK OrElse resultado = DialogResult.Yes Then NovaVenda() Else CarregaItensVenda()
        End Using
    End Sub

#End Region

#Region "Barra de ferramentas"

    Private Sub tsbSair_Click(sender As Object, e As EventArgs) Handles tsbSair.Click
        Me.Close()
    End Sub

    Private Sub tsbConfig_Click(sender As Object, e As EventArgs) Handles tsbConfig.Click
        Using frm As New frmConfiguracoes
            frm.ShowDialog(Me)
        End Using
        ' Reloads the settings after the dialog, whether or not anything changed. Only the form's
        ' back colour is reapplied here.
        modiPDV.CarregaConfiguracoes()
        Me.BackColor = modiPDV.Cor1
    End Sub

    Private Sub tsbClientes_Click(sender As Object, e As EventArgs) Handles tsbClientes.Click
        Using frm As New frmPopUpClientes
            frm.ShowDialog(Me)
            ' A CodClientes of 0 means no client was picked, and the sale file is left alone.
            If frm.CodClientes = 0 Then Exit Sub
            Dim venda As New Entidades.Venda
            ' The sale is read, changed and written back, so its other fields are kept and only
            ' CodClientes is replaced.
            Entidades.Serializacao(Of Entidades.Venda).Deserialize(venda, Entidades.Enumerados.pathArquivo.Venda)
            venda.CodClientes = frm.CodClientes
            Entidades.Serializacao(Of Entidades.Venda).Serialize(venda, Entidades.Enumerados.pathArquivo.Venda)
            Dim cliente = modiPDV.PegaDadosCliente(frm.CodClientes)
            lblCodCliente.Text = frm.CodClientes
            ' The client label keeps its old name if the client's data come back empty.
            If cliente IsNot Nothing AndAlso cliente.Rows.Count > 0 Then lblCliente.Text = modiPDV.RetornaBranco(cliente.Rows(0)("Descricao"))
        End Using
    End Sub

    Private Sub tsbEntrega_Click(sender As Object, e As EventArgs) Handles tsbEntrega.Click
        Using frm As New frmEntrega
            frm.ShowDialog(Me)
        End Using
    End Sub

    ''' <summary>
    ''' With the till control (open, supply, withdrawal, close) the till screen, else the closing screen.
    ''' </summary>
    Private Sub tsbFechamentoCaixa_Click(sender As Object, e As EventArgs) Handles tsbFechamentoCaixa.Click
        ' CType gives both branches of If the common type Form, so one Using disposes whichever
        ' screen is opened.
        Using frm As Form = If(modiPDV.modiCaixa.UsarControleFechamentoCaixa, CType(New frmCaixa, Form), New frmFechamentoCaixa)
            frm.ShowDialog(Me)
        End Using
    End Sub

    Private Sub tsbNFCePendentes_Click(sender As Object, e As EventArgs) Handles tsbNFCePendentes.Click
        Using frm As New frmNFCePendentes
            frm.ShowDialog(Me)
        End Using
    End Sub

    Private Sub tsbPromocoes_Click(sender As Object, e As EventArgs) Handles tsbPromocoes.Click
        Using frm As New frmPromocoesAtivas
            frm.ShowDialog(Me)
        End Using
    End Sub

    ''' <summary>
    ''' A pending pre-sale picked there becomes the sale in progress.
    ''' </summary>
    Private Sub tsbCuponsPendentes_Click(sender As Object, e As EventArgs) Handles tsbCuponsPendentes.Click
        Using frm As New frmCuponsPendentes(Width, Height, Top, Left)
            frm.ShowDialog(Me)
        End Using
        ' Reloads because a pre-sale picked there is now in the sale file.
        CarregaItensVenda()
    End Sub

    Private Sub tsbAbreGaveta_Click(sender As Object, e As EventArgs) Handles tsbAbreGaveta.Click
        Try
            ' Errors from the drawer are shown in a message instead of being raised.
            Call New Impressao.Impressao().AbreGaveta(modiPDV.Configuracao.ModeloImpressora)
        Catch ex As Exception
            MessageBox.Show("Não foi possível abrir a gaveta: " & ex.Message, "Atenção!", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End Try
    End Sub

    Private Sub AbreSincronizacao()
        Using frm As New frmSincronizacao With {.frmVenda = Me}
            frm.ShowDialog(Me)
        End Using
        ' Both times are set to the moment the dialog closed, whichever control opened it.
        UltimaSincronizacaoRec = Now
        UltimaSincronizacaoEnv = Now
    End Sub

    Private Sub tsbSincronizar_Click(sender As Object, e As EventArgs) Handles tsbSincronizar.Click
        AbreSincronizacao()
    End Sub

    Private Sub picSincronizando_Click(sender As Object, e As EventArgs) Handles picSincronizando.Click
        AbreSincronizacao()
    End Sub

    Private Sub picConexao_Click(sender As Object, e As EventArgs) Handles picConexao.Click
        ' The connection check receives the status picture itself as its argument.
        modiPDV.VerificaConexao(picConexao)
    End Sub

#End Region

End Class
