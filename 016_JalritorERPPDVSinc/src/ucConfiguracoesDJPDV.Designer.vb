<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ucConfiguracoesDJPDV
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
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

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.txtCodUsusarioDJPDV = New System.Windows.Forms.TextBox()
        Me.lblCodUsuarioDJPDV = New System.Windows.Forms.Label()
        Me.txtCodBandeiraCartaoDJPDV = New System.Windows.Forms.TextBox()
        Me.Label30 = New System.Windows.Forms.Label()
        Me.Label29 = New System.Windows.Forms.Label()
        Me.txtCodStatusPreVendaDJPDV = New System.Windows.Forms.TextBox()
        Me.txtTempoSincronizacaoDJPDV = New System.Windows.Forms.TextBox()
        Me.Label28 = New System.Windows.Forms.Label()
        Me.Label27 = New System.Windows.Forms.Label()
        Me.txtCodNaturezaOperacaoDJPDV = New System.Windows.Forms.TextBox()
        Me.txtCodTabelaPrecosDJPDV = New System.Windows.Forms.TextBox()
        Me.Label26 = New System.Windows.Forms.Label()
        Me.txtCodEmpresasDJPDV = New System.Windows.Forms.TextBox()
        Me.Label25 = New System.Windows.Forms.Label()
        Me.txtDiretorioGravacaoDJPDV = New System.Windows.Forms.TextBox()
        Me.btnSelecionarDiretorioGravacaoDJPDV = New System.Windows.Forms.Button()
        Me.Label24 = New System.Windows.Forms.Label()
        Me.txtDiretorioLeituraDJPDV = New System.Windows.Forms.TextBox()
        Me.btnSelecionarDiretorioLeituraDJPDV = New System.Windows.Forms.Button()
        Me.Label23 = New System.Windows.Forms.Label()
        Me.txtBancoCaixaDJPDV = New System.Windows.Forms.TextBox()
        Me.lblBancoCaixaAvista = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'txtCodUsusarioDJPDV
        '
        Me.txtCodUsusarioDJPDV.Location = New System.Drawing.Point(544, 167)
        Me.txtCodUsusarioDJPDV.Margin = New System.Windows.Forms.Padding(4)
        Me.txtCodUsusarioDJPDV.Name = "txtCodUsusarioDJPDV"
        Me.txtCodUsusarioDJPDV.Size = New System.Drawing.Size(99, 22)
        Me.txtCodUsusarioDJPDV.TabIndex = 232
        '
        'lblCodUsuarioDJPDV
        '
        Me.lblCodUsuarioDJPDV.AutoSize = True
        Me.lblCodUsuarioDJPDV.Location = New System.Drawing.Point(333, 171)
        Me.lblCodUsuarioDJPDV.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblCodUsuarioDJPDV.Name = "lblCodUsuarioDJPDV"
        Me.lblCodUsuarioDJPDV.Size = New System.Drawing.Size(129, 17)
        Me.lblCodUsuarioDJPDV.TabIndex = 231
        Me.lblCodUsuarioDJPDV.Text = "Código do Usuário:"
        '
        'txtCodBandeiraCartaoDJPDV
        '
        Me.txtCodBandeiraCartaoDJPDV.Location = New System.Drawing.Point(179, 167)
        Me.txtCodBandeiraCartaoDJPDV.Margin = New System.Windows.Forms.Padding(4)
        Me.txtCodBandeiraCartaoDJPDV.Name = "txtCodBandeiraCartaoDJPDV"
        Me.txtCodBandeiraCartaoDJPDV.Size = New System.Drawing.Size(145, 22)
        Me.txtCodBandeiraCartaoDJPDV.TabIndex = 230
        '
        'Label30
        '
        Me.Label30.AutoSize = True
        Me.Label30.Location = New System.Drawing.Point(8, 171)
        Me.Label30.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label30.Name = "Label30"
        Me.Label30.Size = New System.Drawing.Size(163, 17)
        Me.Label30.TabIndex = 229
        Me.Label30.Text = "Código Bandeira Cartão:"
        '
        'Label29
        '
        Me.Label29.AutoSize = True
        Me.Label29.Location = New System.Drawing.Point(7, 139)
        Me.Label29.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label29.Name = "Label29"
        Me.Label29.Size = New System.Drawing.Size(169, 17)
        Me.Label29.TabIndex = 213
        Me.Label29.Text = "Tempo de Sincronização:"
        '
        'txtCodStatusPreVendaDJPDV
        '
        Me.txtCodStatusPreVendaDJPDV.Location = New System.Drawing.Point(179, 103)
        Me.txtCodStatusPreVendaDJPDV.Margin = New System.Windows.Forms.Padding(4)
        Me.txtCodStatusPreVendaDJPDV.Name = "txtCodStatusPreVendaDJPDV"
        Me.txtCodStatusPreVendaDJPDV.Size = New System.Drawing.Size(145, 22)
        Me.txtCodStatusPreVendaDJPDV.TabIndex = 228
        '
        'txtTempoSincronizacaoDJPDV
        '
        Me.txtTempoSincronizacaoDJPDV.Location = New System.Drawing.Point(179, 135)
        Me.txtTempoSincronizacaoDJPDV.Margin = New System.Windows.Forms.Padding(4)
        Me.txtTempoSincronizacaoDJPDV.Name = "txtTempoSincronizacaoDJPDV"
        Me.txtTempoSincronizacaoDJPDV.Size = New System.Drawing.Size(145, 22)
        Me.txtTempoSincronizacaoDJPDV.TabIndex = 214
        '
        'Label28
        '
        Me.Label28.AutoSize = True
        Me.Label28.Location = New System.Drawing.Point(7, 107)
        Me.Label28.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label28.Name = "Label28"
        Me.Label28.Size = New System.Drawing.Size(124, 17)
        Me.Label28.TabIndex = 227
        Me.Label28.Text = "Status Pré-Venda:"
        '
        'Label27
        '
        Me.Label27.AutoSize = True
        Me.Label27.Location = New System.Drawing.Point(331, 107)
        Me.Label27.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label27.Name = "Label27"
        Me.Label27.Size = New System.Drawing.Size(205, 17)
        Me.Label27.TabIndex = 225
        Me.Label27.Text = "Código Natureza de Operação:"
        '
        'txtCodNaturezaOperacaoDJPDV
        '
        Me.txtCodNaturezaOperacaoDJPDV.Location = New System.Drawing.Point(544, 103)
        Me.txtCodNaturezaOperacaoDJPDV.Margin = New System.Windows.Forms.Padding(4)
        Me.txtCodNaturezaOperacaoDJPDV.Name = "txtCodNaturezaOperacaoDJPDV"
        Me.txtCodNaturezaOperacaoDJPDV.Size = New System.Drawing.Size(99, 22)
        Me.txtCodNaturezaOperacaoDJPDV.TabIndex = 226
        '
        'txtCodTabelaPrecosDJPDV
        '
        Me.txtCodTabelaPrecosDJPDV.Location = New System.Drawing.Point(544, 71)
        Me.txtCodTabelaPrecosDJPDV.Margin = New System.Windows.Forms.Padding(4)
        Me.txtCodTabelaPrecosDJPDV.Name = "txtCodTabelaPrecosDJPDV"
        Me.txtCodTabelaPrecosDJPDV.Size = New System.Drawing.Size(99, 22)
        Me.txtCodTabelaPrecosDJPDV.TabIndex = 224
        '
        'Label26
        '
        Me.Label26.AutoSize = True
        Me.Label26.Location = New System.Drawing.Point(331, 75)
        Me.Label26.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label26.Name = "Label26"
        Me.Label26.Size = New System.Drawing.Size(165, 17)
        Me.Label26.TabIndex = 223
        Me.Label26.Text = "Código Tabela de Preço:"
        '
        'txtCodEmpresasDJPDV
        '
        Me.txtCodEmpresasDJPDV.Location = New System.Drawing.Point(179, 71)
        Me.txtCodEmpresasDJPDV.Margin = New System.Windows.Forms.Padding(4)
        Me.txtCodEmpresasDJPDV.Name = "txtCodEmpresasDJPDV"
        Me.txtCodEmpresasDJPDV.Size = New System.Drawing.Size(145, 22)
        Me.txtCodEmpresasDJPDV.TabIndex = 222
        '
        'Label25
        '
        Me.Label25.AutoSize = True
        Me.Label25.Location = New System.Drawing.Point(7, 77)
        Me.Label25.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label25.Name = "Label25"
        Me.Label25.Size = New System.Drawing.Size(136, 17)
        Me.Label25.TabIndex = 221
        Me.Label25.Text = "Código da Empresa:"
        '
        'txtDiretorioGravacaoDJPDV
        '
        Me.txtDiretorioGravacaoDJPDV.Location = New System.Drawing.Point(179, 38)
        Me.txtDiretorioGravacaoDJPDV.Margin = New System.Windows.Forms.Padding(4)
        Me.txtDiretorioGravacaoDJPDV.Name = "txtDiretorioGravacaoDJPDV"
        Me.txtDiretorioGravacaoDJPDV.Size = New System.Drawing.Size(381, 22)
        Me.txtDiretorioGravacaoDJPDV.TabIndex = 219
        '
        'btnSelecionarDiretorioGravacaoDJPDV
        '
        Me.btnSelecionarDiretorioGravacaoDJPDV.BackColor = System.Drawing.Color.FromArgb(CType(CType(2, Byte), Integer), CType(CType(173, Byte), Integer), CType(CType(238, Byte), Integer))
        Me.btnSelecionarDiretorioGravacaoDJPDV.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnSelecionarDiretorioGravacaoDJPDV.Location = New System.Drawing.Point(569, 35)
        Me.btnSelecionarDiretorioGravacaoDJPDV.Margin = New System.Windows.Forms.Padding(4)
        Me.btnSelecionarDiretorioGravacaoDJPDV.Name = "btnSelecionarDiretorioGravacaoDJPDV"
        Me.btnSelecionarDiretorioGravacaoDJPDV.Size = New System.Drawing.Size(107, 28)
        Me.btnSelecionarDiretorioGravacaoDJPDV.TabIndex = 220
        Me.btnSelecionarDiretorioGravacaoDJPDV.Text = "Selecionar"
        Me.btnSelecionarDiretorioGravacaoDJPDV.UseVisualStyleBackColor = False
        '
        'Label24
        '
        Me.Label24.AutoSize = True
        Me.Label24.Location = New System.Drawing.Point(7, 43)
        Me.Label24.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label24.Name = "Label24"
        Me.Label24.Size = New System.Drawing.Size(132, 17)
        Me.Label24.TabIndex = 218
        Me.Label24.Text = "Diretório Gravação:"
        '
        'txtDiretorioLeituraDJPDV
        '
        Me.txtDiretorioLeituraDJPDV.Location = New System.Drawing.Point(179, 6)
        Me.txtDiretorioLeituraDJPDV.Margin = New System.Windows.Forms.Padding(4)
        Me.txtDiretorioLeituraDJPDV.Name = "txtDiretorioLeituraDJPDV"
        Me.txtDiretorioLeituraDJPDV.Size = New System.Drawing.Size(381, 22)
        Me.txtDiretorioLeituraDJPDV.TabIndex = 216
        '
        'btnSelecionarDiretorioLeituraDJPDV
        '
        Me.btnSelecionarDiretorioLeituraDJPDV.BackColor = System.Drawing.Color.FromArgb(CType(CType(2, Byte), Integer), CType(CType(173, Byte), Integer), CType(CType(238, Byte), Integer))
        Me.btnSelecionarDiretorioLeituraDJPDV.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnSelecionarDiretorioLeituraDJPDV.Location = New System.Drawing.Point(569, 3)
        Me.btnSelecionarDiretorioLeituraDJPDV.Margin = New System.Windows.Forms.Padding(4)
        Me.btnSelecionarDiretorioLeituraDJPDV.Name = "btnSelecionarDiretorioLeituraDJPDV"
        Me.btnSelecionarDiretorioLeituraDJPDV.Size = New System.Drawing.Size(107, 28)
        Me.btnSelecionarDiretorioLeituraDJPDV.TabIndex = 217
        Me.btnSelecionarDiretorioLeituraDJPDV.Text = "Selecionar"
        Me.btnSelecionarDiretorioLeituraDJPDV.UseVisualStyleBackColor = False
        '
        'Label23
        '
        Me.Label23.AutoSize = True
        Me.Label23.Location = New System.Drawing.Point(7, 11)
        Me.Label23.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label23.Name = "Label23"
        Me.Label23.Size = New System.Drawing.Size(114, 17)
        Me.Label23.TabIndex = 215
        Me.Label23.Text = "Diretório Leitura:"
        '
        'txtBancoCaixaDJPDV
        '
        Me.txtBancoCaixaDJPDV.Location = New System.Drawing.Point(544, 135)
        Me.txtBancoCaixaDJPDV.Margin = New System.Windows.Forms.Padding(4)
        Me.txtBancoCaixaDJPDV.Name = "txtBancoCaixaDJPDV"
        Me.txtBancoCaixaDJPDV.Size = New System.Drawing.Size(99, 22)
        Me.txtBancoCaixaDJPDV.TabIndex = 212
        '
        'lblBancoCaixaAvista
        '
        Me.lblBancoCaixaAvista.AutoSize = True
        Me.lblBancoCaixaAvista.Location = New System.Drawing.Point(331, 139)
        Me.lblBancoCaixaAvista.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblBancoCaixaAvista.Name = "lblBancoCaixaAvista"
        Me.lblBancoCaixaAvista.Size = New System.Drawing.Size(189, 17)
        Me.lblBancoCaixaAvista.TabIndex = 211
        Me.lblBancoCaixaAvista.Text = "Banco/Caixa Vendas a Vista:"
        '
        'ucConfiguracoesDJPDV
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.txtCodUsusarioDJPDV)
        Me.Controls.Add(Me.lblCodUsuarioDJPDV)
        Me.Controls.Add(Me.txtCodBandeiraCartaoDJPDV)
        Me.Controls.Add(Me.Label30)
        Me.Controls.Add(Me.Label29)
        Me.Controls.Add(Me.txtCodStatusPreVendaDJPDV)
        Me.Controls.Add(Me.txtTempoSincronizacaoDJPDV)
        Me.Controls.Add(Me.Label28)
        Me.Controls.Add(Me.Label27)
        Me.Controls.Add(Me.txtCodNaturezaOperacaoDJPDV)
        Me.Controls.Add(Me.txtCodTabelaPrecosDJPDV)
        Me.Controls.Add(Me.Label26)
        Me.Controls.Add(Me.txtCodEmpresasDJPDV)
        Me.Controls.Add(Me.Label25)
        Me.Controls.Add(Me.txtDiretorioGravacaoDJPDV)
        Me.Controls.Add(Me.btnSelecionarDiretorioGravacaoDJPDV)
        Me.Controls.Add(Me.Label24)
        Me.Controls.Add(Me.txtDiretorioLeituraDJPDV)
        Me.Controls.Add(Me.btnSelecionarDiretorioLeituraDJPDV)
        Me.Controls.Add(Me.Label23)
        Me.Controls.Add(Me.txtBancoCaixaDJPDV)
        Me.Controls.Add(Me.lblBancoCaixaAvista)
        Me.Name = "ucConfiguracoesDJPDV"
        Me.Size = New System.Drawing.Size(683, 199)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents txtCodUsusarioDJPDV As TextBox
    Friend WithEvents lblCodUsuarioDJPDV As Label
    Friend WithEvents txtCodBandeiraCartaoDJPDV As TextBox
    Friend WithEvents Label30 As Label
    Friend WithEvents Label29 As Label
    Friend WithEvents txtCodStatusPreVendaDJPDV As TextBox
    Friend WithEvents txtTempoSincronizacaoDJPDV As TextBox
    Friend WithEvents Label28 As Label
    Friend WithEvents Label27 As Label
    Friend WithEvents txtCodNaturezaOperacaoDJPDV As TextBox
    Friend WithEvents txtCodTabelaPrecosDJPDV As TextBox
    Friend WithEvents Label26 As Label
    Friend WithEvents txtCodEmpresasDJPDV As TextBox
    Friend WithEvents Label25 As Label
    Friend WithEvents txtDiretorioGravacaoDJPDV As TextBox
    Friend WithEvents btnSelecionarDiretorioGravacaoDJPDV As Button
    Friend WithEvents Label24 As Label
    Friend WithEvents txtDiretorioLeituraDJPDV As TextBox
    Friend WithEvents btnSelecionarDiretorioLeituraDJPDV As Button
    Friend WithEvents Label23 As Label
    Friend WithEvents txtBancoCaixaDJPDV As TextBox
    Friend WithEvents lblBancoCaixaAvista As Label
End Class
