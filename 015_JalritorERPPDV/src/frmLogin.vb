''' <summary>
''' Login form for the point-of-sale. On load it takes its colors from a MOD_PDV instance and fills
''' in the last saved user, so the cursor starts in the password box. Enter moves focus from login
''' to password to the button. The button runs Logar, which rejects blank fields and asks MOD_PDV to
''' check the credentials. On success it opens the sales form modally and closes the login only
''' after that form returns.
''' </summary>
Public Class frmLogin

    Private modiPDV As New MOD_PDV

    ''' <summary>
    ''' Holds the text returned by the last VerificaUsuario call. Logar reads it to decide between
    ''' failure and success.
    ''' </summary>
    Private mensagem As String = ""


    Private Sub frmLogin_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Me.WindowState = FormWindowState.Minimized
        Me.WindowState = FormWindowState.Normal
        Me.Activate()


        Me.BackColor = modiPDV.Cor1()
        Me.ShowInTaskbar = True

        Me.StartPosition = FormStartPosition.CenterScreen
        Me.Width = 623
        Me.Height = 307
        Me.Show()

        Me.txtLogin.TextAlign = HorizontalAlignment.Center
        Me.txtSenha.TextAlign = HorizontalAlignment.Center

        Me.txtLogin.BackColor = modiPDV.Cor5()
        Me.txtSenha.BackColor = modiPDV.Cor5()
        Me.btnEntrar.BackColor = modiPDV.Cor3()

        ' existe login gravado?
        If String.IsNullOrEmpty(modiPDV.Configuracao.UltimoUsuarioLogin) Then
            Me.txtLogin.Select()
        Else
            ' se já existe um usuário logado, trasfere para o login e seleciona o campo senha para agilizar
            Me.txtLogin.Text = modiPDV.Configuracao.UltimoUsuarioLogin
            Me.txtSenha.Select()
        End If
    End Sub

    Private Sub Logar()
        modiPDV.DesabilitaForm(Me)

        Dim frmVenda As frmVenda

        ' Spaces are removed only for this emptiness test, so an all-space entry counts as blank.
        ' The untrimmed text is still what VerificaUsuario receives.
        If String.IsNullOrEmpty(txtLogin.Text.Replace(" ", "")) Then
            MessageBox.Show("Login Inválido! Verifique.", "Atenção",
                            MessageBoxButtons.OK, MessageBoxIcon.Error)
            ' Each failure branch calls HabilitaForm to match the DesabilitaForm at the start of
            ' Logar, so the form can be used again.
            modiPDV.HabilitaForm(Me)
            txtLogin.Focus()
        ElseIf String.IsNullOrEmpty(txtSenha.Text.Replace(" ", "")) Then
            MessageBox.Show("Senha Inválido! Verifique.", "Atenção",
                            MessageBoxButtons.OK, MessageBoxIcon.Error)
            modiPDV.HabilitaForm(Me)
            txtSenha.Focus()
        Else

            mensagem = modiPDV.VerificaUsuario(txtLogin.Text, txtSenha.Text)

            ' Any non-empty result from VerificaErro counts as a failed login, but the user sees
            ' the whole message.
            If modiPDV.VerificaErro(mensagem) <> "" Then
                MessageBox.Show(mensagem, "Atenção",
                                MessageBoxButtons.OK, MessageBoxIcon.Error)
                modiPDV.HabilitaForm(Me)
            Else
                If IsNothing(frmVenda) Then
                    Me.WindowState = FormWindowState.Minimized
                    Me.ShowInTaskbar = False
                    frmVenda = New frmVenda
                    ' ShowDialog blocks until the sales form closes, so the lines after it run
                    ' only when the sales session ends.
                    frmVenda.ShowDialog()
                    ' Mono ignores Close on a disabled form, which would leave the login open.
                    modiPDV.HabilitaForm(Me)
                    Me.Close()
                End If
            End If
        End If
    End Sub

    Private Sub btnEntrar_Click(sender As Object, e As EventArgs) Handles btnEntrar.Click
        Logar()
    End Sub

    Private Sub txtLogin_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtLogin.KeyPress
        If e.KeyChar = Chr(13) Then
            txtSenha.Select()
        End If
    End Sub

    Private Sub txtSenha_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtSenha.KeyPress
        If e.KeyChar = Chr(13) Then
            ' Enter here only moves focus to the button. A further Enter or a click runs Logar.
            btnEntrar.Select()
        End If
    End Sub

End Class
