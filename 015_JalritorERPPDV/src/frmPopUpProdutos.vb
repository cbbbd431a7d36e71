''' <summary>
''' Lets the operator search products by name, barcode or internal code and pick one from a grid.
''' Pressing Enter in the search box runs MontaGrid, which loads rows from MOD_PDV.RetornaProdutos.
''' It then sizes and hides columns according to MOD_PDV.Configuracao and gives the description
''' column whatever width is left. The add button returns OK only when the grid has rows, and the
''' two Pegar functions read the first selected row for the caller. Escape closes the form, and the
''' modiPDV instance supplies colors, data and the enable/disable calls.
''' </summary>
Public Class frmPopUpProdutos
    Dim modiPDV As New MOD_PDV

    Private Sub frmPopUpProdutos_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        Activate()
        ' Colors come from modiPDV; an error while applying them is shown in a message box and
        ' loading carries on.
        Try
            Me.BackColor = modiPDV.Cor1
            dgwProdutos.BackgroundColor = modiPDV.Cor1
            dgwProdutos.GridColor = modiPDV.Cor1
            dgwProdutos.RowsDefaultCellStyle.SelectionBackColor = modiPDV.Cor3
            dgwProdutos.RowsDefaultCellStyle.BackColor = modiPDV.Cor1
            dgwProdutos.ColumnHeadersDefaultCellStyle.BackColor = modiPDV.Cor2
            txtPesquisa.BackColor = modiPDV.Cor5
            ' Focus goes to the search box so the operator can type at once.
            txtPesquisa.Select()
            btnAdicionar.BackColor = modiPDV.Cor1
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
        ' Sits outside the Try, so it runs even when coloring fails.
        modiPDV.AjustarMensagemMenuFiscal(Me)
    End Sub

    Private Sub frmPopUpProdutos_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        Teclado(e.KeyValue, e.Alt, e.Control, e.Shift)
    End Sub

    Private Sub Teclado(ByVal Tecla As Integer, ByVal Alt As Boolean, ByVal Control As Boolean, ByVal Shift As Boolean)
        ' Escape, key code 27, is the only case handled; any other key does nothing here.
        Select Case Tecla
            Case 27 'ESC
                Me.Close()
        End Select
    End Sub

    Private Sub txtPesquisa_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtPesquisa.KeyPress
        If e.KeyChar = ChrW(Keys.Return) Then
            ' Enter with an empty box does nothing. Text of only spaces passes this check, is
            ' trimmed to empty in MontaGrid and is then searched as an empty name.
            If txtPesquisa.Text <> "" Then
                MontaGrid()
            End If
        End If
    End Sub
    Private Sub MontaGrid()
        ' The form stays disabled during the query. HabilitaForm runs on each way out: the early
        ' exit for no results, the Catch before rethrowing, and the normal end.
        modiPDV.DesabilitaForm(Me)
        Try

        Dim pintCodProduto As Integer = 0
        Dim pstrCodEAN As String = ""
        Dim pstrNomeProduto As String = ""

        txtPesquisa.Text = Trim(txtPesquisa.Text)
        ' Numeric text is sent as the EAN code, and also as the internal code when it has at most
        ' 8 characters; other text is a name search. "12345" sets both pstrCodEAN and
        ' pintCodProduto (12345), a 13-digit code sets only pstrCodEAN, and "arroz" sets only
        ' pstrNomeProduto.
        If Not IsNumeric(txtPesquisa.Text) Then 'ProdutoPorNome
            pstrNomeProduto = txtPesquisa.Text
        Else
            pstrCodEAN = txtPesquisa.Text
            If Len(txtPesquisa.Text) <= 8 Then 'Cod. Interno no PDV
                pintCodProduto = txtPesquisa.Text
            End If
        End If

        ' Empty strings, 0 and False fill the parameters this search does not use.
        dgwProdutos.DataSource = modiPDV.RetornaProdutos(modiPDV.Configuracao.CodEmpresas, pintCodProduto, pstrNomeProduto, pstrCodEAN, "", False, False, 0)

        ' One row or none counts as no result: the box is cleared, the grid emptied and the form
        ' re-enabled before leaving.
        If dgwProdutos.Rows.Count <= 1 Then
            txtPesquisa.Text = ""
            dgwProdutos.DataSource = Nothing
            modiPDV.HabilitaForm(Me)
            Exit Sub
        End If

        ' Columns are named as RetornaProdutos names them: Mono finds a grid column by its exact name.
        dgwProdutos.DefaultCellStyle.Alignment = DataGridViewContentAlignment.TopLeft
        dgwProdutos.AutoSizeRowsMode = DataGridViewAutoSizeRowsMode.AllCells

        ' Fixed-width columns are taken from the form width less 38, and the description gets the
        ' rest. With a form 800 wide, 762 - 50 (cod) - 25 (UN) - 60 (Preco) leaves 627 when no
        ' optional column shows; showing both stock columns and Preco2 leaves 627 - 180 = 447.
        Dim intTamanhoGrid As Integer = (Me.Width - 38)

        dgwProdutos.Columns("cod").Width = 50
        intTamanhoGrid = intTamanhoGrid - 50

        dgwProdutos.Columns("UN").Width = 25
        intTamanhoGrid = intTamanhoGrid - 25


        ' The available-stock column can only appear when current stock is shown too.
        If Not modiPDV.Configuracao.OcultarEstoque Then

            'Mostrar ESTOQUE ATUAL
            dgwProdutos.Columns("EstoqueAtual").Width = 60
            intTamanhoGrid = intTamanhoGrid - 60
            dgwProdutos.Columns("EstoqueAtual").HeaderText = "Estoque"
            dgwProdutos.Columns("EstoqueAtual").DefaultCellStyle.Alignment = DataGridViewContentAlignment.TopRight
            dgwProdutos.Columns("EstoqueAtual").DefaultCellStyle.Format = modiPDV.FormatoValor(True)
            dgwProdutos.Columns("EstoqueAtual").Visible = True

            If modiPDV.Configuracao.MostrarEstoqueDisponivel Then
                dgwProdutos.Columns("EstoqueDisponivel").Width = 60
                intTamanhoGrid = intTamanhoGrid - 60
                dgwProdutos.Columns("EstoqueDisponivel").HeaderText = "Disp."
                dgwProdutos.Columns("EstoqueDisponivel").DefaultCellStyle.Alignment = DataGridViewContentAlignment.TopRight
                dgwProdutos.Columns("EstoqueDisponivel").DefaultCellStyle.Format = modiPDV.FormatoValor(True)
                dgwProdutos.Columns("EstoqueDisponivel").Visible = True
            Else
                dgwProdutos.Columns("EstoqueDisponivel").Visible = False
            End If
        Else
            dgwProdutos.Columns("EstoqueAtual").Visible = False
            dgwProdutos.Columns("EstoqueDisponivel").Visible = False
        End If



        dgwProdutos.Columns("Preco").Width = 60
        intTamanhoGrid = intTamanhoGrid - 60
        dgwProdutos.Columns("Preco").DefaultCellStyle.Alignment = DataGridViewContentAlignment.TopRight
        dgwProdutos.Columns("Preco").DefaultCellStyle.Format = modiPDV.FormatoValor(True)

        ' Each extra price column appears only when its price table code in the configuration is
        ' above zero.
        If modiPDV.Configuracao.CodTabelaPreco2 > 0 Then
            dgwProdutos.Columns("Preco2").Width = 60
            intTamanhoGrid = intTamanhoGrid - 60
            dgwProdutos.Columns("Preco2").DefaultCellStyle.Alignment = DataGridViewContentAlignment.TopRight
            dgwProdutos.Columns("Preco2").DefaultCellStyle.Format = modiPDV.FormatoValor(True)
        Else
            dgwProdutos.Columns("Preco2").Visible = False
        End If
        If modiPDV.Configuracao.CodTabelaPreco3 > 0 Then
            dgwProdutos.Columns("Preco3").Width = 60
            intTamanhoGrid = intTamanhoGrid - 60
            dgwProdutos.Columns("Preco3").DefaultCellStyle.Alignment = DataGridViewContentAlignment.TopRight
            dgwProdutos.Columns("Preco3").DefaultCellStyle.Format = modiPDV.FormatoValor(True)
        Else
            dgwProdutos.Columns("Preco3").Visible = False
        End If

        If Not modiPDV.Configuracao.MostrarReferencia Then
            dgwProdutos.Columns("Referencia").Visible = False
        Else
            dgwProdutos.Columns("Referencia").Visible = True
            dgwProdutos.Columns("Referencia").Width = 80
            intTamanhoGrid = intTamanhoGrid - 80
        End If

        If Not modiPDV.Configuracao.MostrarMarca Then
            dgwProdutos.Columns("Marca").Visible = False

        Else
            dgwProdutos.Columns("Marca").Visible = True
            dgwProdutos.Columns("Marca").Width = 80
            intTamanhoGrid = intTamanhoGrid - 80
        End If

        ' Wrapping together with AllCells row sizing lets long descriptions grow the row height.
        dgwProdutos.Columns("descricao").Width = intTamanhoGrid
        dgwProdutos.Columns("descricao").DefaultCellStyle.WrapMode = DataGridViewTriState.True

        ' These columns come from RetornaProdutos but are kept hidden.
        dgwProdutos.Columns("PermiteVendaFracionada").Visible = False
        dgwProdutos.Columns("ControlarGrade").Visible = False
        dgwProdutos.Columns("ControlarLote").Visible = False
        dgwProdutos.Columns("ControlaLMC").Visible = False
        dgwProdutos.Columns("CodProdutosGrupos").Visible = False
        dgwProdutos.Columns("UsarPesoBalanca").Visible = False
        dgwProdutos.Columns("DescricaoReduzida").Visible = False
        Catch ex As Exception
            modiPDV.HabilitaForm(Me)
            ' Throw without an argument rethrows the same exception with its original stack trace.
            Throw
        End Try

        modiPDV.HabilitaForm(Me)

        ' Selecting all the search text lets the next typing replace the previous query.
        txtPesquisa.SelectionStart = 0
        txtPesquisa.SelectionLength = txtPesquisa.Text.Length

    End Sub

    Public Function PegarCodigoProdutoSelecionado() As Integer
        ' Reads the "cod" cell of the first selected row; with no selected row SelectedRows(0)
        ' throws.
        Return dgwProdutos.Rows(dgwProdutos.SelectedRows(0).Index).Cells("cod").Value
    End Function

    Public Function PegarDescricaoProdutoSelecionado() As String
        Return dgwProdutos.Rows(dgwProdutos.SelectedRows(0).Index).Cells("descricao").Value
    End Function

    Private Sub btnAdicionar_Click(sender As Object, e As EventArgs) Handles btnAdicionar.Click

        ' With ShowDialog, setting DialogResult closes the form and returns OK; an empty grid
        ' leaves the form open.
        If dgwProdutos.Rows.Count > 0 Then
            Me.DialogResult = DialogResult.OK

        End If
    End Sub
End Class
