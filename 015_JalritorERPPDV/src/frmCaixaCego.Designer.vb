<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmCaixaCego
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

    'OBSERVE: o procedimento a seguir é exigido pelo Windows Form Designer
    'Ele pode ser modificado usando o Windows Form Designer.  
    'Não o modifique usando o editor de códigos.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmCaixaCego))
        Me.lblUsuario = New System.Windows.Forms.Label()
        Me.lblBanco = New System.Windows.Forms.Label()
        Me.lblCaixa = New System.Windows.Forms.Label()
        Me.lblFormasPagamento = New System.Windows.Forms.Label()
        Me.lblValores = New System.Windows.Forms.Label()
        Me.lblDinheiro = New System.Windows.Forms.Label()
        Me.lblCheque = New System.Windows.Forms.Label()
        Me.lblCartaoCredito = New System.Windows.Forms.Label()
        Me.lblCartaoDebito = New System.Windows.Forms.Label()
        Me.lblAPrazo = New System.Windows.Forms.Label()
        Me.BtnGravar = New System.Windows.Forms.Button()
        Me.txtValorDinheiro = New System.Windows.Forms.TextBox()
        Me.txtValorCheque = New System.Windows.Forms.TextBox()
        Me.txtValorCartaoCredito = New System.Windows.Forms.TextBox()
        Me.txtValorCartaoDebito = New System.Windows.Forms.TextBox()
        Me.txtValorAPrazo = New System.Windows.Forms.TextBox()
        Me.lblCodEmpresas = New System.Windows.Forms.Label()
        Me.lblCodCaixaFechamento = New System.Windows.Forms.Label()
        Me.lblCodBancos = New System.Windows.Forms.Label()
        Me.lblCodUsuariosCaixa = New System.Windows.Forms.Label()
        Me.txtValorPix = New System.Windows.Forms.TextBox()
        Me.lblPix = New System.Windows.Forms.Label()
        Me.lblBancoDescricao = New System.Windows.Forms.Label()
        Me.lblUsuarioDescricao = New System.Windows.Forms.Label()
        Me.lblCaixaDescricao = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'lblUsuario
        '
        Me.lblUsuario.AutoSize = True
        Me.lblUsuario.Font = New System.Drawing.Font("Segoe UI", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblUsuario.ForeColor = System.Drawing.Color.Gray
        Me.lblUsuario.Location = New System.Drawing.Point(17, 50)
        Me.lblUsuario.Name = "lblUsuario"
        Me.lblUsuario.Size = New System.Drawing.Size(72, 23)
        Me.lblUsuario.TabIndex = 0
        Me.lblUsuario.Text = "Usuário:"
        '
        'lblBanco
        '
        Me.lblBanco.AutoSize = True
        Me.lblBanco.Font = New System.Drawing.Font("Segoe UI", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblBanco.ForeColor = System.Drawing.Color.Gray
        Me.lblBanco.Location = New System.Drawing.Point(28, 14)
        Me.lblBanco.Name = "lblBanco"
        Me.lblBanco.Size = New System.Drawing.Size(61, 23)
        Me.lblBanco.TabIndex = 1
        Me.lblBanco.Text = "Banco:"
        '
        'lblCaixa
        '
        Me.lblCaixa.AutoSize = True
        Me.lblCaixa.Font = New System.Drawing.Font("Segoe UI", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCaixa.ForeColor = System.Drawing.Color.Gray
        Me.lblCaixa.Location = New System.Drawing.Point(528, 50)
        Me.lblCaixa.Name = "lblCaixa"
        Me.lblCaixa.Size = New System.Drawing.Size(55, 23)
        Me.lblCaixa.TabIndex = 2
        Me.lblCaixa.Text = "Caixa:"
        '
        'lblFormasPagamento
        '
        Me.lblFormasPagamento.Font = New System.Drawing.Font("Segoe UI", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblFormasPagamento.ForeColor = System.Drawing.Color.Gray
        Me.lblFormasPagamento.Location = New System.Drawing.Point(105, 89)
        Me.lblFormasPagamento.Name = "lblFormasPagamento"
        Me.lblFormasPagamento.Size = New System.Drawing.Size(243, 31)
        Me.lblFormasPagamento.TabIndex = 3
        Me.lblFormasPagamento.Text = "Formas de pagamento"
        Me.lblFormasPagamento.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblValores
        '
        Me.lblValores.AutoSize = True
        Me.lblValores.Font = New System.Drawing.Font("Segoe UI", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblValores.ForeColor = System.Drawing.Color.Gray
        Me.lblValores.Location = New System.Drawing.Point(356, 90)
        Me.lblValores.Name = "lblValores"
        Me.lblValores.Size = New System.Drawing.Size(75, 28)
        Me.lblValores.TabIndex = 4
        Me.lblValores.Text = "Valores"
        '
        'lblDinheiro
        '
        Me.lblDinheiro.AutoSize = True
        Me.lblDinheiro.Font = New System.Drawing.Font("Segoe UI", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblDinheiro.ForeColor = System.Drawing.Color.Gray
        Me.lblDinheiro.Location = New System.Drawing.Point(262, 137)
        Me.lblDinheiro.Name = "lblDinheiro"
        Me.lblDinheiro.Size = New System.Drawing.Size(79, 23)
        Me.lblDinheiro.TabIndex = 5
        Me.lblDinheiro.Text = "Dinheiro:"
        '
        'lblCheque
        '
        Me.lblCheque.AutoSize = True
        Me.lblCheque.Font = New System.Drawing.Font("Segoe UI", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCheque.ForeColor = System.Drawing.Color.Gray
        Me.lblCheque.Location = New System.Drawing.Point(267, 225)
        Me.lblCheque.Name = "lblCheque"
        Me.lblCheque.Size = New System.Drawing.Size(73, 23)
        Me.lblCheque.TabIndex = 7
        Me.lblCheque.Text = "Cheque:"
        '
        'lblCartaoCredito
        '
        Me.lblCartaoCredito.AutoSize = True
        Me.lblCartaoCredito.Font = New System.Drawing.Font("Segoe UI", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCartaoCredito.ForeColor = System.Drawing.Color.Gray
        Me.lblCartaoCredito.Location = New System.Drawing.Point(215, 270)
        Me.lblCartaoCredito.Name = "lblCartaoCredito"
        Me.lblCartaoCredito.Size = New System.Drawing.Size(126, 23)
        Me.lblCartaoCredito.TabIndex = 8
        Me.lblCartaoCredito.Text = "Cartão Crédito:"
        '
        'lblCartaoDebito
        '
        Me.lblCartaoDebito.AutoSize = True
        Me.lblCartaoDebito.Font = New System.Drawing.Font("Segoe UI", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCartaoDebito.ForeColor = System.Drawing.Color.Gray
        Me.lblCartaoDebito.Location = New System.Drawing.Point(219, 315)
        Me.lblCartaoDebito.Name = "lblCartaoDebito"
        Me.lblCartaoDebito.Size = New System.Drawing.Size(121, 23)
        Me.lblCartaoDebito.TabIndex = 9
        Me.lblCartaoDebito.Text = "Cartão Débito:"
        '
        'lblAPrazo
        '
        Me.lblAPrazo.AutoSize = True
        Me.lblAPrazo.Font = New System.Drawing.Font("Segoe UI", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblAPrazo.ForeColor = System.Drawing.Color.Gray
        Me.lblAPrazo.Location = New System.Drawing.Point(267, 358)
        Me.lblAPrazo.Name = "lblAPrazo"
        Me.lblAPrazo.Size = New System.Drawing.Size(73, 23)
        Me.lblAPrazo.TabIndex = 11
        Me.lblAPrazo.Text = "À Prazo:"
        '
        'BtnGravar
        '
        Me.BtnGravar.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.BtnGravar.Location = New System.Drawing.Point(275, 428)
        Me.BtnGravar.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.BtnGravar.Name = "BtnGravar"
        Me.BtnGravar.Size = New System.Drawing.Size(139, 38)
        Me.BtnGravar.TabIndex = 12
        Me.BtnGravar.Text = "GRAVAR"
        Me.BtnGravar.UseVisualStyleBackColor = True
        '
        'txtValorDinheiro
        '
        Me.txtValorDinheiro.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtValorDinheiro.Font = New System.Drawing.Font("Segoe UI", 14.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtValorDinheiro.Location = New System.Drawing.Point(358, 128)
        Me.txtValorDinheiro.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.txtValorDinheiro.Name = "txtValorDinheiro"
        Me.txtValorDinheiro.Size = New System.Drawing.Size(171, 39)
        Me.txtValorDinheiro.TabIndex = 13
        '
        'txtValorCheque
        '
        Me.txtValorCheque.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtValorCheque.Font = New System.Drawing.Font("Segoe UI", 14.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtValorCheque.Location = New System.Drawing.Point(358, 217)
        Me.txtValorCheque.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.txtValorCheque.Name = "txtValorCheque"
        Me.txtValorCheque.Size = New System.Drawing.Size(171, 39)
        Me.txtValorCheque.TabIndex = 15
        '
        'txtValorCartaoCredito
        '
        Me.txtValorCartaoCredito.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtValorCartaoCredito.Font = New System.Drawing.Font("Segoe UI", 14.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtValorCartaoCredito.Location = New System.Drawing.Point(358, 261)
        Me.txtValorCartaoCredito.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.txtValorCartaoCredito.Name = "txtValorCartaoCredito"
        Me.txtValorCartaoCredito.Size = New System.Drawing.Size(171, 39)
        Me.txtValorCartaoCredito.TabIndex = 16
        '
        'txtValorCartaoDebito
        '
        Me.txtValorCartaoDebito.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtValorCartaoDebito.Font = New System.Drawing.Font("Segoe UI", 14.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtValorCartaoDebito.Location = New System.Drawing.Point(358, 306)
        Me.txtValorCartaoDebito.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.txtValorCartaoDebito.Name = "txtValorCartaoDebito"
        Me.txtValorCartaoDebito.Size = New System.Drawing.Size(171, 39)
        Me.txtValorCartaoDebito.TabIndex = 17
        '
        'txtValorAPrazo
        '
        Me.txtValorAPrazo.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtValorAPrazo.Font = New System.Drawing.Font("Segoe UI", 14.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtValorAPrazo.Location = New System.Drawing.Point(358, 349)
        Me.txtValorAPrazo.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.txtValorAPrazo.Name = "txtValorAPrazo"
        Me.txtValorAPrazo.Size = New System.Drawing.Size(171, 39)
        Me.txtValorAPrazo.TabIndex = 19
        '
        'lblCodEmpresas
        '
        Me.lblCodEmpresas.AutoSize = True
        Me.lblCodEmpresas.Location = New System.Drawing.Point(12, 135)
        Me.lblCodEmpresas.Name = "lblCodEmpresas"
        Me.lblCodEmpresas.Size = New System.Drawing.Size(108, 16)
        Me.lblCodEmpresas.TabIndex = 21
        Me.lblCodEmpresas.Text = "lblCodEmpresas"
        Me.lblCodEmpresas.Visible = False
        '
        'lblCodCaixaFechamento
        '
        Me.lblCodCaixaFechamento.AutoSize = True
        Me.lblCodCaixaFechamento.Location = New System.Drawing.Point(12, 165)
        Me.lblCodCaixaFechamento.Name = "lblCodCaixaFechamento"
        Me.lblCodCaixaFechamento.Size = New System.Drawing.Size(155, 16)
        Me.lblCodCaixaFechamento.TabIndex = 22
        Me.lblCodCaixaFechamento.Text = "lblCodCaixaFechamento"
        Me.lblCodCaixaFechamento.Visible = False
        '
        'lblCodBancos
        '
        Me.lblCodBancos.AutoSize = True
        Me.lblCodBancos.Location = New System.Drawing.Point(12, 198)
        Me.lblCodBancos.Name = "lblCodBancos"
        Me.lblCodBancos.Size = New System.Drawing.Size(92, 16)
        Me.lblCodBancos.TabIndex = 23
        Me.lblCodBancos.Text = "lblCodBancos"
        Me.lblCodBancos.Visible = False
        '
        'lblCodUsuariosCaixa
        '
        Me.lblCodUsuariosCaixa.AutoSize = True
        Me.lblCodUsuariosCaixa.Location = New System.Drawing.Point(13, 224)
        Me.lblCodUsuariosCaixa.Name = "lblCodUsuariosCaixa"
        Me.lblCodUsuariosCaixa.Size = New System.Drawing.Size(134, 16)
        Me.lblCodUsuariosCaixa.TabIndex = 24
        Me.lblCodUsuariosCaixa.Text = "lblCodUsuariosCaixa"
        Me.lblCodUsuariosCaixa.Visible = False
        '
        'txtValorPix
        '
        Me.txtValorPix.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtValorPix.Font = New System.Drawing.Font("Segoe UI", 14.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtValorPix.Location = New System.Drawing.Point(358, 172)
        Me.txtValorPix.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.txtValorPix.Name = "txtValorPix"
        Me.txtValorPix.Size = New System.Drawing.Size(171, 39)
        Me.txtValorPix.TabIndex = 14
        '
        'lblPix
        '
        Me.lblPix.AutoSize = True
        Me.lblPix.Font = New System.Drawing.Font("Segoe UI", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblPix.ForeColor = System.Drawing.Color.Gray
        Me.lblPix.Location = New System.Drawing.Point(307, 182)
        Me.lblPix.Name = "lblPix"
        Me.lblPix.Size = New System.Drawing.Size(36, 23)
        Me.lblPix.TabIndex = 6
        Me.lblPix.Text = "Pix:"
        '
        'lblBancoDescricao
        '
        Me.lblBancoDescricao.AutoSize = True
        Me.lblBancoDescricao.Font = New System.Drawing.Font("Segoe UI", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblBancoDescricao.ForeColor = System.Drawing.Color.Gray
        Me.lblBancoDescricao.Location = New System.Drawing.Point(95, 14)
        Me.lblBancoDescricao.Name = "lblBancoDescricao"
        Me.lblBancoDescricao.Size = New System.Drawing.Size(135, 23)
        Me.lblBancoDescricao.TabIndex = 25
        Me.lblBancoDescricao.Text = "Banco Descrição"
        '
        'lblUsuarioDescricao
        '
        Me.lblUsuarioDescricao.AutoSize = True
        Me.lblUsuarioDescricao.Font = New System.Drawing.Font("Segoe UI", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblUsuarioDescricao.ForeColor = System.Drawing.Color.Gray
        Me.lblUsuarioDescricao.Location = New System.Drawing.Point(95, 50)
        Me.lblUsuarioDescricao.Name = "lblUsuarioDescricao"
        Me.lblUsuarioDescricao.Size = New System.Drawing.Size(146, 23)
        Me.lblUsuarioDescricao.TabIndex = 26
        Me.lblUsuarioDescricao.Text = "Usuário Descrição"
        '
        'lblCaixaDescricao
        '
        Me.lblCaixaDescricao.AutoSize = True
        Me.lblCaixaDescricao.Font = New System.Drawing.Font("Segoe UI", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCaixaDescricao.ForeColor = System.Drawing.Color.Gray
        Me.lblCaixaDescricao.Location = New System.Drawing.Point(589, 50)
        Me.lblCaixaDescricao.Name = "lblCaixaDescricao"
        Me.lblCaixaDescricao.Size = New System.Drawing.Size(84, 23)
        Me.lblCaixaDescricao.TabIndex = 27
        Me.lblCaixaDescricao.Text = "Caixa Des"
        '
        'frmCaixaCego
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(667, 495)
        Me.Controls.Add(Me.lblCaixaDescricao)
        Me.Controls.Add(Me.lblUsuarioDescricao)
        Me.Controls.Add(Me.lblBancoDescricao)
        Me.Controls.Add(Me.lblCodUsuariosCaixa)
        Me.Controls.Add(Me.lblCodBancos)
        Me.Controls.Add(Me.lblCodCaixaFechamento)
        Me.Controls.Add(Me.lblCodEmpresas)
        Me.Controls.Add(Me.txtValorAPrazo)
        Me.Controls.Add(Me.txtValorCartaoDebito)
        Me.Controls.Add(Me.txtValorCartaoCredito)
        Me.Controls.Add(Me.txtValorCheque)
        Me.Controls.Add(Me.txtValorPix)
        Me.Controls.Add(Me.txtValorDinheiro)
        Me.Controls.Add(Me.BtnGravar)
        Me.Controls.Add(Me.lblAPrazo)
        Me.Controls.Add(Me.lblCartaoDebito)
        Me.Controls.Add(Me.lblCartaoCredito)
        Me.Controls.Add(Me.lblCheque)
        Me.Controls.Add(Me.lblPix)
        Me.Controls.Add(Me.lblDinheiro)
        Me.Controls.Add(Me.lblValores)
        Me.Controls.Add(Me.lblFormasPagamento)
        Me.Controls.Add(Me.lblCaixa)
        Me.Controls.Add(Me.lblBanco)
        Me.Controls.Add(Me.lblUsuario)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmCaixaCego"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Evvavex - Lançamento Caixa Cego"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lblUsuario As Label
    Friend WithEvents lblBanco As Label
    Friend WithEvents lblCaixa As Label
    Friend WithEvents lblFormasPagamento As Label
    Friend WithEvents lblValores As Label
    Friend WithEvents lblDinheiro As Label
    Friend WithEvents lblPix As Label
    Friend WithEvents lblCheque As Label
    Friend WithEvents lblCartaoCredito As Label
    Friend WithEvents lblCartaoDebito As Label
    Friend WithEvents lblAPrazo As Label
    Friend WithEvents BtnGravar As Button
    Friend WithEvents txtValorDinheiro As TextBox
    Friend WithEvents txtValorPix As TextBox
    Friend WithEvents txtValorCheque As TextBox
    Friend WithEvents txtValorCartaoCredito As TextBox
    Friend WithEvents txtValorCartaoDebito As TextBox
    Friend WithEvents txtValorAPrazo As TextBox
    Friend WithEvents lblCodEmpresas As Label
    Friend WithEvents lblCodCaixaFechamento As Label
    Friend WithEvents lblCodBancos As Label
    Friend WithEvents lblCodUsuariosCaixa As Label
    Friend WithEvents lblBancoDescricao As Label
    Friend WithEvents lblUsuarioDescricao As Label
    Friend WithEvents lblCaixaDescricao As Label
End Class
