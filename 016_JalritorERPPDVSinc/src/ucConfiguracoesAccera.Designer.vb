<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ucConfiguracoesAccera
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
        Me.txtHorarioSalvarAccera = New System.Windows.Forms.TextBox()
        Me.lblHorarioSalvarAccera = New System.Windows.Forms.Label()
        Me.txtCodEmpresasMatrizAccera = New System.Windows.Forms.TextBox()
        Me.lblCodEmpresasMatrizAccera = New System.Windows.Forms.Label()
        Me.lblCodFornecedoresAccera = New System.Windows.Forms.Label()
        Me.txtCodFornecedoresAccera = New System.Windows.Forms.TextBox()
        Me.txtCodEmpresasAccera = New System.Windows.Forms.TextBox()
        Me.lblCodEmpresasAccera = New System.Windows.Forms.Label()
        Me.txtDiretorioSalvarAccera = New System.Windows.Forms.TextBox()
        Me.btnSelecionarDiretorioAccera = New System.Windows.Forms.Button()
        Me.lblDiretorioSalvarAccera = New System.Windows.Forms.Label()
        Me.txtUrlSistemaAccera = New System.Windows.Forms.TextBox()
        Me.Label41 = New System.Windows.Forms.Label()
        Me.txtTokenApiAccera = New System.Windows.Forms.TextBox()
        Me.Label42 = New System.Windows.Forms.Label()
        Me.chkNaoEnviarPedidosAccera = New System.Windows.Forms.CheckBox()
        Me.SuspendLayout()
        '
        'txtHorarioSalvarAccera
        '
        Me.txtHorarioSalvarAccera.Location = New System.Drawing.Point(500, 136)
        Me.txtHorarioSalvarAccera.Margin = New System.Windows.Forms.Padding(4)
        Me.txtHorarioSalvarAccera.Name = "txtHorarioSalvarAccera"
        Me.txtHorarioSalvarAccera.Size = New System.Drawing.Size(99, 22)
        Me.txtHorarioSalvarAccera.TabIndex = 8
        '
        'lblHorarioSalvarAccera
        '
        Me.lblHorarioSalvarAccera.AutoSize = True
        Me.lblHorarioSalvarAccera.Location = New System.Drawing.Point(314, 139)
        Me.lblHorarioSalvarAccera.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblHorarioSalvarAccera.Name = "lblHorarioSalvarAccera"
        Me.lblHorarioSalvarAccera.Size = New System.Drawing.Size(103, 17)
        Me.lblHorarioSalvarAccera.TabIndex = 199
        Me.lblHorarioSalvarAccera.Text = "Horário Salvar:"
        '
        'txtCodEmpresasMatrizAccera
        '
        Me.txtCodEmpresasMatrizAccera.Location = New System.Drawing.Point(500, 103)
        Me.txtCodEmpresasMatrizAccera.Margin = New System.Windows.Forms.Padding(4)
        Me.txtCodEmpresasMatrizAccera.Name = "txtCodEmpresasMatrizAccera"
        Me.txtCodEmpresasMatrizAccera.Size = New System.Drawing.Size(145, 22)
        Me.txtCodEmpresasMatrizAccera.TabIndex = 6
        '
        'lblCodEmpresasMatrizAccera
        '
        Me.lblCodEmpresasMatrizAccera.AutoSize = True
        Me.lblCodEmpresasMatrizAccera.Location = New System.Drawing.Point(314, 110)
        Me.lblCodEmpresasMatrizAccera.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblCodEmpresasMatrizAccera.Name = "lblCodEmpresasMatrizAccera"
        Me.lblCodEmpresasMatrizAccera.Size = New System.Drawing.Size(178, 17)
        Me.lblCodEmpresasMatrizAccera.TabIndex = 197
        Me.lblCodEmpresasMatrizAccera.Text = "Código da Empresa Matriz:"
        '
        'lblCodFornecedoresAccera
        '
        Me.lblCodFornecedoresAccera.AutoSize = True
        Me.lblCodFornecedoresAccera.Location = New System.Drawing.Point(-1, 139)
        Me.lblCodFornecedoresAccera.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblCodFornecedoresAccera.Name = "lblCodFornecedoresAccera"
        Me.lblCodFornecedoresAccera.Size = New System.Drawing.Size(153, 17)
        Me.lblCodFornecedoresAccera.TabIndex = 195
        Me.lblCodFornecedoresAccera.Text = "Código do Fornecedor:"
        '
        'txtCodFornecedoresAccera
        '
        Me.txtCodFornecedoresAccera.Location = New System.Drawing.Point(159, 132)
        Me.txtCodFornecedoresAccera.Margin = New System.Windows.Forms.Padding(4)
        Me.txtCodFornecedoresAccera.Name = "txtCodFornecedoresAccera"
        Me.txtCodFornecedoresAccera.Size = New System.Drawing.Size(145, 22)
        Me.txtCodFornecedoresAccera.TabIndex = 7
        '
        'txtCodEmpresasAccera
        '
        Me.txtCodEmpresasAccera.Location = New System.Drawing.Point(159, 102)
        Me.txtCodEmpresasAccera.Margin = New System.Windows.Forms.Padding(4)
        Me.txtCodEmpresasAccera.Name = "txtCodEmpresasAccera"
        Me.txtCodEmpresasAccera.Size = New System.Drawing.Size(145, 22)
        Me.txtCodEmpresasAccera.TabIndex = 5
        '
        'lblCodEmpresasAccera
        '
        Me.lblCodEmpresasAccera.AutoSize = True
        Me.lblCodEmpresasAccera.Location = New System.Drawing.Point(-2, 108)
        Me.lblCodEmpresasAccera.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblCodEmpresasAccera.Name = "lblCodEmpresasAccera"
        Me.lblCodEmpresasAccera.Size = New System.Drawing.Size(136, 17)
        Me.lblCodEmpresasAccera.TabIndex = 193
        Me.lblCodEmpresasAccera.Text = "Código da Empresa:"
        '
        'txtDiretorioSalvarAccera
        '
        Me.txtDiretorioSalvarAccera.Location = New System.Drawing.Point(159, 70)
        Me.txtDiretorioSalvarAccera.Margin = New System.Windows.Forms.Padding(4)
        Me.txtDiretorioSalvarAccera.Name = "txtDiretorioSalvarAccera"
        Me.txtDiretorioSalvarAccera.Size = New System.Drawing.Size(381, 22)
        Me.txtDiretorioSalvarAccera.TabIndex = 3
        '
        'btnSelecionarDiretorioAccera
        '
        Me.btnSelecionarDiretorioAccera.BackColor = System.Drawing.Color.FromArgb(CType(CType(2, Byte), Integer), CType(CType(173, Byte), Integer), CType(CType(238, Byte), Integer))
        Me.btnSelecionarDiretorioAccera.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnSelecionarDiretorioAccera.Location = New System.Drawing.Point(550, 67)
        Me.btnSelecionarDiretorioAccera.Margin = New System.Windows.Forms.Padding(4)
        Me.btnSelecionarDiretorioAccera.Name = "btnSelecionarDiretorioAccera"
        Me.btnSelecionarDiretorioAccera.Size = New System.Drawing.Size(107, 28)
        Me.btnSelecionarDiretorioAccera.TabIndex = 4
        Me.btnSelecionarDiretorioAccera.Text = "Selecionar"
        Me.btnSelecionarDiretorioAccera.UseVisualStyleBackColor = False
        '
        'lblDiretorioSalvarAccera
        '
        Me.lblDiretorioSalvarAccera.AutoSize = True
        Me.lblDiretorioSalvarAccera.Location = New System.Drawing.Point(-2, 73)
        Me.lblDiretorioSalvarAccera.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblDiretorioSalvarAccera.Name = "lblDiretorioSalvarAccera"
        Me.lblDiretorioSalvarAccera.Size = New System.Drawing.Size(110, 17)
        Me.lblDiretorioSalvarAccera.TabIndex = 190
        Me.lblDiretorioSalvarAccera.Text = "Diretório Salvar:"
        '
        'txtUrlSistemaAccera
        '
        Me.txtUrlSistemaAccera.Location = New System.Drawing.Point(159, 4)
        Me.txtUrlSistemaAccera.Margin = New System.Windows.Forms.Padding(4)
        Me.txtUrlSistemaAccera.Name = "txtUrlSistemaAccera"
        Me.txtUrlSistemaAccera.Size = New System.Drawing.Size(504, 22)
        Me.txtUrlSistemaAccera.TabIndex = 1
        '
        'Label41
        '
        Me.Label41.AutoSize = True
        Me.Label41.Location = New System.Drawing.Point(-3, 7)
        Me.Label41.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label41.Name = "Label41"
        Me.Label41.Size = New System.Drawing.Size(84, 17)
        Me.Label41.TabIndex = 227
        Me.Label41.Text = "Url Sistema:"
        '
        'txtTokenApiAccera
        '
        Me.txtTokenApiAccera.Location = New System.Drawing.Point(159, 36)
        Me.txtTokenApiAccera.Margin = New System.Windows.Forms.Padding(4)
        Me.txtTokenApiAccera.Name = "txtTokenApiAccera"
        Me.txtTokenApiAccera.Size = New System.Drawing.Size(504, 22)
        Me.txtTokenApiAccera.TabIndex = 2
        '
        'Label42
        '
        Me.Label42.AutoSize = True
        Me.Label42.Location = New System.Drawing.Point(-3, 39)
        Me.Label42.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label42.Name = "Label42"
        Me.Label42.Size = New System.Drawing.Size(76, 17)
        Me.Label42.TabIndex = 225
        Me.Label42.Text = "Token Api:"
        '
        'chkNaoEnviarPedidosAccera
        '
        Me.chkNaoEnviarPedidosAccera.AutoSize = True
        Me.chkNaoEnviarPedidosAccera.Location = New System.Drawing.Point(159, 163)
        Me.chkNaoEnviarPedidosAccera.Name = "chkNaoEnviarPedidosAccera"
        Me.chkNaoEnviarPedidosAccera.Size = New System.Drawing.Size(155, 21)
        Me.chkNaoEnviarPedidosAccera.TabIndex = 228
        Me.chkNaoEnviarPedidosAccera.Text = "Não Enviar Pedidos"
        Me.chkNaoEnviarPedidosAccera.UseVisualStyleBackColor = True
        '
        'ucConfiguracoesAccera
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.chkNaoEnviarPedidosAccera)
        Me.Controls.Add(Me.txtUrlSistemaAccera)
        Me.Controls.Add(Me.Label41)
        Me.Controls.Add(Me.txtTokenApiAccera)
        Me.Controls.Add(Me.Label42)
        Me.Controls.Add(Me.txtHorarioSalvarAccera)
        Me.Controls.Add(Me.lblHorarioSalvarAccera)
        Me.Controls.Add(Me.txtCodEmpresasMatrizAccera)
        Me.Controls.Add(Me.lblCodEmpresasMatrizAccera)
        Me.Controls.Add(Me.lblCodFornecedoresAccera)
        Me.Controls.Add(Me.txtCodFornecedoresAccera)
        Me.Controls.Add(Me.txtCodEmpresasAccera)
        Me.Controls.Add(Me.lblCodEmpresasAccera)
        Me.Controls.Add(Me.txtDiretorioSalvarAccera)
        Me.Controls.Add(Me.btnSelecionarDiretorioAccera)
        Me.Controls.Add(Me.lblDiretorioSalvarAccera)
        Me.Name = "ucConfiguracoesAccera"
        Me.Size = New System.Drawing.Size(679, 191)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents txtHorarioSalvarAccera As TextBox
    Friend WithEvents lblHorarioSalvarAccera As Label
    Friend WithEvents txtCodEmpresasMatrizAccera As TextBox
    Friend WithEvents lblCodEmpresasMatrizAccera As Label
    Friend WithEvents lblCodFornecedoresAccera As Label
    Friend WithEvents txtCodFornecedoresAccera As TextBox
    Friend WithEvents txtCodEmpresasAccera As TextBox
    Friend WithEvents lblCodEmpresasAccera As Label
    Friend WithEvents txtDiretorioSalvarAccera As TextBox
    Friend WithEvents btnSelecionarDiretorioAccera As Button
    Friend WithEvents lblDiretorioSalvarAccera As Label
    Friend WithEvents txtUrlSistemaAccera As TextBox
    Friend WithEvents Label41 As Label
    Friend WithEvents txtTokenApiAccera As TextBox
    Friend WithEvents Label42 As Label
    Friend WithEvents chkNaoEnviarPedidosAccera As CheckBox
End Class
