<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ucConfiguracoesRedBull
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
        Me.txtHorarioSalvarRedBull = New System.Windows.Forms.TextBox()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.txtCodFornecedoresRedBull = New System.Windows.Forms.TextBox()
        Me.txtCodEmpresasRedBull = New System.Windows.Forms.TextBox()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.txtDiretorioSalvarRedBull = New System.Windows.Forms.TextBox()
        Me.btnSelecionarDiretorioRedBull = New System.Windows.Forms.Button()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'txtHorarioSalvarRedBull
        '
        Me.txtHorarioSalvarRedBull.Location = New System.Drawing.Point(465, 70)
        Me.txtHorarioSalvarRedBull.Margin = New System.Windows.Forms.Padding(4)
        Me.txtHorarioSalvarRedBull.Name = "txtHorarioSalvarRedBull"
        Me.txtHorarioSalvarRedBull.Size = New System.Drawing.Size(99, 22)
        Me.txtHorarioSalvarRedBull.TabIndex = 207
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(321, 73)
        Me.Label9.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(103, 17)
        Me.Label9.TabIndex = 206
        Me.Label9.Text = "Horário Salvar:"
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(6, 73)
        Me.Label10.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(153, 17)
        Me.Label10.TabIndex = 204
        Me.Label10.Text = "Código do Fornecedor:"
        '
        'txtCodFornecedoresRedBull
        '
        Me.txtCodFornecedoresRedBull.Location = New System.Drawing.Point(167, 68)
        Me.txtCodFornecedoresRedBull.Margin = New System.Windows.Forms.Padding(4)
        Me.txtCodFornecedoresRedBull.Name = "txtCodFornecedoresRedBull"
        Me.txtCodFornecedoresRedBull.Size = New System.Drawing.Size(145, 22)
        Me.txtCodFornecedoresRedBull.TabIndex = 205
        '
        'txtCodEmpresasRedBull
        '
        Me.txtCodEmpresasRedBull.Location = New System.Drawing.Point(166, 36)
        Me.txtCodEmpresasRedBull.Margin = New System.Windows.Forms.Padding(4)
        Me.txtCodEmpresasRedBull.Name = "txtCodEmpresasRedBull"
        Me.txtCodEmpresasRedBull.Size = New System.Drawing.Size(145, 22)
        Me.txtCodEmpresasRedBull.TabIndex = 203
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(5, 42)
        Me.Label11.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(136, 17)
        Me.Label11.TabIndex = 202
        Me.Label11.Text = "Código da Empresa:"
        '
        'txtDiretorioSalvarRedBull
        '
        Me.txtDiretorioSalvarRedBull.Location = New System.Drawing.Point(166, 4)
        Me.txtDiretorioSalvarRedBull.Margin = New System.Windows.Forms.Padding(4)
        Me.txtDiretorioSalvarRedBull.Name = "txtDiretorioSalvarRedBull"
        Me.txtDiretorioSalvarRedBull.Size = New System.Drawing.Size(381, 22)
        Me.txtDiretorioSalvarRedBull.TabIndex = 200
        '
        'btnSelecionarDiretorioRedBull
        '
        Me.btnSelecionarDiretorioRedBull.BackColor = System.Drawing.Color.FromArgb(CType(CType(2, Byte), Integer), CType(CType(173, Byte), Integer), CType(CType(238, Byte), Integer))
        Me.btnSelecionarDiretorioRedBull.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnSelecionarDiretorioRedBull.Location = New System.Drawing.Point(557, 1)
        Me.btnSelecionarDiretorioRedBull.Margin = New System.Windows.Forms.Padding(4)
        Me.btnSelecionarDiretorioRedBull.Name = "btnSelecionarDiretorioRedBull"
        Me.btnSelecionarDiretorioRedBull.Size = New System.Drawing.Size(107, 28)
        Me.btnSelecionarDiretorioRedBull.TabIndex = 201
        Me.btnSelecionarDiretorioRedBull.Text = "Selecionar"
        Me.btnSelecionarDiretorioRedBull.UseVisualStyleBackColor = False
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Location = New System.Drawing.Point(5, 7)
        Me.Label12.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(110, 17)
        Me.Label12.TabIndex = 199
        Me.Label12.Text = "Diretório Salvar:"
        '
        'ucConfiguracoesRedBull
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.txtHorarioSalvarRedBull)
        Me.Controls.Add(Me.Label9)
        Me.Controls.Add(Me.Label10)
        Me.Controls.Add(Me.txtCodFornecedoresRedBull)
        Me.Controls.Add(Me.txtCodEmpresasRedBull)
        Me.Controls.Add(Me.Label11)
        Me.Controls.Add(Me.txtDiretorioSalvarRedBull)
        Me.Controls.Add(Me.btnSelecionarDiretorioRedBull)
        Me.Controls.Add(Me.Label12)
        Me.Name = "ucConfiguracoesRedBull"
        Me.Size = New System.Drawing.Size(671, 99)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents txtHorarioSalvarRedBull As TextBox
    Friend WithEvents Label9 As Label
    Friend WithEvents Label10 As Label
    Friend WithEvents txtCodFornecedoresRedBull As TextBox
    Friend WithEvents txtCodEmpresasRedBull As TextBox
    Friend WithEvents Label11 As Label
    Friend WithEvents txtDiretorioSalvarRedBull As TextBox
    Friend WithEvents btnSelecionarDiretorioRedBull As Button
    Friend WithEvents Label12 As Label
End Class
