<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ucConfiguracoesSyngenta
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
        Me.txtHorarioSalvarSyngenta = New System.Windows.Forms.TextBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.txtCodFornecedoresSyngenta = New System.Windows.Forms.TextBox()
        Me.txtCodEmpresasSyngenta = New System.Windows.Forms.TextBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.txtDiretorioSalvarSyngenta = New System.Windows.Forms.TextBox()
        Me.btnSelecionarDiretorioSyngenta = New System.Windows.Forms.Button()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'txtHorarioSalvarSyngenta
        '
        Me.txtHorarioSalvarSyngenta.Location = New System.Drawing.Point(466, 70)
        Me.txtHorarioSalvarSyngenta.Margin = New System.Windows.Forms.Padding(4)
        Me.txtHorarioSalvarSyngenta.Name = "txtHorarioSalvarSyngenta"
        Me.txtHorarioSalvarSyngenta.Size = New System.Drawing.Size(99, 22)
        Me.txtHorarioSalvarSyngenta.TabIndex = 207
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(322, 73)
        Me.Label5.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(103, 17)
        Me.Label5.TabIndex = 206
        Me.Label5.Text = "Horário Salvar:"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(7, 73)
        Me.Label6.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(153, 17)
        Me.Label6.TabIndex = 204
        Me.Label6.Text = "Código do Fornecedor:"
        '
        'txtCodFornecedoresSyngenta
        '
        Me.txtCodFornecedoresSyngenta.Location = New System.Drawing.Point(168, 68)
        Me.txtCodFornecedoresSyngenta.Margin = New System.Windows.Forms.Padding(4)
        Me.txtCodFornecedoresSyngenta.Name = "txtCodFornecedoresSyngenta"
        Me.txtCodFornecedoresSyngenta.Size = New System.Drawing.Size(145, 22)
        Me.txtCodFornecedoresSyngenta.TabIndex = 205
        '
        'txtCodEmpresasSyngenta
        '
        Me.txtCodEmpresasSyngenta.Location = New System.Drawing.Point(167, 36)
        Me.txtCodEmpresasSyngenta.Margin = New System.Windows.Forms.Padding(4)
        Me.txtCodEmpresasSyngenta.Name = "txtCodEmpresasSyngenta"
        Me.txtCodEmpresasSyngenta.Size = New System.Drawing.Size(145, 22)
        Me.txtCodEmpresasSyngenta.TabIndex = 203
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(6, 42)
        Me.Label7.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(136, 17)
        Me.Label7.TabIndex = 202
        Me.Label7.Text = "Código da Empresa:"
        '
        'txtDiretorioSalvarSyngenta
        '
        Me.txtDiretorioSalvarSyngenta.Location = New System.Drawing.Point(167, 4)
        Me.txtDiretorioSalvarSyngenta.Margin = New System.Windows.Forms.Padding(4)
        Me.txtDiretorioSalvarSyngenta.Name = "txtDiretorioSalvarSyngenta"
        Me.txtDiretorioSalvarSyngenta.Size = New System.Drawing.Size(381, 22)
        Me.txtDiretorioSalvarSyngenta.TabIndex = 200
        '
        'btnSelecionarDiretorioSyngenta
        '
        Me.btnSelecionarDiretorioSyngenta.BackColor = System.Drawing.Color.FromArgb(CType(CType(2, Byte), Integer), CType(CType(173, Byte), Integer), CType(CType(238, Byte), Integer))
        Me.btnSelecionarDiretorioSyngenta.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnSelecionarDiretorioSyngenta.Location = New System.Drawing.Point(558, 1)
        Me.btnSelecionarDiretorioSyngenta.Margin = New System.Windows.Forms.Padding(4)
        Me.btnSelecionarDiretorioSyngenta.Name = "btnSelecionarDiretorioSyngenta"
        Me.btnSelecionarDiretorioSyngenta.Size = New System.Drawing.Size(107, 28)
        Me.btnSelecionarDiretorioSyngenta.TabIndex = 201
        Me.btnSelecionarDiretorioSyngenta.Text = "Selecionar"
        Me.btnSelecionarDiretorioSyngenta.UseVisualStyleBackColor = False
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(6, 7)
        Me.Label8.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(110, 17)
        Me.Label8.TabIndex = 199
        Me.Label8.Text = "Diretório Salvar:"
        '
        'ucConfiguracoesSyngenta
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.txtHorarioSalvarSyngenta)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.txtCodFornecedoresSyngenta)
        Me.Controls.Add(Me.txtCodEmpresasSyngenta)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.txtDiretorioSalvarSyngenta)
        Me.Controls.Add(Me.btnSelecionarDiretorioSyngenta)
        Me.Controls.Add(Me.Label8)
        Me.Name = "ucConfiguracoesSyngenta"
        Me.Size = New System.Drawing.Size(672, 101)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents txtHorarioSalvarSyngenta As TextBox
    Friend WithEvents Label5 As Label
    Friend WithEvents Label6 As Label
    Friend WithEvents txtCodFornecedoresSyngenta As TextBox
    Friend WithEvents txtCodEmpresasSyngenta As TextBox
    Friend WithEvents Label7 As Label
    Friend WithEvents txtDiretorioSalvarSyngenta As TextBox
    Friend WithEvents btnSelecionarDiretorioSyngenta As Button
    Friend WithEvents Label8 As Label
End Class
