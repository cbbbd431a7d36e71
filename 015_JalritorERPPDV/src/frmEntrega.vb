' Registers the delivery of pre-sales that have been emitted but not yet delivered.
' MontaGridCupons lists the pending pre-sales. A click, or a search that returns one row, passes a
' pre-sale code to MontaGridItens, which loads its items and stores the code in lblCodPreVenda.
' When conference control is configured, each code read in txtConferencia goes to ConfereProduto,
' which checks off one item row, and btnConfirmar is enabled only once no row is still unchecked.
' btnConfirmar then marks the pre-sale in lblCodPreVenda as delivered and reloads the list.
Imports System.Data.SqlClient
Imports Jalritor.Util
Imports Jalritor.Util.BancoDeDados
Imports Jalritor.Util.Forms.StringFormat

Public Class frmEntrega

    ''' <summary>
    ''' modiPDV supplies the configuration flags, the colour scheme and the value helpers; modiDB
    ''' runs the queries; Mensagem keeps the result text of the last update.
    ''' </summary>
    Dim modiPDV As New MOD_PDV : Dim modiDB As New MOD_DB : Dim Mensagem As String
    ''' <summary>
    ''' Shared buffer that MontaGridCupons and MontaGridItens each rebuild from scratch.
    ''' </summary>
    Dim SQL As String
    ''' <summary>
    ''' When positive, the list is restricted to this one pre-sale and the form closes after its
    ''' delivery is registered.
    ''' </summary>
    Dim CodVenda As Integer = 0


    ''' <summary>
    ''' A zero or negative argument leaves CodVenda at 0, so every pending pre-sale is listed.
    ''' </summary>
    Public Sub New(Optional CodVenda As Integer = 0)
        InitializeComponent()
        If CodVenda > 0 Then
            Me.CodVenda = CodVenda
        End If

    End Sub

  
    ''' <summary>
    ''' If a CodVenda was given and the service number is also in use, the later Select wins and
    ''' focus ends in txtNumeroAtendimento. Clearing lblCodPreVenda makes Confirmar report an error
    ''' until a pre-sale is loaded.
    ''' </summary>
    Private Sub frmEntrega_Load(sender As Object, e As EventArgs) Handles Me.Load
        Me.TopLevel = True
        Me.TopMost = True
        Me.BringToFront()
        Me.Activate()
        If CodVenda > 0 Then
            txtConferencia.Select()
        End If
        If modiPDV.Configuracao.UsarNumeroAtendimento = True Then
            txtNumeroAtendimento.Select()
        End If
        lblCodPreVenda.Text = ""
        MontaGridCupons("")
        ' With conference control on, Confirmar stays disabled until ConfereProduto finds every
        ' item checked.
        If modiPDV.Configuracao.UsarControleConferencia = True Then
            btnConfirmar.Enabled = False
            lblConferencia.Visible = True
            txtConferencia.Visible = True
        Else
            btnConfirmar.Enabled = True
            lblConferencia.Visible = False
            txtConferencia.Visible = False
        End If
        btnConfirmar.BackColor = modiPDV.Cor3
        txtConferencia.BackColor = modiPDV.Cor5
        txtNumeroAtendimento.BackColor = modiPDV.Cor5
        dgwCupons.BackgroundColor = modiPDV.Cor1
        dgwCupons.GridColor = modiPDV.Cor1
        dgwCupons.RowsDefaultCellStyle.SelectionBackColor = modiPDV.Cor3
        dgwCupons.RowsDefaultCellStyle.BackColor = modiPDV.Cor1
        dgwCupons.ColumnHeadersDefaultCellStyle.BackColor = modiPDV.Cor2
        dgwItens.BackgroundColor = modiPDV.Cor1
        dgwItens.GridColor = modiPDV.Cor1
        dgwItens.RowsDefaultCellStyle.SelectionBackColor = modiPDV.Cor3
        dgwItens.RowsDefaultCellStyle.BackColor = modiPDV.Cor1
        dgwItens.ColumnHeadersDefaultCellStyle.BackColor = modiPDV.Cor2
    End Sub
    
    Private Sub frmEntrega_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        Teclado(e.KeyValue, e.Alt, e.Control, e.Shift)
    End Sub
    ''' <summary>
    ''' Only Escape is handled; it closes the form.
    ''' </summary>
    Private Sub Teclado(ByVal Tecla As Int32, ByVal Alt As Boolean, ByVal Control As Boolean, ByVal Shift As Boolean)
        Select Case Tecla
            Case Keys.Escape
                Me.Close()


        End Select
    End Sub

    ''' <summary>
    ''' Lists pre-sales whose emitido flag is 1 and whose entregue flag is not 'S'. A null emitido
    ''' counts as 0 and is excluded; a null entregue counts as '' and is included.
    ''' </summary>
    Public Sub MontaGridCupons(ByVal NumeroAtendimento As String)
        Dim dt As New DataTable
        SQL = "select 'PV' as Origem, "
        SQL += " cf.NumeroControle as NumeroControle, "
        SQL += " cf.cod as cod, "
        SQL += " cf.CodNaturezaOperacao as CodNaturezaOperacao, "
        SQL += " cf.codClientes as codClientes, "
        SQL += " cli.descricao as Cliente, "
        SQL += " cf.ValorContabil as TotalVenda, "
        SQL += " fn.descricao as Vendedor, "
        SQL += " cf.Observacoes as OBS  "
        SQL += " from TAB_PreVenda cf "
        SQL += " INNER JOIN TAB_Clientes cli on cli.cod = cf.codClientes "
        SQL += " INNER JOIN TAB_Funcionarios fn on fn.cod = cf.codFuncionarios "
        SQL += " where isnull(cf.emitido,0) = 1 "
        SQL += " and isnull(entregue,'') <> 'S' "
        If NumeroAtendimento <> "" Then
            ' The service number is matched as a substring, so "12" also finds 112 and 120. Single
            ' quotes are doubled so the text stays inside the literal.
            SQL += " and NumeroControle like '%" & Replace(NumeroAtendimento, "'", "''") & "%'"
        End If
        If CodVenda > 0 Then
            SQL += " and cf.Cod = " & CodVenda
        End If
        dt = modiDB.GeraTabela(SQL, "tab")
        dgwCupons.DataSource = dt
        If dt IsNot Nothing Then
            If dt.Rows.Count = 1 Then
                ' Items load automatically only for a single result, and only when service numbers
                ' are off or a number was typed. With numbering on, the empty search at load
                ' therefore does not open the one pending pre-sale by itself.
                If modiPDV.Configuracao.UsarNumeroAtendimento = False Or NumeroAtendimento <> "" Then
                    MontaGridItens(dt.Rows(0).Item("Cod"))
                End If
            End If
        End If

        ' Column lookup by name ignores case, so "Cod" finds the "cod" column.
        ' Columns are named as the query names them: Mono finds a grid column by its exact name.
        If dgwCupons.Rows.Count > 0 Then
            dgwCupons.Columns.Item("Origem").HeaderText = "Origem"
            dgwCupons.Columns.Item("Origem").Width = 43
            dgwCupons.Columns.Item("NumeroControle").HeaderText = "ID"
            dgwCupons.Columns.Item("NumeroControle").Width = 40
            dgwCupons.Columns.Item("cod").HeaderText = "Cod"
            dgwCupons.Columns.Item("cod").Width = 40
            dgwCupons.Columns.Item("CodNaturezaOperacao").HeaderText = "Nat"
            dgwCupons.Columns.Item("CodNaturezaOperacao").Width = 40
            dgwCupons.Columns.Item("codClientes").HeaderText = ""
            dgwCupons.Columns.Item("codClientes").Width = 40
            dgwCupons.Columns.Item("Cliente").HeaderText = "Cliente"
            dgwCupons.Columns.Item("Cliente").Width = 250
            dgwCupons.Columns.Item("TotalVenda").HeaderText = "Valor"
            dgwCupons.Columns.Item("TotalVenda").Width = 150
            dgwCupons.Columns.Item("TotalVenda").DefaultCellStyle.Alignment = DataGridViewContentAlignment.TopRight
            dgwCupons.Columns.Item("Vendedor").HeaderText = "Vendedor"
            dgwCupons.Columns.Item("Vendedor").Width = 60
            dgwCupons.Columns.Item("OBS").HeaderText = "OBS"
            dgwCupons.Columns.Item("OBS").Width = 174
        End If
    End Sub

    ''' <summary>
    ''' Loads the items of one pre-sale. CodigoBarra is the first barcode ordered by Tipo, or 0 when
    ''' the product has none. Conferido starts as 'NAO' and serves as each row's hidden checked
    ''' flag.
    ''' </summary>
    Public Sub MontaGridItens(ByVal CodPreVenda As Integer)
        Dim dt As New DataTable
        SQL = "Select prod.cod, "
        SQL += " prod.Descricao, "
        ' When no grade type matches the left join, the concatenation is null and Grade becomes
        ' ''.
        SQL += " isnull(gr.Linha + ' / ' + gr.Coluna, '') as Grade, "
        SQL += " isnull(it.CodProdutosGradeTipo, 0) as CodProdutosGradeTipo, "
        SQL += " it.Quantidade, "
        SQL += " isnull((Select top 1 b.CodigoBarra From TAB_ProdutosCodigoBarra b "
        SQL += "            Where b.codProdutos = prod.cod "
        SQL += "            order by b.Tipo) "
        SQL += " , 0) as CodigoBarra, "
        SQL += " it.Preco, "
        SQL += " 'NAO' as Conferido "
        SQL += " From tab_PreVendaItens it "
        SQL += " INNER JOIN TAB_Produtos prod on prod.cod = it.codProdutos "
        SQL += " Left Join TAB_ProdutosGradeTipo gr on gr.Cod = it.CodProdutosGradeTipo "
        SQL += " Where it.codPreVenda = " & CodPreVenda
        dt = modiDB.GeraTabela(SQL, "tab")
        ' Clearing first drops the image column added by the previous call, so loading another
        ' pre-sale does not stack extra Conferido columns.
        dgwItens.Columns.Clear()
        dgwItens.DataSource = dt
        If dgwItens.Rows.Count > 0 Then
            dgwItens.Columns.Item("cod").HeaderText = "Cod"
            dgwItens.Columns.Item("cod").Width = 43
            dgwItens.Columns.Item("CodigoBarra").HeaderText = "CodigoBarras"
            dgwItens.Columns.Item("CodigoBarra").Width = 100
            dgwItens.Columns.Item("Descricao").HeaderText = "Produto"
            dgwItens.Columns.Item("Descricao").Width = 150
            dgwItens.Columns.Item("Grade").HeaderText = "Grade"
            dgwItens.Columns.Item("Grade").Width = 100
            dgwItens.Columns.Item("CodProdutosGradeTipo").HeaderText = "CodProdutosGradeTipo"
            dgwItens.Columns.Item("CodProdutosGradeTipo").Width = 100
            dgwItens.Columns.Item("Quantidade").HeaderText = "Qtde"
            dgwItens.Columns.Item("Quantidade").Width = 100
            dgwItens.Columns.Item("Preco").HeaderText = "Preço"
            dgwItens.Columns.Item("Preco").Width = 100
            dgwItens.Columns.Item("Preco").DefaultCellStyle.Alignment = DataGridViewContentAlignment.TopRight

            dgwItens.Columns.Item("Conferido").Visible = False
            dgwItens.Columns.Item("cod").Visible = False
            dgwItens.Columns.Item("Grade").Visible = False
            dgwItens.Columns.Item("CodProdutosGradeTipo").Visible = False

            ' The Grade column is shown as soon as any item has a non-blank grade.
            For I = 0 To dgwItens.RowCount - 1
                If modiPDV.RetornaBranco(dgwItens.Rows.Item(I).Cells.Item("Grade").Value) <> "" Then
                    dgwItens.Columns.Item("Grade").Visible = True
                End If
            Next
            If modiPDV.Configuracao.UsarControleConferencia = True Then
                Dim imgColumn As DataGridViewImageColumn = New DataGridViewImageColumn()
                imgColumn.Image = My.Resources.delete16
                imgColumn.HeaderText = "Conferido"
                ' The image column is appended last, with delete16 as its initial picture.
                ' ConfereProduto addresses it by index Columns.Count - 1, so it must stay the
                ' final column.
                dgwItens.Columns.Insert(dgwItens.Columns.Count, imgColumn)

            End If
        End If
        ' Loading a pre-sale resets the confirm state, so checks made on another pre-sale do not
        ' enable Confirmar here.
        If modiPDV.Configuracao.UsarControleConferencia = True Then
            btnConfirmar.Enabled = False
            lblConferencia.Visible = True
            txtConferencia.Visible = True
        Else
            btnConfirmar.Enabled = True
            lblConferencia.Visible = False
            txtConferencia.Visible = False
        End If
        ' This label holds the selected pre-sale for btnConfirmar. It is set even when the
        ' pre-sale has no items.
        lblCodPreVenda.Text = CodPreVenda
    End Sub

    ''' <summary>
    ''' Both grids keep a 15 px left edge and a 50 px overall margin, so a width of 800 gives grids
    ''' 750 wide. The item grid sits 35 px below the list and extends to 50 px above the form's
    ''' bottom edge.
    ''' </summary>
    Private Sub frmEntrega_Resize(sender As Object, e As EventArgs) Handles Me.Resize
        dgwCupons.Width = Me.Width - 50
        dgwCupons.Left = 15
        dgwItens.Width = Me.Width - 50
        dgwItens.Left = 15

        dgwItens.Top = dgwCupons.Top + dgwCupons.Height + 35
        dgwItens.Height = Me.Height - dgwItens.Top - 50
    End Sub

    ''' <summary>
    ''' Enter runs the search with the typed service number.
    ''' </summary>
    Private Sub txtNumeroAtendimento_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtNumeroAtendimento.KeyPress
        If e.KeyChar = ChrW(13) Then
            MontaGridCupons(modiPDV.RetornaBranco(txtNumeroAtendimento.Text))
        End If
    End Sub

    ''' <summary>
    ''' A blank or zero label means nothing was selected.
    ''' </summary>
    Private Sub btnConfirmar_Click(sender As Object, e As EventArgs) Handles btnConfirmar.Click
        If modiPDV.RetornaZero(lblCodPreVenda.Text) = 0 Then
            MessageBox.Show("Erro: Nenhuma venda selecionada! Verifique.", "Erro:", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Else
            ' Format writes the time as day/month/year and convert style 103 reads it that way, so
            ' these two must stay matched.
            Mensagem = modiDB.ExecutaSQLDBLocal("UPDATE TAB_PreVenda set Entregue = 'S', DataHoraEntrega = convert(datetime,'" & Format(Now, "dd/MM/yyyy HH:mm:ss") & "',103) where cod = " & modiPDV.RetornaZero(lblCodPreVenda.Text))
            ' Any returned text containing "Erro" is treated as a failure; InStr gives a nonzero
            ' position in that case.
            If InStr(Mensagem, "Erro") Then
                MessageBox.Show("Erro: Não foi possível registrar a entrega (" & Mensagem & ")", "Erro:", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Else
                MessageBox.Show("Entrega registrada com sucesso!", "", MessageBoxButtons.OK, MessageBoxIcon.Information)
                If CodVenda > 0 Then
                    Me.Close()
                End If
                ' Because entregue is now 'S', the reload no longer lists the delivered pre-sale.
                lblCodPreVenda.Text = ""
                txtNumeroAtendimento.Text = ""
                dgwItens.DataSource = Nothing
                MontaGridCupons("")
                If modiPDV.Configuracao.UsarNumeroAtendimento = True Then
                    txtNumeroAtendimento.Select()
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Clicks select a pre-sale only when service numbers are off; RowIndex &gt;= 0 ignores header
    ''' clicks.
    ''' </summary>
    Private Sub dgwCupons_CellClick(sender As Object, e As DataGridViewCellEventArgs) Handles dgwCupons.CellClick
        If modiPDV.Configuracao.UsarNumeroAtendimento = False AndAlso e.RowIndex >= 0 Then
            Dim codSelecionado As Integer = dgwCupons.Rows(e.RowIndex).Cells("cod").Value()
            MontaGridItens(codSelecionado)
        End If
    End Sub

    Private Sub txtConferencia_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtConferencia.KeyPress
        If e.KeyChar = ChrW(13) Then
            ConfereProduto(txtConferencia.Text)
        End If
    End Sub

    ''' <summary>
    ''' Non-numeric input is looked up as a grade type code. Numeric input is looked up as a
    ''' barcode, and also as a product code when it has at most 8 characters: "123" is sent as
    ''' product 123 and barcode "123", while "1234567890123" is sent as a barcode with product 0.
    ''' </summary>
    Private Sub ConfereProduto(ByVal Codigo As String)
        Dim CampoKey As String = String.Empty
        Dim CodProdutosGradeTipo As String = String.Empty
        Dim CodProdutoLido As Integer = 0
        Dim CodProdutosGradeTipoLido As String = ""
        Dim CodigoBarraLido As String = ""
        If IsNumeric(Codigo) = False Then
            CodProdutosGradeTipoLido = Codigo
        Else
            CodigoBarraLido = Codigo
            If Len(Codigo) <= 8 Then
                CodProdutoLido = Codigo
            End If
        End If
        If Len(CodProdutoLido) > 8 Then
            CampoKey = "CodigoBarra"
        Else
            CampoKey = "Cod"
        End If
        Dim prodConfirmado As Boolean = False
        Dim todosProdutosOk As Boolean = True
        ' Only a lookup that returns exactly one product goes further; any other result ends with
        ' the not-found warning.
        Dim dtProd As Object = modiPDV.RetornaProdutos(modiPDV.Configuracao.CodEmpresas, CodProdutoLido, CodProdutosGradeTipoLido, CodigoBarraLido, "", False, False, 0)
        If dtProd IsNot Nothing Then
           If dtProd.Rows.Count = 1 Then
                ' The product code and LoteSelecionar from the lookup replace what was read; the
                ' grid rows are compared against these.
                CodProdutoLido = dtProd.Rows(0).Item("Cod")
                CodProdutosGradeTipo = dtProd.Rows(0).Item("LoteSelecionar")
                ' Only the first unchecked matching row is marked, so each read checks one row,
                ' not one unit of quantity. Repeated rows of the same product need one read each.
                For I = 0 To dgwItens.RowCount - 1
                    If dgwItens.Rows(I).Cells(CampoKey).Value = CodProdutoLido And dgwItens.Rows(I).Cells("CodProdutosGradeTipo").Value = CodProdutosGradeTipo And dgwItens.Rows(I).Cells("Conferido").Value = "NAO" Then
                        prodConfirmado = True
                        dgwItens.Rows(I).Cells(dgwItens.Columns.Count - 1).Value = My.Resources.accept16
                        dgwItens.Rows(I).Cells("Conferido").Value = "SIM"
                        Exit For
                    End If
                Next
                ' Stops at the first row still marked 'NAO'.
                For I = 0 To dgwItens.RowCount - 1
                    If dgwItens.Rows(I).Cells("Conferido").Value <> Nothing Then
                        If dgwItens.Rows(I).Cells("Conferido").Value.ToString.ToUpper.Equals("NAO") Then
                            todosProdutosOk = False
                            Exit For
                        End If
                    End If
                Next
            End If
        End If
        txtConferencia.Text = ""
        txtConferencia.Focus()
        ' The warning also appears when the product was found but every matching row was already
        ' checked.
        If prodConfirmado = False Then
            MessageBox.Show("Produto não encotrado! Verifique.", "Atenção:", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        Else
            ' A read here can enable Confirmar but never disables it; only MontaGridItens and the
            ' form's load do that.
            If todosProdutosOk = True Then
                btnConfirmar.Enabled = True
            End If
        End If
    End Sub
End Class
