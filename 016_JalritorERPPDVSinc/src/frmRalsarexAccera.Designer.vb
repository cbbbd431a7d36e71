<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmRalsarexAccera
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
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
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmRalsarexAccera))
        Me.btnGerar = New System.Windows.Forms.Button()
        Me.txtDataFinal = New System.Windows.Forms.TextBox()
        Me.lblA = New System.Windows.Forms.Label()
        Me.txtDataInicial = New System.Windows.Forms.TextBox()
        Me.lblPeriodo = New System.Windows.Forms.Label()
        Me.msn = New System.Windows.Forms.Label()
        Me.tmrRalsarexAccera = New System.Windows.Forms.Timer(Me.components)
        Me.NotifyIcon1 = New System.Windows.Forms.NotifyIcon(Me.components)
        Me.picConfiguracao = New System.Windows.Forms.PictureBox()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        CType(Me.picConfiguracao, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'btnGerar
        '
        Me.btnGerar.BackColor = System.Drawing.Color.FromArgb(CType(CType(2, Byte), Integer), CType(CType(173, Byte), Integer), CType(CType(238, Byte), Integer))
        Me.btnGerar.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnGerar.Location = New System.Drawing.Point(369, 63)
        Me.btnGerar.Margin = New System.Windows.Forms.Padding(4)
        Me.btnGerar.Name = "btnGerar"
        Me.btnGerar.Size = New System.Drawing.Size(75, 28)
        Me.btnGerar.TabIndex = 171
        Me.btnGerar.Text = "Gerar"
        Me.btnGerar.UseVisualStyleBackColor = False
        '
        'txtDataFinal
        '
        Me.txtDataFinal.Location = New System.Drawing.Point(264, 65)
        Me.txtDataFinal.Margin = New System.Windows.Forms.Padding(4)
        Me.txtDataFinal.Name = "txtDataFinal"
        Me.txtDataFinal.Size = New System.Drawing.Size(87, 22)
        Me.txtDataFinal.TabIndex = 170
        '
        'lblA
        '
        Me.lblA.AutoSize = True
        Me.lblA.Location = New System.Drawing.Point(241, 69)
        Me.lblA.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblA.Name = "lblA"
        Me.lblA.Size = New System.Drawing.Size(16, 17)
        Me.lblA.TabIndex = 169
        Me.lblA.Text = "à"
        '
        'txtDataInicial
        '
        Me.txtDataInicial.Location = New System.Drawing.Point(148, 65)
        Me.txtDataInicial.Margin = New System.Windows.Forms.Padding(4)
        Me.txtDataInicial.Name = "txtDataInicial"
        Me.txtDataInicial.Size = New System.Drawing.Size(87, 22)
        Me.txtDataInicial.TabIndex = 168
        '
        'lblPeriodo
        '
        Me.lblPeriodo.AutoSize = True
        Me.lblPeriodo.Location = New System.Drawing.Point(61, 69)
        Me.lblPeriodo.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblPeriodo.Name = "lblPeriodo"
        Me.lblPeriodo.Size = New System.Drawing.Size(61, 17)
        Me.lblPeriodo.TabIndex = 167
        Me.lblPeriodo.Text = "Período:"
        '
        'msn
        '
        Me.msn.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.msn.Location = New System.Drawing.Point(16, 116)
        Me.msn.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.msn.Name = "msn"
        Me.msn.Size = New System.Drawing.Size(461, 73)
        Me.msn.TabIndex = 166
        Me.msn.Text = "msn"
        Me.msn.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'NotifyIcon1
        '
        Me.NotifyIcon1.Icon = CType(resources.GetObject("NotifyIcon1.Icon"), System.Drawing.Icon)
        Me.NotifyIcon1.Text = "NotifyIcon1"
        Me.NotifyIcon1.Visible = True
        '
        'picConfiguracao
        '
        Me.picConfiguracao.BackColor = System.Drawing.SystemColors.Control
        Me.picConfiguracao.Cursor = System.Windows.Forms.Cursors.Hand
        Me.picConfiguracao.Image = My.Resources.Resources.process
        Me.picConfiguracao.Location = New System.Drawing.Point(435, 0)
        Me.picConfiguracao.Margin = New System.Windows.Forms.Padding(4)
        Me.picConfiguracao.Name = "picConfiguracao"
        Me.picConfiguracao.Size = New System.Drawing.Size(56, 44)
        Me.picConfiguracao.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.picConfiguracao.TabIndex = 172
        Me.picConfiguracao.TabStop = False
        '
        'PictureBox1
        '
        Me.PictureBox1.Image = My.Resources.Resources.LogoEvvavex
        Me.PictureBox1.Location = New System.Drawing.Point(3, 192)
        Me.PictureBox1.Margin = New System.Windows.Forms.Padding(4)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(100, 25)
        Me.PictureBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.PictureBox1.TabIndex = 174
        Me.PictureBox1.TabStop = False
        '
        'frmRalsarexAccera
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(493, 220)
        Me.Controls.Add(Me.PictureBox1)
        Me.Controls.Add(Me.picConfiguracao)
        Me.Controls.Add(Me.btnGerar)
        Me.Controls.Add(Me.txtDataFinal)
        Me.Controls.Add(Me.lblA)
        Me.Controls.Add(Me.txtDataInicial)
        Me.Controls.Add(Me.lblPeriodo)
        Me.Controls.Add(Me.msn)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Margin = New System.Windows.Forms.Padding(4)
        Me.Name = "frmRalsarexAccera"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Sinc - Ralsarex Accera"
        CType(Me.picConfiguracao, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents btnGerar As Button
    Friend WithEvents txtDataFinal As TextBox
    Friend WithEvents lblA As Label
    Friend WithEvents txtDataInicial As TextBox
    Friend WithEvents lblPeriodo As Label
    Friend WithEvents msn As Label
    Friend WithEvents tmrRalsarexAccera As Timer
    Friend WithEvents NotifyIcon1 As NotifyIcon
    Friend WithEvents picConfiguracao As PictureBox
    Friend WithEvents PictureBox1 As PictureBox
End Class
