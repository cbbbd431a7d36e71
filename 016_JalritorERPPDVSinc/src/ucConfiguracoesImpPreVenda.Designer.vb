<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ucConfiguracoesImpPreVenda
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
        Me.txtCodUsuarioImpPreVenda = New System.Windows.Forms.TextBox()
        Me.lblCodUsuario = New System.Windows.Forms.Label()
        Me.txtCodTabelaPrecoImpPreVenda = New System.Windows.Forms.TextBox()
        Me.Label34 = New System.Windows.Forms.Label()
        Me.txtCodStatusPreVendaImpPreVenda = New System.Windows.Forms.TextBox()
        Me.Label33 = New System.Windows.Forms.Label()
        Me.txtCodEmpresasImpPreVenda = New System.Windows.Forms.TextBox()
        Me.Label32 = New System.Windows.Forms.Label()
        Me.txtDiretorioLeituraImpPreVenda = New System.Windows.Forms.TextBox()
        Me.btnSelecionarDiretorioLeituraImpPreVenda = New System.Windows.Forms.Button()
        Me.Label31 = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'txtCodUsuarioImpPreVenda
        '
        Me.txtCodUsuarioImpPreVenda.Location = New System.Drawing.Point(500, 68)
        Me.txtCodUsuarioImpPreVenda.Margin = New System.Windows.Forms.Padding(4)
        Me.txtCodUsuarioImpPreVenda.Name = "txtCodUsuarioImpPreVenda"
        Me.txtCodUsuarioImpPreVenda.Size = New System.Drawing.Size(99, 22)
        Me.txtCodUsuarioImpPreVenda.TabIndex = 223
        '
        'lblCodUsuario
        '
        Me.lblCodUsuario.AutoSize = True
        Me.lblCodUsuario.Location = New System.Drawing.Point(326, 71)
        Me.lblCodUsuario.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblCodUsuario.Name = "lblCodUsuario"
        Me.lblCodUsuario.Size = New System.Drawing.Size(129, 17)
        Me.lblCodUsuario.TabIndex = 222
        Me.lblCodUsuario.Text = "Código do Usuário:"
        '
        'txtCodTabelaPrecoImpPreVenda
        '
        Me.txtCodTabelaPrecoImpPreVenda.Location = New System.Drawing.Point(500, 36)
        Me.txtCodTabelaPrecoImpPreVenda.Margin = New System.Windows.Forms.Padding(4)
        Me.txtCodTabelaPrecoImpPreVenda.Name = "txtCodTabelaPrecoImpPreVenda"
        Me.txtCodTabelaPrecoImpPreVenda.Size = New System.Drawing.Size(99, 22)
        Me.txtCodTabelaPrecoImpPreVenda.TabIndex = 221
        '
        'Label34
        '
        Me.Label34.AutoSize = True
        Me.Label34.Location = New System.Drawing.Point(326, 42)
        Me.Label34.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label34.Name = "Label34"
        Me.Label34.Size = New System.Drawing.Size(165, 17)
        Me.Label34.TabIndex = 220
        Me.Label34.Text = "Código Tabela de Preço:"
        '
        'txtCodStatusPreVendaImpPreVenda
        '
        Me.txtCodStatusPreVendaImpPreVenda.Location = New System.Drawing.Point(164, 68)
        Me.txtCodStatusPreVendaImpPreVenda.Margin = New System.Windows.Forms.Padding(4)
        Me.txtCodStatusPreVendaImpPreVenda.Name = "txtCodStatusPreVendaImpPreVenda"
        Me.txtCodStatusPreVendaImpPreVenda.Size = New System.Drawing.Size(145, 22)
        Me.txtCodStatusPreVendaImpPreVenda.TabIndex = 219
        '
        'Label33
        '
        Me.Label33.AutoSize = True
        Me.Label33.Location = New System.Drawing.Point(2, 71)
        Me.Label33.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label33.Name = "Label33"
        Me.Label33.Size = New System.Drawing.Size(124, 17)
        Me.Label33.TabIndex = 218
        Me.Label33.Text = "Status Pré-Venda:"
        '
        'txtCodEmpresasImpPreVenda
        '
        Me.txtCodEmpresasImpPreVenda.Location = New System.Drawing.Point(164, 36)
        Me.txtCodEmpresasImpPreVenda.Margin = New System.Windows.Forms.Padding(4)
        Me.txtCodEmpresasImpPreVenda.Name = "txtCodEmpresasImpPreVenda"
        Me.txtCodEmpresasImpPreVenda.Size = New System.Drawing.Size(145, 22)
        Me.txtCodEmpresasImpPreVenda.TabIndex = 217
        '
        'Label32
        '
        Me.Label32.AutoSize = True
        Me.Label32.Location = New System.Drawing.Point(3, 42)
        Me.Label32.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label32.Name = "Label32"
        Me.Label32.Size = New System.Drawing.Size(136, 17)
        Me.Label32.TabIndex = 216
        Me.Label32.Text = "Código da Empresa:"
        '
        'txtDiretorioLeituraImpPreVenda
        '
        Me.txtDiretorioLeituraImpPreVenda.Location = New System.Drawing.Point(164, 4)
        Me.txtDiretorioLeituraImpPreVenda.Margin = New System.Windows.Forms.Padding(4)
        Me.txtDiretorioLeituraImpPreVenda.Name = "txtDiretorioLeituraImpPreVenda"
        Me.txtDiretorioLeituraImpPreVenda.Size = New System.Drawing.Size(381, 22)
        Me.txtDiretorioLeituraImpPreVenda.TabIndex = 214
        '
        'btnSelecionarDiretorioLeituraImpPreVenda
        '
        Me.btnSelecionarDiretorioLeituraImpPreVenda.BackColor = System.Drawing.Color.FromArgb(CType(CType(2, Byte), Integer), CType(CType(173, Byte), Integer), CType(CType(238, Byte), Integer))
        Me.btnSelecionarDiretorioLeituraImpPreVenda.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnSelecionarDiretorioLeituraImpPreVenda.Location = New System.Drawing.Point(555, 1)
        Me.btnSelecionarDiretorioLeituraImpPreVenda.Margin = New System.Windows.Forms.Padding(4)
        Me.btnSelecionarDiretorioLeituraImpPreVenda.Name = "btnSelecionarDiretorioLeituraImpPreVenda"
        Me.btnSelecionarDiretorioLeituraImpPreVenda.Size = New System.Drawing.Size(107, 28)
        Me.btnSelecionarDiretorioLeituraImpPreVenda.TabIndex = 215
        Me.btnSelecionarDiretorioLeituraImpPreVenda.Text = "Selecionar"
        Me.btnSelecionarDiretorioLeituraImpPreVenda.UseVisualStyleBackColor = False
        '
        'Label31
        '
        Me.Label31.AutoSize = True
        Me.Label31.Location = New System.Drawing.Point(2, 9)
        Me.Label31.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label31.Name = "Label31"
        Me.Label31.Size = New System.Drawing.Size(114, 17)
        Me.Label31.TabIndex = 213
        Me.Label31.Text = "Diretório Leitura:"
        '
        'ucConfiguracoesImpPreVenda
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.txtCodUsuarioImpPreVenda)
        Me.Controls.Add(Me.lblCodUsuario)
        Me.Controls.Add(Me.txtCodTabelaPrecoImpPreVenda)
        Me.Controls.Add(Me.Label34)
        Me.Controls.Add(Me.txtCodStatusPreVendaImpPreVenda)
        Me.Controls.Add(Me.Label33)
        Me.Controls.Add(Me.txtCodEmpresasImpPreVenda)
        Me.Controls.Add(Me.Label32)
        Me.Controls.Add(Me.txtDiretorioLeituraImpPreVenda)
        Me.Controls.Add(Me.btnSelecionarDiretorioLeituraImpPreVenda)
        Me.Controls.Add(Me.Label31)
        Me.Name = "ucConfiguracoesImpPreVenda"
        Me.Size = New System.Drawing.Size(668, 95)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents txtCodUsuarioImpPreVenda As TextBox
    Friend WithEvents lblCodUsuario As Label
    Friend WithEvents txtCodTabelaPrecoImpPreVenda As TextBox
    Friend WithEvents Label34 As Label
    Friend WithEvents txtCodStatusPreVendaImpPreVenda As TextBox
    Friend WithEvents Label33 As Label
    Friend WithEvents txtCodEmpresasImpPreVenda As TextBox
    Friend WithEvents Label32 As Label
    Friend WithEvents txtDiretorioLeituraImpPreVenda As TextBox
    Friend WithEvents btnSelecionarDiretorioLeituraImpPreVenda As Button
    Friend WithEvents Label31 As Label
End Class
