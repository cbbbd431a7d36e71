<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ucConfiguracoesECommerces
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
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.txtIntervaloMinutos = New System.Windows.Forms.TextBox()
        Me.Label43 = New System.Windows.Forms.Label()
        Me.txtUrlSistemaECommerces = New System.Windows.Forms.TextBox()
        Me.Label41 = New System.Windows.Forms.Label()
        Me.txtTokenApiECommerces = New System.Windows.Forms.TextBox()
        Me.Label42 = New System.Windows.Forms.Label()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.lblToolDiasSincronizacao = New System.Windows.Forms.Label()
        Me.lblToolTipStatusPedidosIntegrar = New System.Windows.Forms.Label()
        Me.lblDiassincPedidos = New System.Windows.Forms.Label()
        Me.txtDiasSincronizacaoPedidos = New System.Windows.Forms.TextBox()
        Me.Label40 = New System.Windows.Forms.Label()
        Me.btnAddECommerce = New System.Windows.Forms.Button()
        Me.cmbIntegrarProduto = New System.Windows.Forms.ComboBox()
        Me.Label47 = New System.Windows.Forms.Label()
        Me.cmbIntegrarPedido = New System.Windows.Forms.ComboBox()
        Me.Label46 = New System.Windows.Forms.Label()
        Me.txtStatusPedidoIntegrar = New System.Windows.Forms.TextBox()
        Me.txtCodECommerce = New System.Windows.Forms.TextBox()
        Me.Label44 = New System.Windows.Forms.Label()
        Me.dgwECommerces = New System.Windows.Forms.DataGridView()
        Me.GroupBox1.SuspendLayout()
        CType(Me.dgwECommerces, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'txtIntervaloMinutos
        '
        Me.txtIntervaloMinutos.Location = New System.Drawing.Point(121, 58)
        Me.txtIntervaloMinutos.Name = "txtIntervaloMinutos"
        Me.txtIntervaloMinutos.Size = New System.Drawing.Size(101, 20)
        Me.txtIntervaloMinutos.TabIndex = 226
        '
        'Label43
        '
        Me.Label43.AutoSize = True
        Me.Label43.Location = New System.Drawing.Point(6, 61)
        Me.Label43.Name = "Label43"
        Me.Label43.Size = New System.Drawing.Size(108, 13)
        Me.Label43.TabIndex = 225
        Me.Label43.Text = "Intervalo em Minutos:"
        '
        'txtUrlSistemaECommerces
        '
        Me.txtUrlSistemaECommerces.Location = New System.Drawing.Point(121, 5)
        Me.txtUrlSistemaECommerces.Name = "txtUrlSistemaECommerces"
        Me.txtUrlSistemaECommerces.Size = New System.Drawing.Size(546, 20)
        Me.txtUrlSistemaECommerces.TabIndex = 224
        '
        'Label41
        '
        Me.Label41.AutoSize = True
        Me.Label41.Location = New System.Drawing.Point(6, 7)
        Me.Label41.Name = "Label41"
        Me.Label41.Size = New System.Drawing.Size(63, 13)
        Me.Label41.TabIndex = 223
        Me.Label41.Text = "Url Sistema:"
        '
        'txtTokenApiECommerces
        '
        Me.txtTokenApiECommerces.Location = New System.Drawing.Point(121, 31)
        Me.txtTokenApiECommerces.Name = "txtTokenApiECommerces"
        Me.txtTokenApiECommerces.Size = New System.Drawing.Size(546, 20)
        Me.txtTokenApiECommerces.TabIndex = 222
        '
        'Label42
        '
        Me.Label42.AutoSize = True
        Me.Label42.Location = New System.Drawing.Point(6, 33)
        Me.Label42.Name = "Label42"
        Me.Label42.Size = New System.Drawing.Size(59, 13)
        Me.Label42.TabIndex = 221
        Me.Label42.Text = "Token Api:"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.lblToolDiasSincronizacao)
        Me.GroupBox1.Controls.Add(Me.lblToolTipStatusPedidosIntegrar)
        Me.GroupBox1.Controls.Add(Me.lblDiassincPedidos)
        Me.GroupBox1.Controls.Add(Me.txtDiasSincronizacaoPedidos)
        Me.GroupBox1.Controls.Add(Me.Label40)
        Me.GroupBox1.Controls.Add(Me.btnAddECommerce)
        Me.GroupBox1.Controls.Add(Me.cmbIntegrarProduto)
        Me.GroupBox1.Controls.Add(Me.Label47)
        Me.GroupBox1.Controls.Add(Me.cmbIntegrarPedido)
        Me.GroupBox1.Controls.Add(Me.Label46)
        Me.GroupBox1.Controls.Add(Me.txtStatusPedidoIntegrar)
        Me.GroupBox1.Controls.Add(Me.txtCodECommerce)
        Me.GroupBox1.Controls.Add(Me.Label44)
        Me.GroupBox1.Controls.Add(Me.dgwECommerces)
        Me.GroupBox1.Location = New System.Drawing.Point(10, 84)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(657, 197)
        Me.GroupBox1.TabIndex = 227
        Me.GroupBox1.TabStop = False
        '
        'lblToolDiasSincronizacao
        '
        Me.lblToolDiasSincronizacao.AutoSize = True
        Me.lblToolDiasSincronizacao.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblToolDiasSincronizacao.Location = New System.Drawing.Point(461, 38)
        Me.lblToolDiasSincronizacao.Name = "lblToolDiasSincronizacao"
        Me.lblToolDiasSincronizacao.Size = New System.Drawing.Size(15, 15)
        Me.lblToolDiasSincronizacao.TabIndex = 239
        Me.lblToolDiasSincronizacao.Text = "?"
        '
        'lblToolTipStatusPedidosIntegrar
        '
        Me.lblToolTipStatusPedidosIntegrar.AutoSize = True
        Me.lblToolTipStatusPedidosIntegrar.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblToolTipStatusPedidosIntegrar.Location = New System.Drawing.Point(236, 36)
        Me.lblToolTipStatusPedidosIntegrar.Name = "lblToolTipStatusPedidosIntegrar"
        Me.lblToolTipStatusPedidosIntegrar.Size = New System.Drawing.Size(15, 15)
        Me.lblToolTipStatusPedidosIntegrar.TabIndex = 238
        Me.lblToolTipStatusPedidosIntegrar.Text = "?"
        '
        'lblDiassincPedidos
        '
        Me.lblDiassincPedidos.AutoSize = True
        Me.lblDiassincPedidos.Location = New System.Drawing.Point(353, 16)
        Me.lblDiassincPedidos.Name = "lblDiassincPedidos"
        Me.lblDiassincPedidos.Size = New System.Drawing.Size(123, 13)
        Me.lblDiassincPedidos.TabIndex = 228
        Me.lblDiassincPedidos.Text = "Dias para Sinc. Pedidos:"
        '
        'txtDiasSincronizacaoPedidos
        '
        Me.txtDiasSincronizacaoPedidos.Location = New System.Drawing.Point(356, 35)
        Me.txtDiasSincronizacaoPedidos.Name = "txtDiasSincronizacaoPedidos"
        Me.txtDiasSincronizacaoPedidos.Size = New System.Drawing.Size(102, 20)
        Me.txtDiasSincronizacaoPedidos.TabIndex = 229
        '
        'Label40
        '
        Me.Label40.AutoSize = True
        Me.Label40.Location = New System.Drawing.Point(4, 16)
        Me.Label40.Name = "Label40"
        Me.Label40.Size = New System.Drawing.Size(95, 13)
        Me.Label40.TabIndex = 230
        Me.Label40.Text = "Cod. E-Commerce:"
        '
        'btnAddECommerce
        '
        Me.btnAddECommerce.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.btnAddECommerce.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnAddECommerce.Location = New System.Drawing.Point(585, 36)
        Me.btnAddECommerce.Name = "btnAddECommerce"
        Me.btnAddECommerce.Size = New System.Drawing.Size(42, 21)
        Me.btnAddECommerce.TabIndex = 229
        Me.btnAddECommerce.Text = "Add"
        Me.btnAddECommerce.UseVisualStyleBackColor = False
        '
        'cmbIntegrarProduto
        '
        Me.cmbIntegrarProduto.FormattingEnabled = True
        Me.cmbIntegrarProduto.Location = New System.Drawing.Point(491, 36)
        Me.cmbIntegrarProduto.Name = "cmbIntegrarProduto"
        Me.cmbIntegrarProduto.Size = New System.Drawing.Size(88, 21)
        Me.cmbIntegrarProduto.TabIndex = 237
        '
        'Label47
        '
        Me.Label47.AutoSize = True
        Me.Label47.Location = New System.Drawing.Point(488, 16)
        Me.Label47.Name = "Label47"
        Me.Label47.Size = New System.Drawing.Size(91, 13)
        Me.Label47.TabIndex = 236
        Me.Label47.Text = "Integrar Produtos:"
        '
        'cmbIntegrarPedido
        '
        Me.cmbIntegrarPedido.FormattingEnabled = True
        Me.cmbIntegrarPedido.Location = New System.Drawing.Point(257, 34)
        Me.cmbIntegrarPedido.Name = "cmbIntegrarPedido"
        Me.cmbIntegrarPedido.Size = New System.Drawing.Size(84, 21)
        Me.cmbIntegrarPedido.TabIndex = 235
        '
        'Label46
        '
        Me.Label46.AutoSize = True
        Me.Label46.Location = New System.Drawing.Point(254, 16)
        Me.Label46.Name = "Label46"
        Me.Label46.Size = New System.Drawing.Size(87, 13)
        Me.Label46.TabIndex = 234
        Me.Label46.Text = "Integrar Pedidos:"
        '
        'txtStatusPedidoIntegrar
        '
        Me.txtStatusPedidoIntegrar.Location = New System.Drawing.Point(105, 34)
        Me.txtStatusPedidoIntegrar.Name = "txtStatusPedidoIntegrar"
        Me.txtStatusPedidoIntegrar.Size = New System.Drawing.Size(130, 20)
        Me.txtStatusPedidoIntegrar.TabIndex = 233
        '
        'txtCodECommerce
        '
        Me.txtCodECommerce.Location = New System.Drawing.Point(7, 34)
        Me.txtCodECommerce.Name = "txtCodECommerce"
        Me.txtCodECommerce.Size = New System.Drawing.Size(92, 20)
        Me.txtCodECommerce.TabIndex = 232
        '
        'Label44
        '
        Me.Label44.AutoSize = True
        Me.Label44.Location = New System.Drawing.Point(102, 16)
        Me.Label44.Name = "Label44"
        Me.Label44.Size = New System.Drawing.Size(149, 13)
        Me.Label44.TabIndex = 231
        Me.Label44.Text = "Status dos Pedidos a Integrar:"
        '
        'dgwECommerces
        '
        Me.dgwECommerces.BackgroundColor = System.Drawing.SystemColors.ButtonFace
        Me.dgwECommerces.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.dgwECommerces.ColumnHeadersBorderStyle = System.Windows.Forms.DataGridViewHeaderBorderStyle.None
        DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle1.BackColor = System.Drawing.Color.White
        DataGridViewCellStyle1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle1.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle1.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle1.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle1.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.dgwECommerces.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle1
        Me.dgwECommerces.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgwECommerces.GridColor = System.Drawing.Color.White
        Me.dgwECommerces.Location = New System.Drawing.Point(7, 60)
        Me.dgwECommerces.MultiSelect = False
        Me.dgwECommerces.Name = "dgwECommerces"
        DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle2.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle2.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle2.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle2.SelectionForeColor = System.Drawing.Color.Black
        DataGridViewCellStyle2.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.dgwECommerces.RowHeadersDefaultCellStyle = DataGridViewCellStyle2
        Me.dgwECommerces.RowHeadersVisible = False
        Me.dgwECommerces.RowHeadersWidth = 51
        DataGridViewCellStyle3.BackColor = System.Drawing.Color.White
        DataGridViewCellStyle3.ForeColor = System.Drawing.Color.Black
        DataGridViewCellStyle3.SelectionBackColor = System.Drawing.Color.Silver
        DataGridViewCellStyle3.SelectionForeColor = System.Drawing.Color.Black
        Me.dgwECommerces.RowsDefaultCellStyle = DataGridViewCellStyle3
        Me.dgwECommerces.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dgwECommerces.Size = New System.Drawing.Size(644, 131)
        Me.dgwECommerces.TabIndex = 219
        '
        'ucConfiguracoesECommerces
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.txtIntervaloMinutos)
        Me.Controls.Add(Me.Label43)
        Me.Controls.Add(Me.txtUrlSistemaECommerces)
        Me.Controls.Add(Me.Label41)
        Me.Controls.Add(Me.txtTokenApiECommerces)
        Me.Controls.Add(Me.Label42)
        Me.Controls.Add(Me.GroupBox1)
        Me.Margin = New System.Windows.Forms.Padding(2)
        Me.Name = "ucConfiguracoesECommerces"
        Me.Size = New System.Drawing.Size(676, 288)
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        CType(Me.dgwECommerces, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents txtIntervaloMinutos As System.Windows.Forms.TextBox
    Friend WithEvents Label43 As System.Windows.Forms.Label
    Friend WithEvents txtUrlSistemaECommerces As System.Windows.Forms.TextBox
    Friend WithEvents Label41 As System.Windows.Forms.Label
    Friend WithEvents txtTokenApiECommerces As System.Windows.Forms.TextBox
    Friend WithEvents Label42 As System.Windows.Forms.Label
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents lblToolTipStatusPedidosIntegrar As System.Windows.Forms.Label
    Friend WithEvents Label40 As System.Windows.Forms.Label
    Friend WithEvents btnAddECommerce As System.Windows.Forms.Button
    Friend WithEvents cmbIntegrarProduto As System.Windows.Forms.ComboBox
    Friend WithEvents Label47 As System.Windows.Forms.Label
    Friend WithEvents cmbIntegrarPedido As System.Windows.Forms.ComboBox
    Friend WithEvents Label46 As System.Windows.Forms.Label
    Friend WithEvents txtStatusPedidoIntegrar As System.Windows.Forms.TextBox
    Friend WithEvents txtCodECommerce As System.Windows.Forms.TextBox
    Friend WithEvents Label44 As System.Windows.Forms.Label
    Friend WithEvents dgwECommerces As System.Windows.Forms.DataGridView
    Friend WithEvents txtDiasSincronizacaoPedidos As System.Windows.Forms.TextBox
    Friend WithEvents lblDiassincPedidos As System.Windows.Forms.Label
    Friend WithEvents lblToolDiasSincronizacao As System.Windows.Forms.Label
End Class
