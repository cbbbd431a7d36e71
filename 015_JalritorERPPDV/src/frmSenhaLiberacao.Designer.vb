<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSenhaLiberacao
	Inherits System.Windows.Forms.Form

	'Descartar substituições de formulário para limpar a lista de componentes.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

	'Exigido pelo Windows Form Designer
	Private components As System.ComponentModel.IContainer

	'OBSERVAÇÃO: o procedimento a seguir é exigido pelo Windows Form Designer
	'Pode ser modificado usando o Windows Form Designer.  
	'Não o modifique usando o editor de códigos.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.btnCancelar = New System.Windows.Forms.Button()
        Me.lblSenha = New System.Windows.Forms.Label()
        Me.txtSenha = New System.Windows.Forms.TextBox()
        Me.lblUsuario = New System.Windows.Forms.Label()
        Me.txtLogin = New System.Windows.Forms.TextBox()
        Me.btnOK = New System.Windows.Forms.Button()
        Me.pnlComponetes = New System.Windows.Forms.Panel()
        Me.txtMensagemExibicao = New System.Windows.Forms.TextBox()
        Me.pnlComponetes.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnCancelar
        '
        Me.btnCancelar.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnCancelar.Location = New System.Drawing.Point(212, 84)
        Me.btnCancelar.Name = "btnCancelar"
        Me.btnCancelar.Size = New System.Drawing.Size(75, 23)
        Me.btnCancelar.TabIndex = 34
        Me.btnCancelar.Text = "Cancelar"
        Me.btnCancelar.UseVisualStyleBackColor = True
        '
        'lblSenha
        '
        Me.lblSenha.AutoSize = True
        Me.lblSenha.Location = New System.Drawing.Point(45, 54)
        Me.lblSenha.Name = "lblSenha"
        Me.lblSenha.Size = New System.Drawing.Size(41, 13)
        Me.lblSenha.TabIndex = 33
        Me.lblSenha.Text = "Senha:"
        '
        'txtSenha
        '
        Me.txtSenha.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtSenha.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!)
        Me.txtSenha.Location = New System.Drawing.Point(97, 47)
        Me.txtSenha.Name = "txtSenha"
        Me.txtSenha.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtSenha.Size = New System.Drawing.Size(190, 26)
        Me.txtSenha.TabIndex = 32
        '
        'lblUsuario
        '
        Me.lblUsuario.AutoSize = True
        Me.lblUsuario.Location = New System.Drawing.Point(45, 19)
        Me.lblUsuario.Name = "lblUsuario"
        Me.lblUsuario.Size = New System.Drawing.Size(46, 13)
        Me.lblUsuario.TabIndex = 31
        Me.lblUsuario.Text = "Usuário:"
        '
        'txtLogin
        '
        Me.txtLogin.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtLogin.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!)
        Me.txtLogin.Location = New System.Drawing.Point(97, 12)
        Me.txtLogin.Name = "txtLogin"
        Me.txtLogin.Size = New System.Drawing.Size(190, 26)
        Me.txtLogin.TabIndex = 30
        '
        'btnOK
        '
        Me.btnOK.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnOK.Location = New System.Drawing.Point(97, 84)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(75, 23)
        Me.btnOK.TabIndex = 28
        Me.btnOK.Text = "OK"
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'pnlComponetes
        '
        Me.pnlComponetes.Controls.Add(Me.txtLogin)
        Me.pnlComponetes.Controls.Add(Me.btnOK)
        Me.pnlComponetes.Controls.Add(Me.btnCancelar)
        Me.pnlComponetes.Controls.Add(Me.lblUsuario)
        Me.pnlComponetes.Controls.Add(Me.lblSenha)
        Me.pnlComponetes.Controls.Add(Me.txtSenha)
        Me.pnlComponetes.Location = New System.Drawing.Point(131, 42)
        Me.pnlComponetes.Name = "pnlComponetes"
        Me.pnlComponetes.Size = New System.Drawing.Size(349, 120)
        Me.pnlComponetes.TabIndex = 36
        '
        'txtMensagemExibicao
        '
        Me.txtMensagemExibicao.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtMensagemExibicao.Cursor = System.Windows.Forms.Cursors.No
        Me.txtMensagemExibicao.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte), True)
        Me.txtMensagemExibicao.Location = New System.Drawing.Point(24, 2)
        Me.txtMensagemExibicao.Margin = New System.Windows.Forms.Padding(2)
        Me.txtMensagemExibicao.Multiline = True
        Me.txtMensagemExibicao.Name = "txtMensagemExibicao"
        Me.txtMensagemExibicao.ReadOnly = True
        Me.txtMensagemExibicao.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtMensagemExibicao.Size = New System.Drawing.Size(563, 35)
        Me.txtMensagemExibicao.TabIndex = 42
        Me.txtMensagemExibicao.Text = "Liberação de Venda"
        Me.txtMensagemExibicao.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'frmSenhaLiberacao
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(614, 166)
        Me.Controls.Add(Me.pnlComponetes)
        Me.Controls.Add(Me.txtMensagemExibicao)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Name = "frmSenhaLiberacao"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Senha Liberação"
        Me.pnlComponetes.ResumeLayout(False)
        Me.pnlComponetes.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents btnCancelar As System.Windows.Forms.Button
    Friend WithEvents lblSenha As System.Windows.Forms.Label
    Friend WithEvents txtSenha As System.Windows.Forms.TextBox
    Friend WithEvents lblUsuario As System.Windows.Forms.Label
    Friend WithEvents txtLogin As System.Windows.Forms.TextBox
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents pnlComponetes As System.Windows.Forms.Panel
    Friend WithEvents txtMensagemExibicao As System.Windows.Forms.TextBox
End Class
