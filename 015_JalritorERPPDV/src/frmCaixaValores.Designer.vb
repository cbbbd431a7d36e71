<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmCaixaValores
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmCaixaValores))
        Me.btnAdicionar = New System.Windows.Forms.Button()
        Me.txtObservacao = New System.Windows.Forms.TextBox()
        Me.lblObservacao = New System.Windows.Forms.Label()
        Me.lblValor = New System.Windows.Forms.Label()
        Me.txtValor = New System.Windows.Forms.TextBox()
        Me.pnlTipoLancamento = New System.Windows.Forms.Panel()
        Me.rbtCheque = New System.Windows.Forms.RadioButton()
        Me.rbtDinheiro = New System.Windows.Forms.RadioButton()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.pnlTipoLancamento.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnAdicionar
        '
        Me.btnAdicionar.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnAdicionar.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!)
        Me.btnAdicionar.Location = New System.Drawing.Point(162, 142)
        Me.btnAdicionar.Name = "btnAdicionar"
        Me.btnAdicionar.Size = New System.Drawing.Size(115, 33)
        Me.btnAdicionar.TabIndex = 62
        Me.btnAdicionar.Text = "Adicionar"
        Me.btnAdicionar.UseVisualStyleBackColor = True
        '
        'txtObservacao
        '
        Me.txtObservacao.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtObservacao.Font = New System.Drawing.Font("Segoe UI", 14.0!)
        Me.txtObservacao.ForeColor = System.Drawing.Color.FromArgb(CType(CType(20, Byte), Integer), CType(CType(20, Byte), Integer), CType(CType(20, Byte), Integer))
        Me.txtObservacao.Location = New System.Drawing.Point(102, 91)
        Me.txtObservacao.Name = "txtObservacao"
        Me.txtObservacao.Size = New System.Drawing.Size(312, 32)
        Me.txtObservacao.TabIndex = 61
        '
        'lblObservacao
        '
        Me.lblObservacao.AutoSize = True
        Me.lblObservacao.BackColor = System.Drawing.Color.Transparent
        Me.lblObservacao.Font = New System.Drawing.Font("Segoe UI", 10.0!)
        Me.lblObservacao.ForeColor = System.Drawing.Color.Gray
        Me.lblObservacao.Location = New System.Drawing.Point(12, 99)
        Me.lblObservacao.Name = "lblObservacao"
        Me.lblObservacao.Size = New System.Drawing.Size(84, 19)
        Me.lblObservacao.TabIndex = 56
        Me.lblObservacao.Text = "Observação:"
        '
        'lblValor
        '
        Me.lblValor.AutoSize = True
        Me.lblValor.BackColor = System.Drawing.Color.Transparent
        Me.lblValor.Font = New System.Drawing.Font("Segoe UI", 10.0!)
        Me.lblValor.ForeColor = System.Drawing.Color.Gray
        Me.lblValor.Location = New System.Drawing.Point(53, 28)
        Me.lblValor.Name = "lblValor"
        Me.lblValor.Size = New System.Drawing.Size(43, 19)
        Me.lblValor.TabIndex = 55
        Me.lblValor.Text = "Valor:"
        '
        'txtValor
        '
        Me.txtValor.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtValor.Font = New System.Drawing.Font("Segoe UI", 14.0!)
        Me.txtValor.ForeColor = System.Drawing.Color.FromArgb(CType(CType(20, Byte), Integer), CType(CType(20, Byte), Integer), CType(CType(20, Byte), Integer))
        Me.txtValor.Location = New System.Drawing.Point(102, 20)
        Me.txtValor.Name = "txtValor"
        Me.txtValor.Size = New System.Drawing.Size(175, 32)
        Me.txtValor.TabIndex = 54
        '
        'pnlTipoLancamento
        '
        Me.pnlTipoLancamento.Controls.Add(Me.rbtCheque)
        Me.pnlTipoLancamento.Controls.Add(Me.rbtDinheiro)
        Me.pnlTipoLancamento.Controls.Add(Me.Label1)
        Me.pnlTipoLancamento.Location = New System.Drawing.Point(42, 61)
        Me.pnlTipoLancamento.Name = "pnlTipoLancamento"
        Me.pnlTipoLancamento.Size = New System.Drawing.Size(207, 24)
        Me.pnlTipoLancamento.TabIndex = 59
        '
        'rbtCheque
        '
        Me.rbtCheque.AutoSize = True
        Me.rbtCheque.Location = New System.Drawing.Point(130, 3)
        Me.rbtCheque.Name = "rbtCheque"
        Me.rbtCheque.Size = New System.Drawing.Size(62, 17)
        Me.rbtCheque.TabIndex = 63
        Me.rbtCheque.TabStop = True
        Me.rbtCheque.Text = "Cheque"
        Me.rbtCheque.UseVisualStyleBackColor = True
        '
        'rbtDinheiro
        '
        Me.rbtDinheiro.AutoSize = True
        Me.rbtDinheiro.Location = New System.Drawing.Point(60, 3)
        Me.rbtDinheiro.Name = "rbtDinheiro"
        Me.rbtDinheiro.Size = New System.Drawing.Size(64, 17)
        Me.rbtDinheiro.TabIndex = 57
        Me.rbtDinheiro.TabStop = True
        Me.rbtDinheiro.Text = "Dinheiro"
        Me.rbtDinheiro.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.BackColor = System.Drawing.Color.Transparent
        Me.Label1.Font = New System.Drawing.Font("Segoe UI", 10.0!)
        Me.Label1.ForeColor = System.Drawing.Color.Gray
        Me.Label1.Location = New System.Drawing.Point(11, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(38, 19)
        Me.Label1.TabIndex = 60
        Me.Label1.Text = "Tipo:"
        '
        'frmCaixaValores
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.ClientSize = New System.Drawing.Size(426, 188)
        Me.Controls.Add(Me.pnlTipoLancamento)
        Me.Controls.Add(Me.btnAdicionar)
        Me.Controls.Add(Me.txtObservacao)
        Me.Controls.Add(Me.lblObservacao)
        Me.Controls.Add(Me.lblValor)
        Me.Controls.Add(Me.txtValor)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmCaixaValores"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Evvavex - Caixa Valores"
        Me.pnlTipoLancamento.ResumeLayout(False)
        Me.pnlTipoLancamento.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents btnAdicionar As Button
    Friend WithEvents txtObservacao As TextBox
    Friend WithEvents lblObservacao As Label
    Friend WithEvents lblValor As Label
    Friend WithEvents txtValor As TextBox
    Friend WithEvents pnlTipoLancamento As Panel
    Friend WithEvents Label1 As Label
    Friend WithEvents rbtDinheiro As RadioButton
    Friend WithEvents rbtCheque As RadioButton
End Class
