<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ucConfiguracoesUniagro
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
        Me.txtUrlSistemaUniagro = New System.Windows.Forms.TextBox()
        Me.Label41 = New System.Windows.Forms.Label()
        Me.txtTokenApiUniagro = New System.Windows.Forms.TextBox()
        Me.Label42 = New System.Windows.Forms.Label()
        Me.txtHorarioSalvarUniagro = New System.Windows.Forms.TextBox()
        Me.lblHorarioSalvarAccera = New System.Windows.Forms.Label()
        Me.lblCodFornecedoresAccera = New System.Windows.Forms.Label()
        Me.txtCodFornecedoresUniagro = New System.Windows.Forms.TextBox()
        Me.txtCodEmpresasUniagro = New System.Windows.Forms.TextBox()
        Me.lblCodEmpresasAccera = New System.Windows.Forms.Label()
        Me.txtDiretorioSalvarUniagro = New System.Windows.Forms.TextBox()
        Me.btnSelecionarDiretorioUniagro = New System.Windows.Forms.Button()
        Me.lblDiretorioSalvarAccera = New System.Windows.Forms.Label()
        Me.lblToolTipCodigoEmpresas = New System.Windows.Forms.Label()
        Me.lblToolTipCodigoFornecedores = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'txtUrlSistemaUniagro
        '
        Me.txtUrlSistemaUniagro.Location = New System.Drawing.Point(119, 3)
        Me.txtUrlSistemaUniagro.Name = "txtUrlSistemaUniagro"
        Me.txtUrlSistemaUniagro.Size = New System.Drawing.Size(379, 20)
        Me.txtUrlSistemaUniagro.TabIndex = 228
        '
        'Label41
        '
        Me.Label41.AutoSize = True
        Me.Label41.Location = New System.Drawing.Point(-2, 6)
        Me.Label41.Name = "Label41"
        Me.Label41.Size = New System.Drawing.Size(63, 13)
        Me.Label41.TabIndex = 242
        Me.Label41.Text = "Url Sistema:"
        '
        'txtTokenApiUniagro
        '
        Me.txtTokenApiUniagro.Location = New System.Drawing.Point(119, 29)
        Me.txtTokenApiUniagro.Name = "txtTokenApiUniagro"
        Me.txtTokenApiUniagro.Size = New System.Drawing.Size(379, 20)
        Me.txtTokenApiUniagro.TabIndex = 229
        '
        'Label42
        '
        Me.Label42.AutoSize = True
        Me.Label42.Location = New System.Drawing.Point(-2, 32)
        Me.Label42.Name = "Label42"
        Me.Label42.Size = New System.Drawing.Size(59, 13)
        Me.Label42.TabIndex = 241
        Me.Label42.Text = "Token Api:"
        '
        'txtHorarioSalvarUniagro
        '
        Me.txtHorarioSalvarUniagro.Location = New System.Drawing.Point(375, 110)
        Me.txtHorarioSalvarUniagro.Name = "txtHorarioSalvarUniagro"
        Me.txtHorarioSalvarUniagro.Size = New System.Drawing.Size(75, 20)
        Me.txtHorarioSalvarUniagro.TabIndex = 235
        '
        'lblHorarioSalvarAccera
        '
        Me.lblHorarioSalvarAccera.AutoSize = True
        Me.lblHorarioSalvarAccera.Location = New System.Drawing.Point(260, 113)
        Me.lblHorarioSalvarAccera.Name = "lblHorarioSalvarAccera"
        Me.lblHorarioSalvarAccera.Size = New System.Drawing.Size(77, 13)
        Me.lblHorarioSalvarAccera.TabIndex = 240
        Me.lblHorarioSalvarAccera.Text = "Horário Salvar:"
        '
        'lblCodFornecedoresAccera
        '
        Me.lblCodFornecedoresAccera.AutoSize = True
        Me.lblCodFornecedoresAccera.Location = New System.Drawing.Point(-1, 113)
        Me.lblCodFornecedoresAccera.Name = "lblCodFornecedoresAccera"
        Me.lblCodFornecedoresAccera.Size = New System.Drawing.Size(115, 13)
        Me.lblCodFornecedoresAccera.TabIndex = 238
        Me.lblCodFornecedoresAccera.Text = "Código do Fornecedor:"
        '
        'txtCodFornecedoresUniagro
        '
        Me.txtCodFornecedoresUniagro.Location = New System.Drawing.Point(119, 107)
        Me.txtCodFornecedoresUniagro.Name = "txtCodFornecedoresUniagro"
        Me.txtCodFornecedoresUniagro.Size = New System.Drawing.Size(110, 20)
        Me.txtCodFornecedoresUniagro.TabIndex = 234
        '
        'txtCodEmpresasUniagro
        '
        Me.txtCodEmpresasUniagro.Location = New System.Drawing.Point(119, 83)
        Me.txtCodEmpresasUniagro.Name = "txtCodEmpresasUniagro"
        Me.txtCodEmpresasUniagro.Size = New System.Drawing.Size(110, 20)
        Me.txtCodEmpresasUniagro.TabIndex = 232
        '
        'lblCodEmpresasAccera
        '
        Me.lblCodEmpresasAccera.AutoSize = True
        Me.lblCodEmpresasAccera.Location = New System.Drawing.Point(-2, 88)
        Me.lblCodEmpresasAccera.Name = "lblCodEmpresasAccera"
        Me.lblCodEmpresasAccera.Size = New System.Drawing.Size(102, 13)
        Me.lblCodEmpresasAccera.TabIndex = 237
        Me.lblCodEmpresasAccera.Text = "Código da Empresa:"
        '
        'txtDiretorioSalvarUniagro
        '
        Me.txtDiretorioSalvarUniagro.Location = New System.Drawing.Point(119, 57)
        Me.txtDiretorioSalvarUniagro.Name = "txtDiretorioSalvarUniagro"
        Me.txtDiretorioSalvarUniagro.Size = New System.Drawing.Size(287, 20)
        Me.txtDiretorioSalvarUniagro.TabIndex = 230
        '
        'btnSelecionarDiretorioUniagro
        '
        Me.btnSelecionarDiretorioUniagro.BackColor = System.Drawing.Color.FromArgb(CType(CType(2, Byte), Integer), CType(CType(173, Byte), Integer), CType(CType(238, Byte), Integer))
        Me.btnSelecionarDiretorioUniagro.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnSelecionarDiretorioUniagro.Location = New System.Drawing.Point(412, 54)
        Me.btnSelecionarDiretorioUniagro.Name = "btnSelecionarDiretorioUniagro"
        Me.btnSelecionarDiretorioUniagro.Size = New System.Drawing.Size(80, 23)
        Me.btnSelecionarDiretorioUniagro.TabIndex = 231
        Me.btnSelecionarDiretorioUniagro.Text = "Selecionar"
        Me.btnSelecionarDiretorioUniagro.UseVisualStyleBackColor = False
        '
        'lblDiretorioSalvarAccera
        '
        Me.lblDiretorioSalvarAccera.AutoSize = True
        Me.lblDiretorioSalvarAccera.Location = New System.Drawing.Point(-2, 59)
        Me.lblDiretorioSalvarAccera.Name = "lblDiretorioSalvarAccera"
        Me.lblDiretorioSalvarAccera.Size = New System.Drawing.Size(82, 13)
        Me.lblDiretorioSalvarAccera.TabIndex = 236
        Me.lblDiretorioSalvarAccera.Text = "Diretório Salvar:"
        '
        'lblToolTipCodigoEmpresas
        '
        Me.lblToolTipCodigoEmpresas.AutoSize = True
        Me.lblToolTipCodigoEmpresas.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblToolTipCodigoEmpresas.Location = New System.Drawing.Point(231, 85)
        Me.lblToolTipCodigoEmpresas.Name = "lblToolTipCodigoEmpresas"
        Me.lblToolTipCodigoEmpresas.Size = New System.Drawing.Size(15, 15)
        Me.lblToolTipCodigoEmpresas.TabIndex = 243
        Me.lblToolTipCodigoEmpresas.Text = "?"
        '
        'lblToolTipCodigoFornecedores
        '
        Me.lblToolTipCodigoFornecedores.AutoSize = True
        Me.lblToolTipCodigoFornecedores.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblToolTipCodigoFornecedores.Location = New System.Drawing.Point(231, 109)
        Me.lblToolTipCodigoFornecedores.Name = "lblToolTipCodigoFornecedores"
        Me.lblToolTipCodigoFornecedores.Size = New System.Drawing.Size(15, 15)
        Me.lblToolTipCodigoFornecedores.TabIndex = 244
        Me.lblToolTipCodigoFornecedores.Text = "?"
        '
        'ucConfiguracoesUniagro
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.lblToolTipCodigoFornecedores)
        Me.Controls.Add(Me.lblToolTipCodigoEmpresas)
        Me.Controls.Add(Me.txtUrlSistemaUniagro)
        Me.Controls.Add(Me.Label41)
        Me.Controls.Add(Me.txtTokenApiUniagro)
        Me.Controls.Add(Me.Label42)
        Me.Controls.Add(Me.txtHorarioSalvarUniagro)
        Me.Controls.Add(Me.lblHorarioSalvarAccera)
        Me.Controls.Add(Me.lblCodFornecedoresAccera)
        Me.Controls.Add(Me.txtCodFornecedoresUniagro)
        Me.Controls.Add(Me.txtCodEmpresasUniagro)
        Me.Controls.Add(Me.lblCodEmpresasAccera)
        Me.Controls.Add(Me.txtDiretorioSalvarUniagro)
        Me.Controls.Add(Me.btnSelecionarDiretorioUniagro)
        Me.Controls.Add(Me.lblDiretorioSalvarAccera)
        Me.Name = "ucConfiguracoesUniagro"
        Me.Size = New System.Drawing.Size(509, 134)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents txtUrlSistemaUniagro As TextBox
    Friend WithEvents Label41 As Label
    Friend WithEvents txtTokenApiUniagro As TextBox
    Friend WithEvents Label42 As Label
    Friend WithEvents txtHorarioSalvarUniagro As TextBox
    Friend WithEvents lblHorarioSalvarAccera As Label
    Friend WithEvents lblCodFornecedoresAccera As Label
    Friend WithEvents txtCodFornecedoresUniagro As TextBox
    Friend WithEvents txtCodEmpresasUniagro As TextBox
    Friend WithEvents lblCodEmpresasAccera As Label
    Friend WithEvents txtDiretorioSalvarUniagro As TextBox
    Friend WithEvents btnSelecionarDiretorioUniagro As Button
    Friend WithEvents lblDiretorioSalvarAccera As Label
    Friend WithEvents lblToolTipCodigoEmpresas As Label
    Friend WithEvents lblToolTipCodigoFornecedores As Label
End Class
