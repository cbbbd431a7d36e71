<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ucConfiguracoesLorealAccera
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
        Me.txtHorarioSalvarLorealAccera = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.txtCodFornecedoresLorealAccera = New System.Windows.Forms.TextBox()
        Me.txtCodEmpresasLorealAccera = New System.Windows.Forms.TextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.txtDiretorioSalvarLorealAccera = New System.Windows.Forms.TextBox()
        Me.btnSelecionarDiretorioLorealAccera = New System.Windows.Forms.Button()
        Me.lblDiretorioSalvalLorealAccera = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'txtHorarioSalvarLorealAccera
        '
        Me.txtHorarioSalvarLorealAccera.Location = New System.Drawing.Point(466, 70)
        Me.txtHorarioSalvarLorealAccera.Margin = New System.Windows.Forms.Padding(4)
        Me.txtHorarioSalvarLorealAccera.Name = "txtHorarioSalvarLorealAccera"
        Me.txtHorarioSalvarLorealAccera.Size = New System.Drawing.Size(99, 22)
        Me.txtHorarioSalvarLorealAccera.TabIndex = 207
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(322, 73)
        Me.Label2.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(103, 17)
        Me.Label2.TabIndex = 206
        Me.Label2.Text = "Horário Salvar:"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(7, 73)
        Me.Label3.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(153, 17)
        Me.Label3.TabIndex = 204
        Me.Label3.Text = "Código do Fornecedor:"
        '
        'txtCodFornecedoresLorealAccera
        '
        Me.txtCodFornecedoresLorealAccera.Location = New System.Drawing.Point(168, 68)
        Me.txtCodFornecedoresLorealAccera.Margin = New System.Windows.Forms.Padding(4)
        Me.txtCodFornecedoresLorealAccera.Name = "txtCodFornecedoresLorealAccera"
        Me.txtCodFornecedoresLorealAccera.Size = New System.Drawing.Size(145, 22)
        Me.txtCodFornecedoresLorealAccera.TabIndex = 205
        '
        'txtCodEmpresasLorealAccera
        '
        Me.txtCodEmpresasLorealAccera.Location = New System.Drawing.Point(167, 36)
        Me.txtCodEmpresasLorealAccera.Margin = New System.Windows.Forms.Padding(4)
        Me.txtCodEmpresasLorealAccera.Name = "txtCodEmpresasLorealAccera"
        Me.txtCodEmpresasLorealAccera.Size = New System.Drawing.Size(145, 22)
        Me.txtCodEmpresasLorealAccera.TabIndex = 203
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(6, 42)
        Me.Label4.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(136, 17)
        Me.Label4.TabIndex = 202
        Me.Label4.Text = "Código da Empresa:"
        '
        'txtDiretorioSalvarLorealAccera
        '
        Me.txtDiretorioSalvarLorealAccera.Location = New System.Drawing.Point(167, 4)
        Me.txtDiretorioSalvarLorealAccera.Margin = New System.Windows.Forms.Padding(4)
        Me.txtDiretorioSalvarLorealAccera.Name = "txtDiretorioSalvarLorealAccera"
        Me.txtDiretorioSalvarLorealAccera.Size = New System.Drawing.Size(381, 22)
        Me.txtDiretorioSalvarLorealAccera.TabIndex = 200
        '
        'btnSelecionarDiretorioLorealAccera
        '
        Me.btnSelecionarDiretorioLorealAccera.BackColor = System.Drawing.Color.FromArgb(CType(CType(2, Byte), Integer), CType(CType(173, Byte), Integer), CType(CType(238, Byte), Integer))
        Me.btnSelecionarDiretorioLorealAccera.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnSelecionarDiretorioLorealAccera.Location = New System.Drawing.Point(558, 1)
        Me.btnSelecionarDiretorioLorealAccera.Margin = New System.Windows.Forms.Padding(4)
        Me.btnSelecionarDiretorioLorealAccera.Name = "btnSelecionarDiretorioLorealAccera"
        Me.btnSelecionarDiretorioLorealAccera.Size = New System.Drawing.Size(107, 28)
        Me.btnSelecionarDiretorioLorealAccera.TabIndex = 201
        Me.btnSelecionarDiretorioLorealAccera.Text = "Selecionar"
        Me.btnSelecionarDiretorioLorealAccera.UseVisualStyleBackColor = False
        '
        'lblDiretorioSalvalLorealAccera
        '
        Me.lblDiretorioSalvalLorealAccera.AutoSize = True
        Me.lblDiretorioSalvalLorealAccera.Location = New System.Drawing.Point(6, 7)
        Me.lblDiretorioSalvalLorealAccera.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblDiretorioSalvalLorealAccera.Name = "lblDiretorioSalvalLorealAccera"
        Me.lblDiretorioSalvalLorealAccera.Size = New System.Drawing.Size(110, 17)
        Me.lblDiretorioSalvalLorealAccera.TabIndex = 199
        Me.lblDiretorioSalvalLorealAccera.Text = "Diretório Salvar:"
        '
        'ucConfiguracoesLorealAccera
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.txtHorarioSalvarLorealAccera)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.txtCodFornecedoresLorealAccera)
        Me.Controls.Add(Me.txtCodEmpresasLorealAccera)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.txtDiretorioSalvarLorealAccera)
        Me.Controls.Add(Me.btnSelecionarDiretorioLorealAccera)
        Me.Controls.Add(Me.lblDiretorioSalvalLorealAccera)
        Me.Name = "ucConfiguracoesLorealAccera"
        Me.Size = New System.Drawing.Size(673, 101)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents txtHorarioSalvarLorealAccera As TextBox
    Friend WithEvents Label2 As Label
    Friend WithEvents Label3 As Label
    Friend WithEvents txtCodFornecedoresLorealAccera As TextBox
    Friend WithEvents txtCodEmpresasLorealAccera As TextBox
    Friend WithEvents Label4 As Label
    Friend WithEvents txtDiretorioSalvarLorealAccera As TextBox
    Friend WithEvents btnSelecionarDiretorioLorealAccera As Button
    Friend WithEvents lblDiretorioSalvalLorealAccera As Label
End Class
