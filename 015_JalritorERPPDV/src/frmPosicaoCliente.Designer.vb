<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class frmPosicaoCliente
    Inherits System.Windows.Forms.Form

    'Descartar substituições de formulário para limpar a lista de componentes.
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

    'Exigido pelo Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'OBSERVAÇÃO: o procedimento a seguir é exigido pelo Windows Form Designer
    'Pode ser modificado usando o Windows Form Designer.  
    'Não o modifique usando o editor de códigos.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim DataGridViewCellStyle5 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle6 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle7 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.lnkConsultaFinanceiro = New System.Windows.Forms.LinkLabel()
        Me.lnkFichaCompras = New System.Windows.Forms.LinkLabel()
        Me.lnkCadastroCliente = New System.Windows.Forms.LinkLabel()
        Me.pnlFormasPagamentos = New System.Windows.Forms.Panel()
        Me.dgwPosicaoCliente = New System.Windows.Forms.DataGridView()
        Me.tlpAjudaValores = New System.Windows.Forms.ToolTip(Me.components)
        Me.pnlFormasPagamentos.SuspendLayout()
        CType(Me.dgwPosicaoCliente, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'lnkConsultaFinanceiro
        '
        Me.lnkConsultaFinanceiro.AutoSize = True
        Me.lnkConsultaFinanceiro.Location = New System.Drawing.Point(25, 18)
        Me.lnkConsultaFinanceiro.Name = "lnkConsultaFinanceiro"
        Me.lnkConsultaFinanceiro.Size = New System.Drawing.Size(100, 13)
        Me.lnkConsultaFinanceiro.TabIndex = 11
        Me.lnkConsultaFinanceiro.TabStop = True
        Me.lnkConsultaFinanceiro.Text = "Consulta Financeiro"
        '
        'lnkFichaCompras
        '
        Me.lnkFichaCompras.AutoSize = True
        Me.lnkFichaCompras.Location = New System.Drawing.Point(175, 18)
        Me.lnkFichaCompras.Name = "lnkFichaCompras"
        Me.lnkFichaCompras.Size = New System.Drawing.Size(92, 13)
        Me.lnkFichaCompras.TabIndex = 12
        Me.lnkFichaCompras.TabStop = True
        Me.lnkFichaCompras.Text = "Ficha de Compras"
        '
        'lnkCadastroCliente
        '
        Me.lnkCadastroCliente.AutoSize = True
        Me.lnkCadastroCliente.Location = New System.Drawing.Point(325, 18)
        Me.lnkCadastroCliente.Name = "lnkCadastroCliente"
        Me.lnkCadastroCliente.Size = New System.Drawing.Size(99, 13)
        Me.lnkCadastroCliente.TabIndex = 13
        Me.lnkCadastroCliente.TabStop = True
        Me.lnkCadastroCliente.Text = "Cadastro do Cliente"
        '
        'pnlFormasPagamentos
        '
        Me.pnlFormasPagamentos.Controls.Add(Me.dgwPosicaoCliente)
        Me.pnlFormasPagamentos.Location = New System.Drawing.Point(12, 55)
        Me.pnlFormasPagamentos.Name = "pnlFormasPagamentos"
        Me.pnlFormasPagamentos.Size = New System.Drawing.Size(474, 413)
        Me.pnlFormasPagamentos.TabIndex = 82
        '
        'dgwPosicaoCliente
        '
        Me.dgwPosicaoCliente.BackgroundColor = System.Drawing.SystemColors.ButtonFace
        Me.dgwPosicaoCliente.ColumnHeadersBorderStyle = System.Windows.Forms.DataGridViewHeaderBorderStyle.None
        DataGridViewCellStyle5.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle5.BackColor = System.Drawing.Color.SteelBlue
        DataGridViewCellStyle5.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle5.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle5.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle5.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle5.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.dgwPosicaoCliente.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle5
        Me.dgwPosicaoCliente.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgwPosicaoCliente.GridColor = System.Drawing.Color.White
        Me.dgwPosicaoCliente.Location = New System.Drawing.Point(0, 5)
        Me.dgwPosicaoCliente.MultiSelect = False
        Me.dgwPosicaoCliente.Name = "dgwPosicaoCliente"
        DataGridViewCellStyle6.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle6.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle6.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle6.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle6.SelectionBackColor = System.Drawing.Color.LawnGreen
        DataGridViewCellStyle6.SelectionForeColor = System.Drawing.Color.Black
        DataGridViewCellStyle6.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.dgwPosicaoCliente.RowHeadersDefaultCellStyle = DataGridViewCellStyle6
        Me.dgwPosicaoCliente.RowHeadersVisible = False
        DataGridViewCellStyle7.BackColor = System.Drawing.Color.White
        DataGridViewCellStyle7.ForeColor = System.Drawing.Color.Black
        DataGridViewCellStyle7.SelectionBackColor = System.Drawing.Color.Silver
        DataGridViewCellStyle7.SelectionForeColor = System.Drawing.Color.Black
        Me.dgwPosicaoCliente.RowsDefaultCellStyle = DataGridViewCellStyle7
        Me.dgwPosicaoCliente.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dgwPosicaoCliente.Size = New System.Drawing.Size(471, 405)
        Me.dgwPosicaoCliente.TabIndex = 66
        '
        'frmPosicaoCliente
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(492, 511)
        Me.Controls.Add(Me.pnlFormasPagamentos)
        Me.Controls.Add(Me.lnkCadastroCliente)
        Me.Controls.Add(Me.lnkFichaCompras)
        Me.Controls.Add(Me.lnkConsultaFinanceiro)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.KeyPreview = True
        Me.Name = "frmPosicaoCliente"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Posição Cliente"
        Me.pnlFormasPagamentos.ResumeLayout(False)
        CType(Me.dgwPosicaoCliente, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lnkConsultaFinanceiro As LinkLabel
    Friend WithEvents lnkFichaCompras As LinkLabel
    Friend WithEvents lnkCadastroCliente As LinkLabel
    Friend WithEvents pnlFormasPagamentos As Panel
    Friend WithEvents dgwPosicaoCliente As DataGridView
    Friend WithEvents tlpAjudaValores As ToolTip
End Class
