<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmPrincipal
    Inherits System.Windows.Forms.Form

    'Descartar substituições de formulário para limpar a lista de componentes.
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

    'Exigido pelo Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'OBSERVAÇÃO: o procedimento a seguir é exigido pelo Windows Form Designer
    'Pode ser modificado usando o Windows Form Designer.  
    'Não o modifique usando o editor de códigos.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmPrincipal))
        Me.dgwVendas = New System.Windows.Forms.DataGridView()
        Me.btnStatus = New System.Windows.Forms.Button()
        Me.lblTotalVenas = New System.Windows.Forms.Label()
        Me.tmrExecucao = New System.Windows.Forms.Timer(Me.components)
        Me.tmrExibicao = New System.Windows.Forms.Timer(Me.components)
        Me.tmrAjaxLoader = New System.Windows.Forms.Timer(Me.components)
        Me.picConfiguracao = New System.Windows.Forms.PictureBox()
        Me.picAjaxLoader = New System.Windows.Forms.PictureBox()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.btnSincronizarVendasComErro = New System.Windows.Forms.Button()
        CType(Me.dgwVendas, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picConfiguracao, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picAjaxLoader, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'dgwVendas
        '
        Me.dgwVendas.AllowUserToAddRows = False
        Me.dgwVendas.BackgroundColor = System.Drawing.Color.White
        Me.dgwVendas.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgwVendas.Location = New System.Drawing.Point(7, 49)
        Me.dgwVendas.Margin = New System.Windows.Forms.Padding(4)
        Me.dgwVendas.Name = "dgwVendas"
        Me.dgwVendas.ReadOnly = True
        Me.dgwVendas.RowHeadersWidth = 51
        Me.dgwVendas.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.dgwVendas.Size = New System.Drawing.Size(1371, 468)
        Me.dgwVendas.TabIndex = 1
        '
        'btnStatus
        '
        Me.btnStatus.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnStatus.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnStatus.ForeColor = System.Drawing.Color.Green
        Me.btnStatus.Location = New System.Drawing.Point(996, 5)
        Me.btnStatus.Margin = New System.Windows.Forms.Padding(4)
        Me.btnStatus.Name = "btnStatus"
        Me.btnStatus.Size = New System.Drawing.Size(109, 41)
        Me.btnStatus.TabIndex = 4
        Me.btnStatus.Text = "Start"
        Me.btnStatus.UseVisualStyleBackColor = True
        '
        'lblTotalVenas
        '
        Me.lblTotalVenas.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTotalVenas.Location = New System.Drawing.Point(927, 522)
        Me.lblTotalVenas.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblTotalVenas.Name = "lblTotalVenas"
        Me.lblTotalVenas.Size = New System.Drawing.Size(443, 25)
        Me.lblTotalVenas.TabIndex = 5
        Me.lblTotalVenas.Text = "Vendas Pendentes"
        Me.lblTotalVenas.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'tmrExecucao
        '
        '
        'tmrExibicao
        '
        '
        'tmrAjaxLoader
        '
        '
        'picConfiguracao
        '
        Me.picConfiguracao.BackColor = System.Drawing.SystemColors.Control
        Me.picConfiguracao.Cursor = System.Windows.Forms.Cursors.Hand
        Me.picConfiguracao.Location = New System.Drawing.Point(1304, 2)
        Me.picConfiguracao.Margin = New System.Windows.Forms.Padding(4)
        Me.picConfiguracao.Name = "picConfiguracao"
        Me.picConfiguracao.Size = New System.Drawing.Size(56, 44)
        Me.picConfiguracao.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.picConfiguracao.TabIndex = 9
        Me.picConfiguracao.TabStop = False
        '
        'picAjaxLoader
        '
        Me.picAjaxLoader.BackColor = System.Drawing.SystemColors.Control
        Me.picAjaxLoader.Location = New System.Drawing.Point(932, 2)
        Me.picAjaxLoader.Margin = New System.Windows.Forms.Padding(4)
        Me.picAjaxLoader.Name = "picAjaxLoader"
        Me.picAjaxLoader.Size = New System.Drawing.Size(56, 44)
        Me.picAjaxLoader.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.picAjaxLoader.TabIndex = 8
        Me.picAjaxLoader.TabStop = False
        '
        'PictureBox1
        '
        Me.PictureBox1.Image = My.Resources.Resources.LogoEvvavex
        Me.PictureBox1.Location = New System.Drawing.Point(7, 522)
        Me.PictureBox1.Margin = New System.Windows.Forms.Padding(4)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(100, 25)
        Me.PictureBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.PictureBox1.TabIndex = 6
        Me.PictureBox1.TabStop = False
        '
        'btnSincronizarVendasComErro
        '
        Me.btnSincronizarVendasComErro.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnSincronizarVendasComErro.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnSincronizarVendasComErro.Location = New System.Drawing.Point(1113, 5)
        Me.btnSincronizarVendasComErro.Margin = New System.Windows.Forms.Padding(4)
        Me.btnSincronizarVendasComErro.Name = "btnSincronizarVendasComErro"
        Me.btnSincronizarVendasComErro.Size = New System.Drawing.Size(183, 41)
        Me.btnSincronizarVendasComErro.TabIndex = 10
        Me.btnSincronizarVendasComErro.Text = "Forçar Sinc."
        Me.btnSincronizarVendasComErro.UseVisualStyleBackColor = True
        '
        'frmPrincipal
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.ClientSize = New System.Drawing.Size(1368, 549)
        Me.Controls.Add(Me.btnSincronizarVendasComErro)
        Me.Controls.Add(Me.picConfiguracao)
        Me.Controls.Add(Me.picAjaxLoader)
        Me.Controls.Add(Me.PictureBox1)
        Me.Controls.Add(Me.lblTotalVenas)
        Me.Controls.Add(Me.btnStatus)
        Me.Controls.Add(Me.dgwVendas)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Margin = New System.Windows.Forms.Padding(4)
        Me.MaximizeBox = False
        Me.Name = "frmPrincipal"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Sinc - PDV"
        CType(Me.dgwVendas, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picConfiguracao, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picAjaxLoader, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents dgwVendas As System.Windows.Forms.DataGridView
    Friend WithEvents btnStatus As System.Windows.Forms.Button
    Friend WithEvents lblTotalVenas As System.Windows.Forms.Label
    Friend WithEvents tmrExecucao As System.Windows.Forms.Timer
    Friend WithEvents tmrExibicao As System.Windows.Forms.Timer
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents picAjaxLoader As System.Windows.Forms.PictureBox
    Friend WithEvents tmrAjaxLoader As System.Windows.Forms.Timer
    Friend WithEvents picConfiguracao As System.Windows.Forms.PictureBox
    Friend WithEvents btnSincronizarVendasComErro As Button
End Class
