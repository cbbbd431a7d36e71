<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class ucConfiguracoesCampari
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()>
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
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.txtSiglaFornecedorCampari = New System.Windows.Forms.TextBox()
        Me.Label21 = New System.Windows.Forms.Label()
        Me.txtHorarioSalvarCampari = New System.Windows.Forms.TextBox()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.Label19 = New System.Windows.Forms.Label()
        Me.txtCodFornecedoresCampari = New System.Windows.Forms.TextBox()
        Me.txtCodEmpresasCampari = New System.Windows.Forms.TextBox()
        Me.Label20 = New System.Windows.Forms.Label()
        Me.txtDiretorioSalvarCampari = New System.Windows.Forms.TextBox()
        Me.btnSelecionarDiretorioCampari = New System.Windows.Forms.Button()
        Me.Label22 = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'txtSiglaFornecedorCampari
        '
        Me.txtSiglaFornecedorCampari.Location = New System.Drawing.Point(467, 38)
        Me.txtSiglaFornecedorCampari.Margin = New System.Windows.Forms.Padding(4)
        Me.txtSiglaFornecedorCampari.Name = "txtSiglaFornecedorCampari"
        Me.txtSiglaFornecedorCampari.Size = New System.Drawing.Size(99, 22)
        Me.txtSiglaFornecedorCampari.TabIndex = 200
        '
        'Label21
        '
        Me.Label21.AutoSize = True
        Me.Label21.Location = New System.Drawing.Point(319, 42)
        Me.Label21.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label21.Name = "Label21"
        Me.Label21.Size = New System.Drawing.Size(140, 17)
        Me.Label21.TabIndex = 199
        Me.Label21.Text = "Sigla do Fornecedor:"
        '
        'txtHorarioSalvarCampari
        '
        Me.txtHorarioSalvarCampari.Location = New System.Drawing.Point(467, 70)
        Me.txtHorarioSalvarCampari.Margin = New System.Windows.Forms.Padding(4)
        Me.txtHorarioSalvarCampari.Name = "txtHorarioSalvarCampari"
        Me.txtHorarioSalvarCampari.Size = New System.Drawing.Size(99, 22)
        Me.txtHorarioSalvarCampari.TabIndex = 209
        '
        'Label18
        '
        Me.Label18.AutoSize = True
        Me.Label18.Location = New System.Drawing.Point(317, 73)
        Me.Label18.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(103, 17)
        Me.Label18.TabIndex = 208
        Me.Label18.Text = "Horário Salvar:"
        '
        'Label19
        '
        Me.Label19.AutoSize = True
        Me.Label19.Location = New System.Drawing.Point(2, 73)
        Me.Label19.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(153, 17)
        Me.Label19.TabIndex = 206
        Me.Label19.Text = "Código do Fornecedor:"
        '
        'txtCodFornecedoresCampari
        '
        Me.txtCodFornecedoresCampari.Location = New System.Drawing.Point(163, 68)
        Me.txtCodFornecedoresCampari.Margin = New System.Windows.Forms.Padding(4)
        Me.txtCodFornecedoresCampari.Name = "txtCodFornecedoresCampari"
        Me.txtCodFornecedoresCampari.Size = New System.Drawing.Size(145, 22)
        Me.txtCodFornecedoresCampari.TabIndex = 207
        '
        'txtCodEmpresasCampari
        '
        Me.txtCodEmpresasCampari.Location = New System.Drawing.Point(162, 36)
        Me.txtCodEmpresasCampari.Margin = New System.Windows.Forms.Padding(4)
        Me.txtCodEmpresasCampari.Name = "txtCodEmpresasCampari"
        Me.txtCodEmpresasCampari.Size = New System.Drawing.Size(145, 22)
        Me.txtCodEmpresasCampari.TabIndex = 205
        '
        'Label20
        '
        Me.Label20.AutoSize = True
        Me.Label20.Location = New System.Drawing.Point(1, 42)
        Me.Label20.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label20.Name = "Label20"
        Me.Label20.Size = New System.Drawing.Size(136, 17)
        Me.Label20.TabIndex = 204
        Me.Label20.Text = "Código da Empresa:"
        '
        'txtDiretorioSalvarCampari
        '
        Me.txtDiretorioSalvarCampari.Location = New System.Drawing.Point(162, 4)
        Me.txtDiretorioSalvarCampari.Margin = New System.Windows.Forms.Padding(4)
        Me.txtDiretorioSalvarCampari.Name = "txtDiretorioSalvarCampari"
        Me.txtDiretorioSalvarCampari.Size = New System.Drawing.Size(381, 22)
        Me.txtDiretorioSalvarCampari.TabIndex = 202
        '
        'btnSelecionarDiretorioCampari
        '
        Me.btnSelecionarDiretorioCampari.BackColor = System.Drawing.Color.FromArgb(CType(CType(2, Byte), Integer), CType(CType(173, Byte), Integer), CType(CType(238, Byte), Integer))
        Me.btnSelecionarDiretorioCampari.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnSelecionarDiretorioCampari.Location = New System.Drawing.Point(553, 1)
        Me.btnSelecionarDiretorioCampari.Margin = New System.Windows.Forms.Padding(4)
        Me.btnSelecionarDiretorioCampari.Name = "btnSelecionarDiretorioCampari"
        Me.btnSelecionarDiretorioCampari.Size = New System.Drawing.Size(107, 28)
        Me.btnSelecionarDiretorioCampari.TabIndex = 203
        Me.btnSelecionarDiretorioCampari.Text = "Selecionar"
        Me.btnSelecionarDiretorioCampari.UseVisualStyleBackColor = False
        '
        'Label22
        '
        Me.Label22.AutoSize = True
        Me.Label22.Location = New System.Drawing.Point(1, 7)
        Me.Label22.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label22.Name = "Label22"
        Me.Label22.Size = New System.Drawing.Size(110, 17)
        Me.Label22.TabIndex = 201
        Me.Label22.Text = "Diretório Salvar:"
        '
        'ucConfiguracoesCampari
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.txtSiglaFornecedorCampari)
        Me.Controls.Add(Me.Label21)
        Me.Controls.Add(Me.txtHorarioSalvarCampari)
        Me.Controls.Add(Me.Label18)
        Me.Controls.Add(Me.Label19)
        Me.Controls.Add(Me.txtCodFornecedoresCampari)
        Me.Controls.Add(Me.txtCodEmpresasCampari)
        Me.Controls.Add(Me.Label20)
        Me.Controls.Add(Me.txtDiretorioSalvarCampari)
        Me.Controls.Add(Me.btnSelecionarDiretorioCampari)
        Me.Controls.Add(Me.Label22)
        Me.Name = "ucConfiguracoesCampari"
        Me.Size = New System.Drawing.Size(665, 99)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents txtSiglaFornecedorCampari As TextBox
    Friend WithEvents Label21 As Label
    Friend WithEvents txtHorarioSalvarCampari As TextBox
    Friend WithEvents Label18 As Label
    Friend WithEvents Label19 As Label
    Friend WithEvents txtCodFornecedoresCampari As TextBox
    Friend WithEvents txtCodEmpresasCampari As TextBox
    Friend WithEvents Label20 As Label
    Friend WithEvents txtDiretorioSalvarCampari As TextBox
    Friend WithEvents btnSelecionarDiretorioCampari As Button
    Friend WithEvents Label22 As Label
End Class
