<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmFechamentoCaixa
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
        Me.txtTotal = New System.Windows.Forms.Label()
        Me.lblTotal = New System.Windows.Forms.Label()
        Me.txtSubTotalSaidas = New System.Windows.Forms.Label()
        Me.lblSubTotalSaidas = New System.Windows.Forms.Label()
        Me.txtSubTotalEntradas = New System.Windows.Forms.Label()
        Me.lblSubTotalEntradas = New System.Windows.Forms.Label()
        Me.txtValorDevolucoes = New System.Windows.Forms.TextBox()
        Me.lblValorDevolucoes = New System.Windows.Forms.Label()
        Me.txtValorPagamentos = New System.Windows.Forms.TextBox()
        Me.lblValorPagamentos = New System.Windows.Forms.Label()
        Me.txtValorOutros = New System.Windows.Forms.TextBox()
        Me.lblValorOutros = New System.Windows.Forms.Label()
        Me.txtValorAPrazo = New System.Windows.Forms.TextBox()
        Me.lblValorAPrazo = New System.Windows.Forms.Label()
        Me.txtValorCartao = New System.Windows.Forms.TextBox()
        Me.lblValorCartao = New System.Windows.Forms.Label()
        Me.txtValorPIX = New System.Windows.Forms.TextBox()
        Me.lblValorPIX = New System.Windows.Forms.Label()
        Me.txtValorDinheiro = New System.Windows.Forms.TextBox()
        Me.lblValorDinheiro = New System.Windows.Forms.Label()
        Me.lblCodTerminal = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.btnConfirmar = New System.Windows.Forms.Button()
        Me.lblData = New System.Windows.Forms.Label()
        Me.lblCodEmpresas = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.txtData = New System.Windows.Forms.DateTimePicker()
        Me.SuspendLayout()
        '
        'txtTotal
        '
        Me.txtTotal.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtTotal.Location = New System.Drawing.Point(257, 436)
        Me.txtTotal.Name = "txtTotal"
        Me.txtTotal.Size = New System.Drawing.Size(136, 24)
        Me.txtTotal.TabIndex = 76
        Me.txtTotal.Text = "0,00"
        Me.txtTotal.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'lblTotal
        '
        Me.lblTotal.AutoSize = True
        Me.lblTotal.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTotal.Location = New System.Drawing.Point(23, 432)
        Me.lblTotal.Name = "lblTotal"
        Me.lblTotal.Size = New System.Drawing.Size(56, 24)
        Me.lblTotal.TabIndex = 75
        Me.lblTotal.Text = "Total:"
        '
        'txtSubTotalSaidas
        '
        Me.txtSubTotalSaidas.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtSubTotalSaidas.Location = New System.Drawing.Point(257, 403)
        Me.txtSubTotalSaidas.Name = "txtSubTotalSaidas"
        Me.txtSubTotalSaidas.Size = New System.Drawing.Size(136, 24)
        Me.txtSubTotalSaidas.TabIndex = 74
        Me.txtSubTotalSaidas.Text = "0,00"
        Me.txtSubTotalSaidas.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'lblSubTotalSaidas
        '
        Me.lblSubTotalSaidas.AutoSize = True
        Me.lblSubTotalSaidas.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSubTotalSaidas.Location = New System.Drawing.Point(23, 399)
        Me.lblSubTotalSaidas.Name = "lblSubTotalSaidas"
        Me.lblSubTotalSaidas.Size = New System.Drawing.Size(96, 24)
        Me.lblSubTotalSaidas.TabIndex = 73
        Me.lblSubTotalSaidas.Text = "Sub-Total:"
        '
        'txtSubTotalEntradas
        '
        Me.txtSubTotalEntradas.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtSubTotalEntradas.Location = New System.Drawing.Point(254, 244)
        Me.txtSubTotalEntradas.Name = "txtSubTotalEntradas"
        Me.txtSubTotalEntradas.Size = New System.Drawing.Size(136, 24)
        Me.txtSubTotalEntradas.TabIndex = 72
        Me.txtSubTotalEntradas.Text = "0,00"
        Me.txtSubTotalEntradas.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'lblSubTotalEntradas
        '
        Me.lblSubTotalEntradas.AutoSize = True
        Me.lblSubTotalEntradas.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSubTotalEntradas.Location = New System.Drawing.Point(20, 244)
        Me.lblSubTotalEntradas.Name = "lblSubTotalEntradas"
        Me.lblSubTotalEntradas.Size = New System.Drawing.Size(96, 24)
        Me.lblSubTotalEntradas.TabIndex = 71
        Me.lblSubTotalEntradas.Text = "Sub-Total:"
        '
        'txtValorDevolucoes
        '
        Me.txtValorDevolucoes.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtValorDevolucoes.Location = New System.Drawing.Point(254, 360)
        Me.txtValorDevolucoes.Name = "txtValorDevolucoes"
        Me.txtValorDevolucoes.Size = New System.Drawing.Size(139, 29)
        Me.txtValorDevolucoes.TabIndex = 68
        Me.txtValorDevolucoes.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'lblValorDevolucoes
        '
        Me.lblValorDevolucoes.AutoSize = True
        Me.lblValorDevolucoes.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblValorDevolucoes.Location = New System.Drawing.Point(20, 361)
        Me.lblValorDevolucoes.Name = "lblValorDevolucoes"
        Me.lblValorDevolucoes.Size = New System.Drawing.Size(164, 24)
        Me.lblValorDevolucoes.TabIndex = 67
        Me.lblValorDevolucoes.Text = "Valor Devoluções:"
        '
        'txtValorPagamentos
        '
        Me.txtValorPagamentos.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtValorPagamentos.Location = New System.Drawing.Point(254, 279)
        Me.txtValorPagamentos.Name = "txtValorPagamentos"
        Me.txtValorPagamentos.Size = New System.Drawing.Size(139, 29)
        Me.txtValorPagamentos.TabIndex = 66
        Me.txtValorPagamentos.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'lblValorPagamentos
        '
        Me.lblValorPagamentos.AutoSize = True
        Me.lblValorPagamentos.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblValorPagamentos.Location = New System.Drawing.Point(20, 282)
        Me.lblValorPagamentos.Name = "lblValorPagamentos"
        Me.lblValorPagamentos.Size = New System.Drawing.Size(120, 24)
        Me.lblValorPagamentos.TabIndex = 65
        Me.lblValorPagamentos.Text = "Pagamentos:"
        '
        'txtValorOutros
        '
        Me.txtValorOutros.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtValorOutros.Location = New System.Drawing.Point(254, 206)
        Me.txtValorOutros.Name = "txtValorOutros"
        Me.txtValorOutros.Size = New System.Drawing.Size(139, 29)
        Me.txtValorOutros.TabIndex = 64
        Me.txtValorOutros.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'lblValorOutros
        '
        Me.lblValorOutros.AutoSize = True
        Me.lblValorOutros.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblValorOutros.Location = New System.Drawing.Point(20, 209)
        Me.lblValorOutros.Name = "lblValorOutros"
        Me.lblValorOutros.Size = New System.Drawing.Size(171, 24)
        Me.lblValorOutros.TabIndex = 63
        Me.lblValorOutros.Text = "Valor Vale Transp.:"
        '
        'txtValorAPrazo
        '
        Me.txtValorAPrazo.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtValorAPrazo.Location = New System.Drawing.Point(254, 319)
        Me.txtValorAPrazo.Name = "txtValorAPrazo"
        Me.txtValorAPrazo.Size = New System.Drawing.Size(139, 29)
        Me.txtValorAPrazo.TabIndex = 62
        Me.txtValorAPrazo.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'lblValorAPrazo
        '
        Me.lblValorAPrazo.AutoSize = True
        Me.lblValorAPrazo.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblValorAPrazo.Location = New System.Drawing.Point(20, 320)
        Me.lblValorAPrazo.Name = "lblValorAPrazo"
        Me.lblValorAPrazo.Size = New System.Drawing.Size(139, 24)
        Me.lblValorAPrazo.TabIndex = 61
        Me.lblValorAPrazo.Text = "Venda a Prazo:"
        '
        'txtValorCartao
        '
        Me.txtValorCartao.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtValorCartao.Location = New System.Drawing.Point(254, 167)
        Me.txtValorCartao.Name = "txtValorCartao"
        Me.txtValorCartao.Size = New System.Drawing.Size(139, 29)
        Me.txtValorCartao.TabIndex = 60
        Me.txtValorCartao.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'lblValorCartao
        '
        Me.lblValorCartao.AutoSize = True
        Me.lblValorCartao.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblValorCartao.Location = New System.Drawing.Point(20, 170)
        Me.lblValorCartao.Name = "lblValorCartao"
        Me.lblValorCartao.Size = New System.Drawing.Size(118, 24)
        Me.lblValorCartao.TabIndex = 59
        Me.lblValorCartao.Text = "Valor Cartão:"
        '
        'txtValorPIX
        '
        Me.txtValorPIX.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtValorPIX.Location = New System.Drawing.Point(254, 126)
        Me.txtValorPIX.Name = "txtValorPIX"
        Me.txtValorPIX.Size = New System.Drawing.Size(139, 29)
        Me.txtValorPIX.TabIndex = 58
        Me.txtValorPIX.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'lblValorPIX
        '
        Me.lblValorPIX.AutoSize = True
        Me.lblValorPIX.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblValorPIX.Location = New System.Drawing.Point(20, 129)
        Me.lblValorPIX.Name = "lblValorPIX"
        Me.lblValorPIX.Size = New System.Drawing.Size(90, 24)
        Me.lblValorPIX.TabIndex = 57
        Me.lblValorPIX.Text = "Valor Pix:"
        '
        'txtValorDinheiro
        '
        Me.txtValorDinheiro.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtValorDinheiro.Location = New System.Drawing.Point(254, 85)
        Me.txtValorDinheiro.Name = "txtValorDinheiro"
        Me.txtValorDinheiro.Size = New System.Drawing.Size(139, 29)
        Me.txtValorDinheiro.TabIndex = 56
        Me.txtValorDinheiro.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'lblValorDinheiro
        '
        Me.lblValorDinheiro.AutoSize = True
        Me.lblValorDinheiro.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblValorDinheiro.Location = New System.Drawing.Point(20, 90)
        Me.lblValorDinheiro.Name = "lblValorDinheiro"
        Me.lblValorDinheiro.Size = New System.Drawing.Size(135, 24)
        Me.lblValorDinheiro.TabIndex = 55
        Me.lblValorDinheiro.Text = "Valor Dinheiro:"
        '
        'lblCodTerminal
        '
        Me.lblCodTerminal.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCodTerminal.Location = New System.Drawing.Point(326, 11)
        Me.lblCodTerminal.Name = "lblCodTerminal"
        Me.lblCodTerminal.Size = New System.Drawing.Size(67, 24)
        Me.lblCodTerminal.TabIndex = 54
        Me.lblCodTerminal.Text = "lblCodTerminal"
        Me.lblCodTerminal.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.Location = New System.Drawing.Point(250, 11)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(89, 24)
        Me.Label5.TabIndex = 53
        Me.Label5.Text = "Terminal:"
        '
        'btnConfirmar
        '
        Me.btnConfirmar.BackColor = System.Drawing.Color.LawnGreen
        Me.btnConfirmar.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnConfirmar.Location = New System.Drawing.Point(254, 472)
        Me.btnConfirmar.Name = "btnConfirmar"
        Me.btnConfirmar.Size = New System.Drawing.Size(139, 38)
        Me.btnConfirmar.TabIndex = 52
        Me.btnConfirmar.Text = "Confirmar(F2)"
        Me.btnConfirmar.UseVisualStyleBackColor = False
        '
        'lblData
        '
        Me.lblData.AutoSize = True
        Me.lblData.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblData.Location = New System.Drawing.Point(20, 49)
        Me.lblData.Name = "lblData"
        Me.lblData.Size = New System.Drawing.Size(52, 24)
        Me.lblData.TabIndex = 50
        Me.lblData.Text = "Data:"
        '
        'lblCodEmpresas
        '
        Me.lblCodEmpresas.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCodEmpresas.Location = New System.Drawing.Point(117, 11)
        Me.lblCodEmpresas.Name = "lblCodEmpresas"
        Me.lblCodEmpresas.Size = New System.Drawing.Size(120, 24)
        Me.lblCodEmpresas.TabIndex = 49
        Me.lblCodEmpresas.Text = "lblCodEmpresas"
        Me.lblCodEmpresas.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(20, 11)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(91, 24)
        Me.Label1.TabIndex = 48
        Me.Label1.Text = "Empresa:"
        '
        'txtData
        '
        Me.txtData.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtData.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.txtData.Location = New System.Drawing.Point(254, 44)
        Me.txtData.Name = "txtData"
        Me.txtData.Size = New System.Drawing.Size(139, 29)
        Me.txtData.TabIndex = 77
        '
        'frmFechamentoCaixa
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(418, 524)
        Me.Controls.Add(Me.txtData)
        Me.Controls.Add(Me.txtTotal)
        Me.Controls.Add(Me.lblTotal)
        Me.Controls.Add(Me.txtSubTotalSaidas)
        Me.Controls.Add(Me.lblSubTotalSaidas)
        Me.Controls.Add(Me.txtSubTotalEntradas)
        Me.Controls.Add(Me.lblSubTotalEntradas)
        Me.Controls.Add(Me.txtValorDevolucoes)
        Me.Controls.Add(Me.lblValorDevolucoes)
        Me.Controls.Add(Me.txtValorPagamentos)
        Me.Controls.Add(Me.lblValorPagamentos)
        Me.Controls.Add(Me.txtValorOutros)
        Me.Controls.Add(Me.lblValorOutros)
        Me.Controls.Add(Me.txtValorAPrazo)
        Me.Controls.Add(Me.lblValorAPrazo)
        Me.Controls.Add(Me.txtValorCartao)
        Me.Controls.Add(Me.lblValorCartao)
        Me.Controls.Add(Me.txtValorPIX)
        Me.Controls.Add(Me.lblValorPIX)
        Me.Controls.Add(Me.txtValorDinheiro)
        Me.Controls.Add(Me.lblValorDinheiro)
        Me.Controls.Add(Me.lblCodTerminal)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.btnConfirmar)
        Me.Controls.Add(Me.lblData)
        Me.Controls.Add(Me.lblCodEmpresas)
        Me.Controls.Add(Me.Label1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.KeyPreview = True
        Me.Name = "frmFechamentoCaixa"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Fechamento de Caixa"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents txtTotal As Label
    Friend WithEvents lblTotal As Label
    Friend WithEvents txtSubTotalSaidas As Label
    Friend WithEvents lblSubTotalSaidas As Label
    Friend WithEvents txtSubTotalEntradas As Label
    Friend WithEvents lblSubTotalEntradas As Label
    Friend WithEvents txtValorDevolucoes As TextBox
    Friend WithEvents lblValorDevolucoes As Label
    Friend WithEvents txtValorPagamentos As TextBox
    Friend WithEvents lblValorPagamentos As Label
    Friend WithEvents txtValorOutros As TextBox
    Friend WithEvents lblValorOutros As Label
    Friend WithEvents txtValorAPrazo As TextBox
    Friend WithEvents lblValorAPrazo As Label
    Friend WithEvents txtValorCartao As TextBox
    Friend WithEvents lblValorCartao As Label
    Friend WithEvents txtValorPIX As TextBox
    Friend WithEvents lblValorPIX As Label
    Friend WithEvents txtValorDinheiro As TextBox
    Friend WithEvents lblValorDinheiro As Label
    Friend WithEvents lblCodTerminal As Label
    Friend WithEvents Label5 As Label
    Friend WithEvents btnConfirmar As Button
    Friend WithEvents lblData As Label
    Friend WithEvents lblCodEmpresas As Label
    Friend WithEvents Label1 As Label
    Friend WithEvents txtData As DateTimePicker
End Class
