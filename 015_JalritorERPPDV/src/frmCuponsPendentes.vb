' Lists pending pre-sales in a grid, lets the operator filter them by attendance number (or by
' pre-sale code) and by customer, and then open or cancel one. MontaGrid rebuilds the grid from
' modiPDV.RetornaPreVendasPendentes whenever a filter changes or a cancellation finishes. It then
' sizes the form and centers it over the calling screen, whose bounds come in through the
' constructor. Clicking a row's content calls SelecionaPendente, which loads that pre-sale into
' the serialized sale, item and installment files and closes the form. On a network client it
' first refuses a sale held by another terminal and afterwards marks the sale as reserved for this
' terminal. The sort direction of the number column is kept in _sortOrderCupons, which MontaGrid
' and the header click handler both update.
Imports System.ComponentModel
Imports System.IO
Imports Evvavex.Util

Public Class frmCuponsPendentes

#Region "Declarações"
    Private modiPDV As New MOD_PDV
    Private modiDB As New MOD_DB
    Private Mensagem As String
    Private SQL As String
    ''' <summary>
    ''' Last direction applied when sorting by NumeroControleOrdenacao; MontaGrid sets it to
    ''' Descending, so the first header click switches to Ascending.
    ''' </summary>
    Private _sortOrderCupons As SortOrder
    ''' <summary>
    ''' Bounds of the calling screen, used by MontaGrid to cap the form width and to center the
    ''' form; a zero width or height skips the centering step.
    ''' </summary>
    Private _widthTelaOrigem As Decimal
    Private _heightTelaOrigem As Decimal
    Private _topTelaOrigem As Decimal
    Private _leftTelaOrigem As Decimal
#End Region

#Region "Construtores"

    ''' <summary>
    ''' Only stores the caller's width, height, top and left; nothing is laid out until Load runs
    ''' MontaGrid.
    ''' </summary>
    Public Sub New(ByVal widthTelaOrigem As Decimal, ByVal heightTelaOrigem As Decimal, ByVal topTelaOrigem As Decimal, ByVal leftTelaOrigem As Decimal)

        Me.InitializeComponent()

        _widthTelaOrigem = widthTelaOrigem
        _heightTelaOrigem = heightTelaOrigem
        _topTelaOrigem = topTelaOrigem
        _leftTelaOrigem = leftTelaOrigem
    End Sub

#End Region

#Region "Eventos do Form"

    ''' <summary>
    ''' Applies theme colors from modiPDV, fills the grid, focuses the number box when attendance
    ''' numbers are in use, and hides deletion when configuration blocks it.
    ''' </summary>
    Private Sub frmCuponsPendentes_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Me.Activate()

        Me.BackColor = modiPDV.Cor1
        btnExcluir.BackColor = modiPDV.Cor3

        MontaGrid()

        ' The number box matches NumeroControle only in this mode; otherwise it filters by the
        ' exact pre-sale code, so it does not get initial focus.
        If modiPDV.Configuracao.UsarNumeroAtendimento Then txtNumeroAtendimento.Select()

        If modiPDV.Configuracao.BloquearExclusaoPreVenda Then
            btnExcluir.Visible = False
        Else
            btnExcluir.Visible = True
        End If

        btnExcluir.BackColor = modiPDV.Cor3

        txtNumeroAtendimento.BackColor = modiPDV.Cor5

        dgwCupons.BackgroundColor = modiPDV.Cor1
        dgwCupons.GridColor = modiPDV.Cor1
        dgwCupons.RowsDefaultCellStyle.SelectionBackColor = modiPDV.Cor3
        dgwCupons.RowsDefaultCellStyle.BackColor = modiPDV.Cor1
        dgwCupons.ColumnHeadersDefaultCellStyle.BackColor = modiPDV.Cor2

        modiPDV.AjustarMensagemMenuFiscal(Me)

    End Sub

    Private Sub frmCuponsPendentes_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        Teclado(e.KeyValue, e.Alt, e.Control, e.Shift)
    End Sub

#End Region

#Region "Métodos"

    ''' <summary>
    ''' Only Escape is acted on, and it closes the form without loading any pre-sale.
    ''' </summary>
    Private Sub Teclado(ByVal Tecla As Integer, ByVal Alt As Boolean, ByVal Control As Boolean, ByVal Shift As Boolean)

        Select Case Tecla
            Case Keys.Escape
                Me.Close()
        End Select

    End Sub

    ''' <summary>
    ''' Reloads pending pre-sales and shows either the full table or a filtered copy. Filters become
    ''' a DataTable.Select expression: with attendance numbers enabled, the number box matches
    ''' NumeroControle by substring; otherwise it must equal Cod exactly. A customer code adds an
    ''' equality on codClientes, joined with And. Single quotes are doubled so typed text stays
    ''' inside the literal. Example: number 12 and customer 7 give NumeroControle like '%12%' And
    ''' codClientes = '7'.
    ''' </summary>
    Private Sub MontaGrid()
        Dim table As New DataSet
        Dim Where As String = String.Empty

        table = modiPDV.RetornaPreVendasPendentes()

        ' A Nothing result empties the grid and leaves the form's size and position as they were.
        If table Is Nothing Then
            dgwCupons.DataSource = Nothing
        Else

            Dim Filtro As DataRow()
            ' Clone copies only the schema, so Tabela starts empty and receives just the rows that
            ' pass the filter.
            Dim Tabela As DataTable = table.Tables(0).Clone()

            If txtNumeroAtendimento.Text <> String.Empty Then

                If modiPDV.Configuracao.UsarNumeroAtendimento Then
                    Where = Where & " NumeroControle like '%" & txtNumeroAtendimento.Text.Replace("'", "''") & "%' "
                Else
                    Where = Where & " Cod = '" & txtNumeroAtendimento.Text.Replace("'", "''") & "' "
                End If

            End If

            If txtCodClientes.Text <> String.Empty Then

                If Where <> String.Empty Then
                    Where = Where & " And codClientes = '" & txtCodClientes.Text.Replace("'", "''") & "' "
                Else
                    Where = Where & " codClientes = '" & txtCodClientes.Text.Replace("'", "''") & "' "
                End If

            End If

            ' An empty Where makes Select return every row.
            Filtro = table.Tables(0).Select(Where)

            For Each item As DataRow In Filtro
                Tabela.ImportRow(item)
            Next

            dgwCupons.DataSource = Tabela

            ' With both filters empty, the grid binds to the original table instead of the
            ' filtered copy.
            If txtCodClientes.Text = String.Empty AndAlso txtNumeroAtendimento.Text = String.Empty Then
                dgwCupons.DataSource = table.Tables(0)
            End If

            ' Column setup, resizing and centering run only when the grid has at least one row.
            If dgwCupons.Rows.Count > 0 Then
                dgwCupons.Columns("Origem").HeaderText = "Origem"
                dgwCupons.Columns("Origem").Width = 43

                dgwCupons.Columns("NumeroControle").HeaderText = "Número"
                dgwCupons.Columns("NumeroControle").Width = 50

                dgwCupons.Columns("Cod").Visible = False

                dgwCupons.Columns("CodNaturezaOperacao").HeaderText = "Nat"
                dgwCupons.Columns("CodNaturezaOperacao").Width = 40
                dgwCupons.Columns("CodNaturezaOperacao").Visible = False

                dgwCupons.Columns("CodClientes").HeaderText = "Cód"
                dgwCupons.Columns("CodClientes").Width = 40
                dgwCupons.Columns("Cliente").HeaderText = "Cliente"
                dgwCupons.Columns("Cliente").Width = 250
                dgwCupons.Columns("CPFCNPJ").Visible = False
                dgwCupons.Columns("TotalVenda").HeaderText = "Valor"
                dgwCupons.Columns("TotalVenda").Width = 70
                dgwCupons.Columns("TotalVenda").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                dgwCupons.Columns("TotalVenda").DefaultCellStyle.Format = "###,##0.00"
                dgwCupons.Columns("CodFuncionarios").HeaderText = "Vend"
                dgwCupons.Columns("CodFuncionarios").Width = 50
                dgwCupons.Columns("CodFuncionarios").Visible = False
                dgwCupons.Columns("CodFuncionariosAuxiliar").HeaderText = "Vend Aux"
                dgwCupons.Columns("CodFuncionariosAuxiliar").Width = 80
                dgwCupons.Columns("CodFuncionariosAuxiliar").Visible = False
                dgwCupons.Columns("VendedorAux").HeaderText = "Vendedor Aux"
                dgwCupons.Columns("Observacao").HeaderText = "OBS"
                dgwCupons.Columns("Observacao").Width = 174
                dgwCupons.Columns("DescontoValor").HeaderText = "Desc.$"
                dgwCupons.Columns("DescontoValor").Width = 55
                dgwCupons.Columns("DescontoPercentual").HeaderText = "Desc.%"
                dgwCupons.Columns("DescontoPercentual").Width = 50
                dgwCupons.Columns("AcrescimoValor").HeaderText = "Acre.$"
                dgwCupons.Columns("AcrescimoValor").Width = 50
                dgwCupons.Columns("AcrescimoValor").DefaultCellStyle.Format = "###,##0.00"
                dgwCupons.Columns("ValorLiquido").HeaderText = "Valor Liq."
                dgwCupons.Columns("ValorLiquido").Width = 75
                dgwCupons.Columns("ValorLiquido").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                dgwCupons.Columns("ValorLiquido").DefaultCellStyle.Format = "###,##0.00"
                ' The net value column is shown only when this terminal is configured as the
                ' network server.
                dgwCupons.Columns("ValorLiquido").Visible = modiPDV.Configuracao.Rede = Entidades.Enumerados.TipoRede.Servidor

                dgwCupons.Columns("ValorDescontoPromocoes").Visible = False
                dgwCupons.Columns("ValorFrete").Visible = False
                dgwCupons.Columns("CodCondicoesPagamento").Visible = False
                dgwCupons.Columns("FaturarPeloValorLiquido").Visible = False

                ' NumeroControle starts hidden and becomes visible once any row checked in the
                ' loop has a non-empty number; display order comes from the hidden
                ' NumeroControleOrdenacao column.
                dgwCupons.Columns("NumeroControleOrdenacao").Visible = False
                dgwCupons.Columns("NumeroControle").Visible = False
                Dim larguraColunas As Object
                For it As Integer = 0 To dgwCupons.Rows.Count - 2
                    If dgwCupons.Rows(it).Cells("NumeroControle").Value.ToString <> String.Empty Then
                        dgwCupons.Columns("NumeroControle").Visible = True
                    End If
                    dgwCupons.Columns("NumeroControle").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                    ' Sorts descending by the ordering column and records that direction, which
                    ' the header click handler later reads to decide the next direction.
                    dgwCupons.Sort(Me.dgwCupons.Columns("NumeroControleOrdenacao"), System.ComponentModel.ListSortDirection.Descending)
                    Me._sortOrderCupons = SortOrder.Descending
                Next

                ' Grid width is the sum of the visible column widths plus 43, and the form is 40
                ' wider than the grid. Example: visible columns totaling 600 give a 643 grid and a
                ' 683 form; if the caller is only 650 wide, the form becomes 640 and the grid 600.
                larguraColunas = dgwCupons.Columns.Cast(Of DataGridViewColumn).Where(Function(c) c.Visible).Sum(Function(c) c.Width)
                dgwCupons.Width = CInt(larguraColunas + 43)
                Me.Width = dgwCupons.Width + 40
                If _widthTelaOrigem < Me.Width Then
                    Me.Width = _widthTelaOrigem - 10
                    dgwCupons.Width = Me.Width - 40
                End If


                ' Centers the form horizontally on the caller and vertically around height / 2.2,
                ' which sits above the middle. Example: caller top 0, height 880 and form height
                ' 400 give y = 400 - 200 = 200.
                If _widthTelaOrigem > 0 AndAlso _heightTelaOrigem > 0 Then
                    Dim x As Integer = ConversorHelper.Int((_leftTelaOrigem + (_widthTelaOrigem / 2)) - (Me.Size.Width / 2))
                    Dim y As Integer = ConversorHelper.Int((_topTelaOrigem + (_heightTelaOrigem / 2.2D)) - (Me.Size.Height / 2))
                    Me.Location = New Point(x, y)
                End If
            End If

        End If

    End Sub

    ''' <summary>
    ''' Loads the pre-sale at grid row Index as the current sale. It builds a Venda from the row's
    ''' cells, serializes it, and has modiPDV write the items and the installments. On a network
    ''' client the reservation is checked first and recorded afterwards.
    ''' </summary>
    Private Sub SelecionaPendente(ByVal Index As Object)

        Dim venda As Entidades.Venda
        Dim Parcelas As List(Of Entidades.ParcelasVenda)

        'PROCURA VENDAS JÁ RESERVADAS^^^

        If modiPDV.Configuracao.Rede = Entidades.Enumerados.TipoRede.Cliente Then

            ' Reads VendaReservada for the row's Cod; only a reserved sale goes on to the terminal
            ' check below.
            If ConversorHelper.Bool(modiPDV.PegaCampo("TAB_PreVenda", "VendaReservada", CInt(modiPDV.RetornaZero(dgwCupons.Rows(CInt(Index)).Cells("Cod").Value)), "", "Cod")) Then

                Dim CodTerminal As Integer = CInt(modiPDV.RetornaZero(modiPDV.PegaCampo("TAB_PreVenda", "CodTerminalVendaReservada", CInt(modiPDV.RetornaZero(dgwCupons.Rows(CInt(Index)).Cells("Cod").Value)), "", "Cod")))

                ' A reservation held by this same terminal passes, so only a different terminal
                ' blocks the load and leaves the form open.
                If Not CodTerminal = modiPDV.Configuracao.CodTerminal Then
                    MessageBox.Show("Atenção: Não é possível abrir a venda, pois a mesma está aberta no terminal [" & CodTerminal & "]!", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    Exit Sub
                End If

            End If

        End If

        'CÓDIGO PADRÃO DE FUNCIONAMENTO^^^

        If File.Exists(Entidades.Serializacao(Of Entidades.Venda).CarregaPathArquivo(Entidades.Enumerados.pathArquivo.Venda)) Then Kill(Entidades.Serializacao(Of Entidades.Venda).CarregaPathArquivo(Entidades.Enumerados.pathArquivo.Venda))
        ' Together with the sale file above, removes the previous sale's serialized files before
        ' the selected pre-sale's files are written.
        If File.Exists(Entidades.Serializacao(Of Entidades.ItemVenda).CarregaPathArquivo(Entidades.Enumerados.pathArquivo.ItemVenda)) Then Kill(Entidades.Serializacao(Of Entidades.ItemVenda).CarregaPathArquivo(Entidades.Enumerados.pathArquivo.ItemVenda))
        If File.Exists(Entidades.Serializacao(Of Entidades.ItemVenda).CarregaPathArquivo(Entidades.Enumerados.pathArquivo.ParcelasVenda)) Then Kill(Entidades.Serializacao(Of Entidades.ParcelasVenda).CarregaPathArquivo(Entidades.Enumerados.pathArquivo.ParcelasVenda))

        venda = New Entidades.Venda

        venda.Cod = dgwCupons.Rows(CInt(Index)).Cells("Cod").Value
        venda.NumeroControle = modiPDV.RetornaBranco(dgwCupons.Rows(CInt(Index)).Cells("NumeroControle").Value)
        venda.Origem = modiPDV.RetornaBranco(dgwCupons.Rows(CInt(Index)).Cells("Origem").Value)
        venda.CodClientes = CInt(modiPDV.RetornaZero(dgwCupons.Rows(CInt(Index)).Cells("CodClientes").Value))
        ' Sales whose origin is OS do not take CodNaturezaOperacao from the row.
        If Not venda.Origem = "OS" Then
            venda.CodNaturezaOperacao = CInt(modiPDV.RetornaZero(dgwCupons.Rows(CInt(Index)).Cells("CodNaturezaOperacao").Value))
        End If
        venda.CodFuncionarios = CInt(modiPDV.RetornaZero(dgwCupons.Rows(CInt(Index)).Cells("CodFuncionarios").Value))
        venda.CodFuncionariosAuxiliar = CInt(modiPDV.RetornaZero(dgwCupons.Rows(CInt(Index)).Cells("CodFuncionariosAuxiliar").Value))
        venda.Observacao = modiPDV.RetornaBranco(dgwCupons.Rows(CInt(Index)).Cells("Observacao").Value)
        venda.ValorDescontoPromocoes = CStr(modiPDV.RetornaZero(dgwCupons.Rows(CInt(Index)).Cells("ValorDescontoPromocoes").Value))
        venda.DescricaoConsumidorFinal = modiPDV.RetornaBranco(dgwCupons.Rows(CInt(Index)).Cells("Cliente").Value)
        venda.CPFCNPJConsumidorFinal = modiPDV.RetornaBranco(dgwCupons.Rows(CInt(Index)).Cells("CPFCNPJ").Value)
        ' The serialized copy is flagged as reserved; on clients, TAB_PreVenda is flagged further
        ' below.
        venda.VendaReservada = True
        venda.ValorFrete = modiPDV.RetornaZero(dgwCupons.Rows(CInt(Index)).Cells("ValorFrete").Value)
        venda.CodCondicoesPagamento = CInt(modiPDV.RetornaZero(dgwCupons.Rows(CInt(Index)).Cells("CodCondicoesPagamento").Value))

        ' For PD-origin pre-sales with FaturarPeloValorLiquido = 1, discount value, discount
        ' percentage and surcharge are set to zero; all other sales copy the three values from the
        ' row.
        If venda.Origem = "PD" AndAlso modiPDV.RetornaZero(dgwCupons.Rows(CInt(Index)).Cells("FaturarPeloValorLiquido").Value) = 1 Then
            venda.DescontoPercentual = 0
            venda.DescontoValor = 0
            venda.AcrescimoValor = 0
        Else
            venda.DescontoValor = modiPDV.RetornaZero(dgwCupons.Rows(CInt(Index)).Cells("DescontoValor").Value)
            venda.DescontoPercentual = modiPDV.RetornaZero(dgwCupons.Rows(CInt(Index)).Cells("DescontoPercentual").Value)
            venda.AcrescimoValor = modiPDV.RetornaZero(dgwCupons.Rows(CInt(Index)).Cells("AcrescimoValor").Value)
        End If

        ' The sale is serialized before modiPDV.GravaItensVenda writes its items, keyed by the
        ' same Cod and Origem.
        Entidades.Serializacao(Of Entidades.Venda).Serialize(venda, Entidades.Enumerados.pathArquivo.Venda)
        modiPDV.GravaItensVenda(venda.Cod, venda.Origem)

        'Modificação para trabalhar com mais de uma condição de pagamento em pré-vendas^^^
        Parcelas = modiPDV.RetornaPreVendaParcelas(venda.Cod, venda.Origem)
        ' Written under the ParcelasVenda path, whose old file was removed before the sale was
        ' built.
        Entidades.Serializacao(Of Entidades.ParcelasVenda).Serialize(Parcelas, Entidades.Enumerados.pathArquivo.ParcelasVenda)

        ' Marca a prevenda como LEITURA para evitar abertura em mais de um terminal
        If modiPDV.Configuracao.Rede = Entidades.Enumerados.TipoRede.Cliente Then
            ' Sets the same two columns that the reservation check at the start of this method
            ' reads: the reservation flag, then this terminal's code.
            modiDB.ExecutaSQLDBLocal("UPDATE TAB_PreVenda SET VendaReservada = 1 Where Cod = " & modiPDV.RetornaZero(dgwCupons.Rows(CInt(Index)).Cells("Cod").Value))
            modiDB.ExecutaSQLDBLocal("UPDATE TAB_PreVenda SET CodTerminalVendaReservada = " & modiPDV.Configuracao.CodTerminal & " Where Cod = " & modiPDV.RetornaZero(dgwCupons.Rows(CInt(Index)).Cells("Cod").Value))

        End If

        ' Reached only after a successful load; the early exit for a sale held by another terminal
        ' keeps the form open.
        Me.Close()
    End Sub

#End Region

#Region "Eventos"
    ''' <summary>
    ''' A click on cell content in any data row loads that pre-sale; header clicks arrive with
    ''' RowIndex -1 and are ignored.
    ''' </summary>
    Private Sub dgwCupons_CellContentClick(sender As Object, e As DataGridViewCellEventArgs) Handles dgwCupons.CellContentClick
        If e.RowIndex > -1 Then
            SelecionaPendente(CInt(e.RowIndex))
        End If
    End Sub

    ''' <summary>
    ''' Cancels the selected pre-sale after confirmation, an optional operator login and a mandatory
    ''' reason. The form is disabled while this runs, and each early exit re-enables it. It acts
    ''' only when the grid has more than one row, takes Cod from the first selected row, and rejects
    ''' Cod 0. After modiPDV.CancelaPreVenda it shows any returned message containing "Erro:" and
    ''' then rebuilds the grid.
    ''' </summary>
    Private Sub btnExcluir_Click(sender As Object, e As EventArgs) Handles btnExcluir.Click

        If MessageBox.Show("Tem Certeza que deseja excluir a Pré-Venda?", "Exclusão", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.No Then
            Exit Sub
        End If

        modiPDV.DesabilitaForm(Me)

        Dim SelectedItem As Integer
        Dim Motivo As String
        Dim Login As frmOperador

        If dgwCupons.Rows.Count > 1 Then

            SelectedItem = CInt(dgwCupons.Rows(dgwCupons.SelectedRows(0).Index).Cells("Cod").Value)

            If SelectedItem = 0 Then
                modiPDV.HabilitaForm(Me)
                MessageBox.Show("Erro: Selecione o item a ser excluído.", "Exclusão", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Exit Sub
            End If

            ' The login prompt appears only when configuration requires it; if the operator is not
            ' cleared, the cancellation stops.
            If modiPDV.Configuracao.SolicitarLoginCancelarPreVenda Then
                If IsNothing(Login) Then

                    Login = New frmOperador
                    Login.ShowDialog()

                    If Not Login.Liberado Then
                        modiPDV.HabilitaForm(Me)
                        Exit Sub
                    End If

                End If
            End If

            Motivo = InputBox("Informe o Motivo de Cancelamento", "Motivo")

            ' An empty reason, which includes pressing Cancel in the InputBox, aborts the
            ' cancellation.
            If Motivo = "" Then
                modiPDV.HabilitaForm(Me)
                MessageBox.Show("É necessário informar o motivo para cancelar uma pré-venda! verifique.", "Atenção:", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Exit Sub
            End If

            Mensagem = modiPDV.CancelaPreVenda(CInt(SelectedItem), Motivo)
            If InStr(Mensagem, "Erro:") Then
                modiPDV.HabilitaForm(Me)
                MessageBox.Show(Mensagem, "Erro:", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End If

            ' MontaGrid runs whether or not the cancellation reported an error.
            MontaGrid()

        End If

        modiPDV.HabilitaForm(Me)
    End Sub

    ''' <summary>
    ''' Only Enter applies the number filter; typing by itself does not refresh the grid.
    ''' </summary>
    Private Sub txtNumeroAtendimento_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtNumeroAtendimento.KeyPress
        If e.KeyChar = ChrW(Keys.Enter) Then
            MontaGrid()
        End If
    End Sub

    Private Sub btnProcuraClientes_Click(sender As Object, e As EventArgs) Handles btnProcuraClientes.Click
        AbreProcuraClientes()
    End Sub

    ''' <summary>
    ''' Enter looks up the typed code, and Val turns non-numeric text into 0. The grid is filtered
    ''' again only when the customer exists, in which case the name box is filled.
    ''' </summary>
    Private Sub txtCodClientes_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtCodClientes.KeyPress
        If e.KeyChar = ChrW(Keys.Enter) Then
            Dim Tabela As DataTable
            Tabela = modiPDV.PegaDadosCliente(Val(txtCodClientes.Text))
            If Tabela.Rows.Count > 0 Then
                txtDescricaoClientes.Text = Tabela.Rows(0).Item("Descricao")

                MontaGrid()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Erasing the code with Backspace clears the name and refreshes the grid without the customer
    ''' filter.
    ''' </summary>
    Private Sub txtCodClientes_KeyUp(sender As Object, e As KeyEventArgs) Handles txtCodClientes.KeyUp
        If e.KeyCode = Keys.Back Then
            If txtCodClientes.Text = String.Empty Then
                txtDescricaoClientes.Text = ""

                MontaGrid()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Erasing the name clears the code, so MontaGrid drops the customer filter; the filter reads
    ''' only the code box.
    ''' </summary>
    Private Sub txtDescricaoClientes_KeyUp(sender As Object, e As KeyEventArgs) Handles txtDescricaoClientes.KeyUp
        If e.KeyCode = Keys.Back Then
            If txtDescricaoClientes.Text = String.Empty Then
                txtCodClientes.Text = ""

                MontaGrid()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Opens the customer picker modally. A positive CodClientes fills the code box, loads the name
    ''' and filters the grid again, following the same path as pressing Enter in the code box.
    ''' </summary>
    Private Sub AbreProcuraClientes()
        Dim procuraClientes As frmPopUpClientes

        If IsNothing(procuraClientes) Then
            procuraClientes = New frmPopUpClientes
            procuraClientes.ShowDialog()
            Dim Tabela As DataTable

            If procuraClientes.CodClientes > 0 Then
                txtCodClientes.Text = procuraClientes.CodClientes
                Tabela = modiPDV.PegaDadosCliente(Val(txtCodClientes.Text))
                If Tabela.Rows.Count > 0 Then
                    txtDescricaoClientes.Text = Tabela.Rows(0).Item("Descricao")

                    MontaGrid()
                End If
            End If

        End If
    End Sub

#End Region

    ''' <summary>
    ''' Clicking the Número header toggles between descending and ascending order by the hidden
    ''' NumeroControleOrdenacao column, not by the displayed text, and records the new direction.
    ''' </summary>
    Private Sub dgwCupons_ColumnHeaderMouseClick(sender As Object, e As DataGridViewCellMouseEventArgs) Handles dgwCupons.ColumnHeaderMouseClick

        If e.ColumnIndex = Me.dgwCupons.Columns("NumeroControle").Index Then
            If Me._sortOrderCupons = SortOrder.Ascending Then
                Me.dgwCupons.Sort(Me.dgwCupons.Columns("NumeroControleOrdenacao"), System.ComponentModel.ListSortDirection.Descending)
                Me._sortOrderCupons = SortOrder.Descending
            Else
                Me.dgwCupons.Sort(Me.dgwCupons.Columns("NumeroControleOrdenacao"), System.ComponentModel.ListSortDirection.Ascending)
                Me._sortOrderCupons = SortOrder.Ascending
            End If
        End If
    End Sub

End Class
