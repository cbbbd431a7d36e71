' Shows a pop-up where the user searches for a client by code or description and picks one; the
' chosen code is left in CodClientes for the caller to read after the form closes. Enter in either
' text box runs PesquisaClientes, which asks MOD_PDV for the matching rows, binds them to the grid
' and returns text starting with "Erro:" when nothing usable comes back. A click or Enter on a
' grid row goes to SelecionaCliente, which stores the code and closes the form. Escape closes
' without choosing, so CodClientes keeps its starting value of 0.
Imports Jalritor.Integracoes
Imports Jalritor.NF_e
Imports Evvavex.Util

Public Class frmPopUpClientes

    Dim modiPDV As New MOD_PDV

    Dim Mensagem As String

    ''' <summary>
    ''' Stays 0 unless SelecionaCliente reads a code from a grid row.
    ''' </summary>
    Public CodClientes As Integer = 0

    Private Sub frmPopUpClientes_Load(sender As Object, e As EventArgs) Handles Me.Load
        Me.Activate()
        Try

            Me.BackColor = modiPDV.Cor1
            dgwClientes.BackgroundColor = modiPDV.Cor1

            dgwClientes.GridColor = modiPDV.Cor1
            dgwClientes.RowsDefaultCellStyle.SelectionBackColor = modiPDV.Cor3
            dgwClientes.RowsDefaultCellStyle.BackColor = modiPDV.Cor1
            dgwClientes.ColumnHeadersDefaultCellStyle.BackColor = modiPDV.Cor2
            txtCod.BackColor = modiPDV.Cor5
            txtDescricao.BackColor = modiPDV.Cor5

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
        ' Focus starts on the description box, so typing a name and pressing Enter searches right
        ' away.
        txtDescricao.Select()

        modiPDV.AjustarMensagemMenuFiscal(Me)

    End Sub

    Private Sub frmPopUpClientes_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        Teclado(e.KeyValue, e.Alt, e.Control, e.Shift)
    End Sub
    ''' <summary>
    ''' F3 moves focus back to the description box and selects its whole text, so the next typing
    ''' replaces the old search.
    ''' </summary>
    Sub Teclado(Tecla As Integer, Alt As Boolean, Control As Boolean, Shift As Boolean)
        Select Case Tecla
            Case Keys.Escape
                Close()
            Case Keys.F3
                txtDescricao.Focus()
                txtDescricao.SelectionStart = 0
                txtDescricao.SelectionLength = txtDescricao.Text.Length
        End Select
    End Sub

    Private Sub txtCod_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtCod.KeyPress
        'acionar a pesquisa de clientes
        If e.KeyChar = Chr(13) Then
            Mensagem = PesquisaClientes()

            ' Search failures are recognised only by the "Erro:" text inside the returned message,
            ' and an empty string means success.
            If InStr(Mensagem, "Erro:") <> 0 Then
                MessageBox.Show(Mensagem, "Atenção!", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Exit Sub
            Else

            End If
        Else

        End If
    End Sub

    Private Sub txtDescricao_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtDescricao.KeyPress
        'acionar a pesquisa de clientes
        If e.KeyChar = Chr(13) Then
            Mensagem = PesquisaClientes()

            If InStr(Mensagem, "Erro:") <> 0 Then
                MessageBox.Show(Mensagem, "Atenção!", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Exit Sub
            Else

            End If
        Else

        End If
    End Sub
    Function PesquisaClientes() As String

        Dim MensagemErro As String = ""
        ' The form stays disabled during the query, and each return path below calls HabilitaForm
        ' before leaving.
        modiPDV.DesabilitaForm(Me)

        Dim dtNF As New DataTable

        ' Val reads the leading number of the code text, so "12a" searches code 12, and an empty
        ' or non-numeric box passes 0.
        dtNF = modiPDV.RetornaClientes(CInt(Val(txtCod.Text)), "", txtDescricao.Text)

        If dtNF IsNot Nothing Then
            If dtNF.Rows.Count > 0 Then
                ' The sort is set on DefaultView, which is the view the grid shows when it is
                ' bound to the table.
                dtNF.DefaultView.Sort = "Descricao"
            End If
        End If
        dgwClientes.DataSource = dtNF

        ' A result with at most one grid row is treated as not found: both boxes and the grid are
        ' cleared and the error text is returned.
        If dgwClientes.Rows.Count <= 1 Then
            txtCod.Text = ""
            txtDescricao.Text = ""
            dgwClientes.DataSource = Nothing

            modiPDV.HabilitaForm(Me)

            MensagemErro = "Erro: Cliente" + " " + "Não Encontrado!, Verifique."
            Return MensagemErro
        Else
            'FORMATANDO GRID
            dgwClientes.Columns("Cod").Width = 50
            dgwClientes.Columns("Descricao").Width = 300
            dgwClientes.Columns("Endereco").Width = 100
            dgwClientes.Columns("Cidade").Width = 110
            dgwClientes.Columns("UF").Width = 40
        End If

        modiPDV.HabilitaForm(Me)

        If dgwClientes.Rows.Count >= 1 Then dgwClientes.Focus()

        Return String.Empty

    End Function

    Private Sub dgwClientes_CellClick(sender As Object, e As DataGridViewCellEventArgs) Handles dgwClientes.CellClick
        If e.RowIndex >= 0 Then
            Mensagem = SelecionaCliente(e.RowIndex)
        Else
            ' A click on the header row gives RowIndex -1, which becomes "-1". That text has no
            ' "Erro", so nothing is shown.
            Mensagem = CStr(e.RowIndex)
        End If

        If InStr(Mensagem, "Erro") <> 0 Then
            MessageBox.Show(Mensagem, "Atenção!", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        Else

        End If
    End Sub

    Private Sub dgwClientes_KeyDown(sender As Object, e As KeyEventArgs) Handles dgwClientes.KeyDown
        If e.KeyValue = Keys.Enter AndAlso dgwClientes.SelectedRows.Count > 0 Then
            SelecionaCliente(dgwClientes.SelectedRows(0).Index)
        End If
    End Sub
    Function SelecionaCliente(Index As Integer) As String
        Try
            CodClientes = ConversorHelper.Int(dgwClientes.Rows(Index).Cells("Cod").Value)
            Me.Close()
        Catch ex As Exception
            ' The message starts with "Erro", so the CellClick handler shows it in an error box.
            Return "Erro: " & Err.Description
        End Try
        Return Nothing
    End Function
End Class
