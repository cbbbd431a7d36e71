<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ucConfiguracoesDow
    Inherits System.Windows.Forms.UserControl

    'UserControl remplaza a Dispose para limpiar la lista de componentes.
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

    'Requerido por el Diseñador de Windows Forms
    Private components As System.ComponentModel.IContainer

    'NOTA: el Diseñador de Windows Forms necesita el siguiente procedimiento
    'Se puede modificar usando el Diseñador de Windows Forms.  
    'No lo modifique con el editor de código.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.txtHorarioSalvarDow = New System.Windows.Forms.TextBox()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.txtCodFornecedoresDow = New System.Windows.Forms.TextBox()
        Me.txtCodEmpresasDow = New System.Windows.Forms.TextBox()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.txtCodClietnesDow = New System.Windows.Forms.TextBox()
        Me.txtDiretorioSalvarDow = New System.Windows.Forms.TextBox()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.btnSelecionarDiretorioDow = New System.Windows.Forms.Button()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'txtHorarioSalvarDow
        '
        Me.txtHorarioSalvarDow.Location = New System.Drawing.Point(463, 70)
        Me.txtHorarioSalvarDow.Margin = New System.Windows.Forms.Padding(4)
        Me.txtHorarioSalvarDow.Name = "txtHorarioSalvarDow"
        Me.txtHorarioSalvarDow.Size = New System.Drawing.Size(99, 22)
        Me.txtHorarioSalvarDow.TabIndex = 212
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Location = New System.Drawing.Point(319, 73)
        Me.Label13.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(103, 17)
        Me.Label13.TabIndex = 211
        Me.Label13.Text = "Horário Salvar:"
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.Location = New System.Drawing.Point(4, 73)
        Me.Label14.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(153, 17)
        Me.Label14.TabIndex = 209
        Me.Label14.Text = "Código do Fornecedor:"
        '
        'txtCodFornecedoresDow
        '
        Me.txtCodFornecedoresDow.Location = New System.Drawing.Point(165, 68)
        Me.txtCodFornecedoresDow.Margin = New System.Windows.Forms.Padding(4)
        Me.txtCodFornecedoresDow.Name = "txtCodFornecedoresDow"
        Me.txtCodFornecedoresDow.Size = New System.Drawing.Size(145, 22)
        Me.txtCodFornecedoresDow.TabIndex = 210
        '
        'txtCodEmpresasDow
        '
        Me.txtCodEmpresasDow.Location = New System.Drawing.Point(164, 36)
        Me.txtCodEmpresasDow.Margin = New System.Windows.Forms.Padding(4)
        Me.txtCodEmpresasDow.Name = "txtCodEmpresasDow"
        Me.txtCodEmpresasDow.Size = New System.Drawing.Size(145, 22)
        Me.txtCodEmpresasDow.TabIndex = 208
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.Location = New System.Drawing.Point(3, 42)
        Me.Label15.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(136, 17)
        Me.Label15.TabIndex = 207
        Me.Label15.Text = "Código da Empresa:"
        '
        'txtCodClietnesDow
        '
        Me.txtCodClietnesDow.Location = New System.Drawing.Point(463, 36)
        Me.txtCodClietnesDow.Margin = New System.Windows.Forms.Padding(4)
        Me.txtCodClietnesDow.Name = "txtCodClietnesDow"
        Me.txtCodClietnesDow.Size = New System.Drawing.Size(145, 22)
        Me.txtCodClietnesDow.TabIndex = 214
        '
        'txtDiretorioSalvarDow
        '
        Me.txtDiretorioSalvarDow.Location = New System.Drawing.Point(164, 4)
        Me.txtDiretorioSalvarDow.Margin = New System.Windows.Forms.Padding(4)
        Me.txtDiretorioSalvarDow.Name = "txtDiretorioSalvarDow"
        Me.txtDiretorioSalvarDow.Size = New System.Drawing.Size(381, 22)
        Me.txtDiretorioSalvarDow.TabIndex = 205
        '
        'Label17
        '
        Me.Label17.AutoSize = True
        Me.Label17.Location = New System.Drawing.Point(319, 42)
        Me.Label17.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(130, 17)
        Me.Label17.TabIndex = 213
        Me.Label17.Text = "Código do Clientes:"
        '
        'btnSelecionarDiretorioDow
        '
        Me.btnSelecionarDiretorioDow.BackColor = System.Drawing.Color.FromArgb(CType(CType(2, Byte), Integer), CType(CType(173, Byte), Integer), CType(CType(238, Byte), Integer))
        Me.btnSelecionarDiretorioDow.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnSelecionarDiretorioDow.Location = New System.Drawing.Point(555, 1)
        Me.btnSelecionarDiretorioDow.Margin = New System.Windows.Forms.Padding(4)
        Me.btnSelecionarDiretorioDow.Name = "btnSelecionarDiretorioDow"
        Me.btnSelecionarDiretorioDow.Size = New System.Drawing.Size(107, 28)
        Me.btnSelecionarDiretorioDow.TabIndex = 206
        Me.btnSelecionarDiretorioDow.Text = "Selecionar"
        Me.btnSelecionarDiretorioDow.UseVisualStyleBackColor = False
        '
        'Label16
        '
        Me.Label16.AutoSize = True
        Me.Label16.Location = New System.Drawing.Point(3, 7)
        Me.Label16.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(110, 17)
        Me.Label16.TabIndex = 204
        Me.Label16.Text = "Diretório Salvar:"
        '
        'ucConfiguracoesDow
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.txtHorarioSalvarDow)
        Me.Controls.Add(Me.Label13)
        Me.Controls.Add(Me.Label14)
        Me.Controls.Add(Me.txtCodFornecedoresDow)
        Me.Controls.Add(Me.txtCodEmpresasDow)
        Me.Controls.Add(Me.Label15)
        Me.Controls.Add(Me.txtCodClietnesDow)
        Me.Controls.Add(Me.txtDiretorioSalvarDow)
        Me.Controls.Add(Me.Label17)
        Me.Controls.Add(Me.btnSelecionarDiretorioDow)
        Me.Controls.Add(Me.Label16)
        Me.Name = "ucConfiguracoesDow"
        Me.Size = New System.Drawing.Size(672, 100)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents txtHorarioSalvarDow As TextBox
    Friend WithEvents Label13 As Label
    Friend WithEvents Label14 As Label
    Friend WithEvents txtCodFornecedoresDow As TextBox
    Friend WithEvents txtCodEmpresasDow As TextBox
    Friend WithEvents Label15 As Label
    Friend WithEvents txtCodClietnesDow As TextBox
    Friend WithEvents txtDiretorioSalvarDow As TextBox
    Friend WithEvents Label17 As Label
    Friend WithEvents btnSelecionarDiretorioDow As Button
    Friend WithEvents Label16 As Label
End Class
