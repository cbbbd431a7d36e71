<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ucConfiguracoesNeogrid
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
        Me.txtHorarioSalvarNeoGrid = New System.Windows.Forms.TextBox()
        Me.lblHorarioSalvarNeoGrid = New System.Windows.Forms.Label()
        Me.lblCodFornecedorNeoGrid = New System.Windows.Forms.Label()
        Me.txtCodTabelaPrecoNeoGrid = New System.Windows.Forms.TextBox()
        Me.txtCodFornecedoresNeoGrid = New System.Windows.Forms.TextBox()
        Me.lblCodTabelaPrecoNeoGrid = New System.Windows.Forms.Label()
        Me.txtDiretorioSalvarNeoGrid = New System.Windows.Forms.TextBox()
        Me.txtCodEmpresasNeoGrid = New System.Windows.Forms.TextBox()
        Me.btnSelecionarDiretorioNeoGrid = New System.Windows.Forms.Button()
        Me.lblCodEmpresaNeoGrid = New System.Windows.Forms.Label()
        Me.lblDiretorioSalvarNeoGrid = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'txtHorarioSalvarNeoGrid
        '
        Me.txtHorarioSalvarNeoGrid.Location = New System.Drawing.Point(497, 78)
        Me.txtHorarioSalvarNeoGrid.Margin = New System.Windows.Forms.Padding(4)
        Me.txtHorarioSalvarNeoGrid.Name = "txtHorarioSalvarNeoGrid"
        Me.txtHorarioSalvarNeoGrid.Size = New System.Drawing.Size(99, 22)
        Me.txtHorarioSalvarNeoGrid.TabIndex = 192
        '
        'lblHorarioSalvarNeoGrid
        '
        Me.lblHorarioSalvarNeoGrid.AutoSize = True
        Me.lblHorarioSalvarNeoGrid.Location = New System.Drawing.Point(323, 81)
        Me.lblHorarioSalvarNeoGrid.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblHorarioSalvarNeoGrid.Name = "lblHorarioSalvarNeoGrid"
        Me.lblHorarioSalvarNeoGrid.Size = New System.Drawing.Size(103, 17)
        Me.lblHorarioSalvarNeoGrid.TabIndex = 189
        Me.lblHorarioSalvarNeoGrid.Text = "Horário Salvar:"
        '
        'lblCodFornecedorNeoGrid
        '
        Me.lblCodFornecedorNeoGrid.AutoSize = True
        Me.lblCodFornecedorNeoGrid.Location = New System.Drawing.Point(7, 82)
        Me.lblCodFornecedorNeoGrid.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblCodFornecedorNeoGrid.Name = "lblCodFornecedorNeoGrid"
        Me.lblCodFornecedorNeoGrid.Size = New System.Drawing.Size(153, 17)
        Me.lblCodFornecedorNeoGrid.TabIndex = 190
        Me.lblCodFornecedorNeoGrid.Text = "Código do Fornecedor:"
        '
        'txtCodTabelaPrecoNeoGrid
        '
        Me.txtCodTabelaPrecoNeoGrid.Location = New System.Drawing.Point(497, 45)
        Me.txtCodTabelaPrecoNeoGrid.Margin = New System.Windows.Forms.Padding(4)
        Me.txtCodTabelaPrecoNeoGrid.Name = "txtCodTabelaPrecoNeoGrid"
        Me.txtCodTabelaPrecoNeoGrid.Size = New System.Drawing.Size(99, 22)
        Me.txtCodTabelaPrecoNeoGrid.TabIndex = 183
        '
        'txtCodFornecedoresNeoGrid
        '
        Me.txtCodFornecedoresNeoGrid.Location = New System.Drawing.Point(168, 77)
        Me.txtCodFornecedoresNeoGrid.Margin = New System.Windows.Forms.Padding(4)
        Me.txtCodFornecedoresNeoGrid.Name = "txtCodFornecedoresNeoGrid"
        Me.txtCodFornecedoresNeoGrid.Size = New System.Drawing.Size(145, 22)
        Me.txtCodFornecedoresNeoGrid.TabIndex = 191
        '
        'lblCodTabelaPrecoNeoGrid
        '
        Me.lblCodTabelaPrecoNeoGrid.AutoSize = True
        Me.lblCodTabelaPrecoNeoGrid.Location = New System.Drawing.Point(323, 49)
        Me.lblCodTabelaPrecoNeoGrid.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblCodTabelaPrecoNeoGrid.Name = "lblCodTabelaPrecoNeoGrid"
        Me.lblCodTabelaPrecoNeoGrid.Size = New System.Drawing.Size(165, 17)
        Me.lblCodTabelaPrecoNeoGrid.TabIndex = 182
        Me.lblCodTabelaPrecoNeoGrid.Text = "Código Tabela de Preço:"
        '
        'txtDiretorioSalvarNeoGrid
        '
        Me.txtDiretorioSalvarNeoGrid.Location = New System.Drawing.Point(168, 13)
        Me.txtDiretorioSalvarNeoGrid.Margin = New System.Windows.Forms.Padding(4)
        Me.txtDiretorioSalvarNeoGrid.Name = "txtDiretorioSalvarNeoGrid"
        Me.txtDiretorioSalvarNeoGrid.Size = New System.Drawing.Size(381, 22)
        Me.txtDiretorioSalvarNeoGrid.TabIndex = 187
        '
        'txtCodEmpresasNeoGrid
        '
        Me.txtCodEmpresasNeoGrid.Location = New System.Drawing.Point(168, 45)
        Me.txtCodEmpresasNeoGrid.Margin = New System.Windows.Forms.Padding(4)
        Me.txtCodEmpresasNeoGrid.Name = "txtCodEmpresasNeoGrid"
        Me.txtCodEmpresasNeoGrid.Size = New System.Drawing.Size(145, 22)
        Me.txtCodEmpresasNeoGrid.TabIndex = 185
        '
        'btnSelecionarDiretorioNeoGrid
        '
        Me.btnSelecionarDiretorioNeoGrid.BackColor = System.Drawing.Color.FromArgb(CType(CType(2, Byte), Integer), CType(CType(173, Byte), Integer), CType(CType(238, Byte), Integer))
        Me.btnSelecionarDiretorioNeoGrid.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnSelecionarDiretorioNeoGrid.Location = New System.Drawing.Point(559, 11)
        Me.btnSelecionarDiretorioNeoGrid.Margin = New System.Windows.Forms.Padding(4)
        Me.btnSelecionarDiretorioNeoGrid.Name = "btnSelecionarDiretorioNeoGrid"
        Me.btnSelecionarDiretorioNeoGrid.Size = New System.Drawing.Size(107, 28)
        Me.btnSelecionarDiretorioNeoGrid.TabIndex = 188
        Me.btnSelecionarDiretorioNeoGrid.Text = "Selecionar"
        Me.btnSelecionarDiretorioNeoGrid.UseVisualStyleBackColor = False
        '
        'lblCodEmpresaNeoGrid
        '
        Me.lblCodEmpresaNeoGrid.AutoSize = True
        Me.lblCodEmpresaNeoGrid.Location = New System.Drawing.Point(7, 51)
        Me.lblCodEmpresaNeoGrid.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblCodEmpresaNeoGrid.Name = "lblCodEmpresaNeoGrid"
        Me.lblCodEmpresaNeoGrid.Size = New System.Drawing.Size(136, 17)
        Me.lblCodEmpresaNeoGrid.TabIndex = 184
        Me.lblCodEmpresaNeoGrid.Text = "Código da Empresa:"
        '
        'lblDiretorioSalvarNeoGrid
        '
        Me.lblDiretorioSalvarNeoGrid.AutoSize = True
        Me.lblDiretorioSalvarNeoGrid.Location = New System.Drawing.Point(7, 17)
        Me.lblDiretorioSalvarNeoGrid.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblDiretorioSalvarNeoGrid.Name = "lblDiretorioSalvarNeoGrid"
        Me.lblDiretorioSalvarNeoGrid.Size = New System.Drawing.Size(110, 17)
        Me.lblDiretorioSalvarNeoGrid.TabIndex = 186
        Me.lblDiretorioSalvarNeoGrid.Text = "Diretório Salvar:"
        '
        'ucConfiguracoesNeogrid
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.txtHorarioSalvarNeoGrid)
        Me.Controls.Add(Me.lblHorarioSalvarNeoGrid)
        Me.Controls.Add(Me.lblCodFornecedorNeoGrid)
        Me.Controls.Add(Me.txtCodTabelaPrecoNeoGrid)
        Me.Controls.Add(Me.txtCodFornecedoresNeoGrid)
        Me.Controls.Add(Me.lblCodTabelaPrecoNeoGrid)
        Me.Controls.Add(Me.txtDiretorioSalvarNeoGrid)
        Me.Controls.Add(Me.txtCodEmpresasNeoGrid)
        Me.Controls.Add(Me.btnSelecionarDiretorioNeoGrid)
        Me.Controls.Add(Me.lblCodEmpresaNeoGrid)
        Me.Controls.Add(Me.lblDiretorioSalvarNeoGrid)
        Me.Name = "ucConfiguracoesNeogrid"
        Me.Size = New System.Drawing.Size(683, 113)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents txtHorarioSalvarNeoGrid As TextBox
    Friend WithEvents lblHorarioSalvarNeoGrid As Label
    Friend WithEvents lblCodFornecedorNeoGrid As Label
    Friend WithEvents txtCodTabelaPrecoNeoGrid As TextBox
    Friend WithEvents txtCodFornecedoresNeoGrid As TextBox
    Friend WithEvents lblCodTabelaPrecoNeoGrid As Label
    Friend WithEvents txtDiretorioSalvarNeoGrid As TextBox
    Friend WithEvents txtCodEmpresasNeoGrid As TextBox
    Friend WithEvents btnSelecionarDiretorioNeoGrid As Button
    Friend WithEvents lblCodEmpresaNeoGrid As Label
    Friend WithEvents lblDiretorioSalvarNeoGrid As Label
End Class
