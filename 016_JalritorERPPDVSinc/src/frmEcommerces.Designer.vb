<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmECommerces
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmECommerces))
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.picConfiguracao = New System.Windows.Forms.PictureBox()
        Me.NotifyIcon1 = New System.Windows.Forms.NotifyIcon(Me.components)
        Me.btnStatus = New System.Windows.Forms.Button()
        Me.tmrExecucao = New System.Windows.Forms.Timer(Me.components)
        Me.btnSincronizar = New System.Windows.Forms.Button()
        Me.txtLog = New System.Windows.Forms.TextBox()
        Me.btnLimparLogs = New System.Windows.Forms.Button()
        Me.picErros = New System.Windows.Forms.PictureBox()
        Me.picTodos = New System.Windows.Forms.PictureBox()
        Me.lblErros = New System.Windows.Forms.Label()
        Me.lblTodos = New System.Windows.Forms.Label()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picConfiguracao, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picErros, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picTodos, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'PictureBox1
        '
        Me.PictureBox1.Image = My.Resources.Resources.LogoEvvavex
        Me.PictureBox1.Location = New System.Drawing.Point(2, 311)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(75, 20)
        Me.PictureBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.PictureBox1.TabIndex = 185
        Me.PictureBox1.TabStop = False
        '
        'picConfiguracao
        '
        Me.picConfiguracao.BackColor = System.Drawing.SystemColors.Control
        Me.picConfiguracao.Cursor = System.Windows.Forms.Cursors.Hand
        Me.picConfiguracao.Image = My.Resources.Resources.process
        Me.picConfiguracao.Location = New System.Drawing.Point(570, 1)
        Me.picConfiguracao.Name = "picConfiguracao"
        Me.picConfiguracao.Size = New System.Drawing.Size(42, 36)
        Me.picConfiguracao.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.picConfiguracao.TabIndex = 183
        Me.picConfiguracao.TabStop = False
        '
        'NotifyIcon1
        '
        Me.NotifyIcon1.Icon = CType(resources.GetObject("NotifyIcon1.Icon"), System.Drawing.Icon)
        Me.NotifyIcon1.Text = "NotifyIcon1"
        Me.NotifyIcon1.Visible = True
        '
        'btnStatus
        '
        Me.btnStatus.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnStatus.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnStatus.ForeColor = System.Drawing.Color.Green
        Me.btnStatus.Location = New System.Drawing.Point(482, 4)
        Me.btnStatus.Name = "btnStatus"
        Me.btnStatus.Size = New System.Drawing.Size(82, 33)
        Me.btnStatus.TabIndex = 186
        Me.btnStatus.Text = "Start"
        Me.btnStatus.UseVisualStyleBackColor = True
        '
        'tmrExecucao
        '
        '
        'btnSincronizar
        '
        Me.btnSincronizar.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnSincronizar.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnSincronizar.ForeColor = System.Drawing.SystemColors.ControlText
        Me.btnSincronizar.Location = New System.Drawing.Point(375, 4)
        Me.btnSincronizar.Name = "btnSincronizar"
        Me.btnSincronizar.Size = New System.Drawing.Size(101, 33)
        Me.btnSincronizar.TabIndex = 187
        Me.btnSincronizar.Text = "Sincronizar"
        Me.btnSincronizar.UseVisualStyleBackColor = True
        '
        'txtLog
        '
        Me.txtLog.AcceptsReturn = True
        Me.txtLog.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtLog.HideSelection = False
        Me.txtLog.Location = New System.Drawing.Point(12, 61)
        Me.txtLog.Multiline = True
        Me.txtLog.Name = "txtLog"
        Me.txtLog.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtLog.Size = New System.Drawing.Size(600, 232)
        Me.txtLog.TabIndex = 188
        '
        'btnLimparLogs
        '
        Me.btnLimparLogs.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnLimparLogs.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnLimparLogs.ForeColor = System.Drawing.SystemColors.ControlText
        Me.btnLimparLogs.Location = New System.Drawing.Point(499, 299)
        Me.btnLimparLogs.Name = "btnLimparLogs"
        Me.btnLimparLogs.Size = New System.Drawing.Size(113, 33)
        Me.btnLimparLogs.TabIndex = 189
        Me.btnLimparLogs.Text = "Limpar Logs"
        Me.btnLimparLogs.UseVisualStyleBackColor = True
        '
        'picErros
        '
        Me.picErros.Image = My.Resources.Resources.times_circle_regular_red
        Me.picErros.Location = New System.Drawing.Point(93, 11)
        Me.picErros.Margin = New System.Windows.Forms.Padding(2)
        Me.picErros.Name = "picErros"
        Me.picErros.Size = New System.Drawing.Size(32, 32)
        Me.picErros.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.picErros.TabIndex = 192
        Me.picErros.TabStop = False
        '
        'picTodos
        '
        Me.picTodos.Image = My.Resources.Resources.bars_solid_blue
        Me.picTodos.Location = New System.Drawing.Point(12, 11)
        Me.picTodos.Margin = New System.Windows.Forms.Padding(2)
        Me.picTodos.Name = "picTodos"
        Me.picTodos.Size = New System.Drawing.Size(32, 32)
        Me.picTodos.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.picTodos.TabIndex = 193
        Me.picTodos.TabStop = False
        '
        'lblErros
        '
        Me.lblErros.AutoSize = True
        Me.lblErros.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblErros.Location = New System.Drawing.Point(129, 22)
        Me.lblErros.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.lblErros.Name = "lblErros"
        Me.lblErros.Size = New System.Drawing.Size(31, 13)
        Me.lblErros.TabIndex = 194
        Me.lblErros.Text = "Erros"
        '
        'lblTodos
        '
        Me.lblTodos.AutoSize = True
        Me.lblTodos.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblTodos.Location = New System.Drawing.Point(48, 22)
        Me.lblTodos.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.lblTodos.Name = "lblTodos"
        Me.lblTodos.Size = New System.Drawing.Size(37, 13)
        Me.lblTodos.TabIndex = 195
        Me.lblTodos.Text = "Todos"
        '
        'frmECommerces
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.ClientSize = New System.Drawing.Size(627, 336)
        Me.Controls.Add(Me.lblTodos)
        Me.Controls.Add(Me.lblErros)
        Me.Controls.Add(Me.picTodos)
        Me.Controls.Add(Me.picErros)
        Me.Controls.Add(Me.btnLimparLogs)
        Me.Controls.Add(Me.txtLog)
        Me.Controls.Add(Me.btnSincronizar)
        Me.Controls.Add(Me.btnStatus)
        Me.Controls.Add(Me.PictureBox1)
        Me.Controls.Add(Me.picConfiguracao)
        Me.Cursor = System.Windows.Forms.Cursors.Hand
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmECommerces"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Sinc - E-Commerce"
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picConfiguracao, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picErros, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picTodos, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents PictureBox1 As PictureBox
    Friend WithEvents picConfiguracao As PictureBox
    Friend WithEvents NotifyIcon1 As NotifyIcon
    Friend WithEvents btnStatus As Button
    Friend WithEvents tmrExecucao As Timer
    Friend WithEvents btnSincronizar As Button
    Friend WithEvents txtLog As TextBox
    Friend WithEvents btnLimparLogs As Button
    Friend WithEvents picErros As PictureBox
    Friend WithEvents picTodos As PictureBox
    Friend WithEvents lblErros As Label
    Friend WithEvents lblTodos As Label
End Class
