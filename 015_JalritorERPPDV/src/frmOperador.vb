''' <summary>
''' Asks the user to pick a seller from a list and enter a password, and reports the outcome through
''' the public fields `Liberado` and `CodVendedor`, which the caller reads after the form closes. On
''' load, the combo box is filled from `modiPDV.RetornaVendedores`. Pressing Entrar checks the pair
''' with `modiPDV.VerificaOperador`, passing the connection checkbox state from `frmVenda`. On
''' success it stores the seller code, sets `Liberado` to True and closes. Escape or Sair resets
''' both fields to 0/False and closes. Enter moves focus from the combo box to the password box,
''' then to the Entrar button, without clicking it.
''' </summary>
Public Class frmOperador
    Private modiPDV As New MOD_PDV
    Public Liberado As Boolean = False
    Public CodVendedor As Integer = 0

    Private Sub frmOperador_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Me.Activate()
        Try
            btnEntrar.BackColor = modiPDV.Cor3
            btnSair.BackColor = modiPDV.Cor3
            Me.BackColor = modiPDV.Cor1
            txtSenha.BackColor = modiPDV.Cor5
            cmbVendedores.BackColor = modiPDV.Cor5
            Dim Ds As New DataSet
            Ds = modiPDV.RetornaVendedores
            If Ds.Tables.Count > 0 Then
                modiPDV.CarregaCombo(cmbVendedores, "", "Cod", "Descricao", "", Ds.Tables(0), False)
            Else
                MessageBox.Show("Nenhum vendedor encontrado.", "Vendedores", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If
        Catch ex As Exception
            MessageBox.Show("Não foi possível carregar os vendedores: " & ex.Message, "Vendedores", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub frmOperador_Closing(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
    End Sub

    Private Sub frmPopUpClientes_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        Teclado(e.KeyValue, e.Alt, e.Control, e.Shift)
    End Sub

    Private Sub Teclado(ByVal Tecla As Integer, ByVal Alt As Boolean, ByVal Control As Boolean, ByVal Shift As Boolean)
        Select Case Tecla
            Case Keys.Escape
                CodVendedor = 0
                Liberado = False
                Me.Close()
        End Select
    End Sub

    Private Sub btnEntrar_Click(sender As Object, e As EventArgs) Handles btnEntrar.Click
        Dim blnOK As Boolean = False
        blnOK = modiPDV.VerificaOperador(CInt(cmbVendedores.SelectedValue), txtSenha.Text, My.Forms.frmVenda.chkConexao.Checked)
        If blnOK = True Then
            CodVendedor = CInt(cmbVendedores.SelectedValue)
            Liberado = True
            Me.Close()
        Else
            MessageBox.Show("Senha Inválida! Verifique.", "Senha Inválida!", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            txtSenha.Focus()
        End If
    End Sub

    Private Sub txtSenha_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtSenha.KeyPress
        If e.KeyChar = ChrW(13) Then
            btnEntrar.Focus()
        End If
    End Sub

    Private Sub btnSair_Click(sender As Object, e As EventArgs) Handles btnSair.Click
        CodVendedor = 0
        Liberado = False
        Me.Close()
    End Sub

    Private Sub cmbVendedores_KeyPress(sender As Object, e As KeyPressEventArgs) Handles cmbVendedores.KeyPress
        If e.KeyChar = ChrW(13) Then
            txtSenha.Focus()
        End If
    End Sub
End Class
