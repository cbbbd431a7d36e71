<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSigiAuryn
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmSigiAuryn))
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.msn = New System.Windows.Forms.Label()
        Me.picConfiguracao = New System.Windows.Forms.PictureBox()
        Me.NotifyIcon1 = New System.Windows.Forms.NotifyIcon(Me.components)
        Me.btnStatusSIGI = New System.Windows.Forms.Button()
        Me.btnStatusAURYN = New System.Windows.Forms.Button()
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picConfiguracao, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'PictureBox1
        '
        Me.PictureBox1.Image = My.Resources.Resources.LogoEvvavex
        Me.PictureBox1.Location = New System.Drawing.Point(3, 251)
        Me.PictureBox1.Margin = New System.Windows.Forms.Padding(4)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(100, 25)
        Me.PictureBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.PictureBox1.TabIndex = 185
        Me.PictureBox1.TabStop = False
        '
        'msn
        '
        Me.msn.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.msn.Location = New System.Drawing.Point(16, 65)
        Me.msn.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.msn.Name = "msn"
        Me.msn.Size = New System.Drawing.Size(452, 182)
        Me.msn.TabIndex = 184
        Me.msn.Text = "msn"
        Me.msn.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'picConfiguracao
        '
        Me.picConfiguracao.BackColor = System.Drawing.SystemColors.Control
        Me.picConfiguracao.Cursor = System.Windows.Forms.Cursors.Hand
        Me.picConfiguracao.Image = My.Resources.Resources.process
        Me.picConfiguracao.Location = New System.Drawing.Point(419, 1)
        Me.picConfiguracao.Margin = New System.Windows.Forms.Padding(4)
        Me.picConfiguracao.Name = "picConfiguracao"
        Me.picConfiguracao.Size = New System.Drawing.Size(56, 44)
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
        'btnStatusSIGI
        '
        Me.btnStatusSIGI.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnStatusSIGI.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnStatusSIGI.ForeColor = System.Drawing.Color.Green
        Me.btnStatusSIGI.Location = New System.Drawing.Point(292, 5)
        Me.btnStatusSIGI.Margin = New System.Windows.Forms.Padding(4)
        Me.btnStatusSIGI.Name = "btnStatusSIGI"
        Me.btnStatusSIGI.Size = New System.Drawing.Size(119, 41)
        Me.btnStatusSIGI.TabIndex = 186
        Me.btnStatusSIGI.Text = "Start SIGI"
        Me.btnStatusSIGI.UseVisualStyleBackColor = True
        '
        'btnStatusAURYN
        '
        Me.btnStatusAURYN.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnStatusAURYN.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnStatusAURYN.ForeColor = System.Drawing.Color.Green
        Me.btnStatusAURYN.Location = New System.Drawing.Point(132, 5)
        Me.btnStatusAURYN.Margin = New System.Windows.Forms.Padding(4)
        Me.btnStatusAURYN.Name = "btnStatusAURYN"
        Me.btnStatusAURYN.Size = New System.Drawing.Size(152, 41)
        Me.btnStatusAURYN.TabIndex = 187
        Me.btnStatusAURYN.Text = "Start AURYN"
        Me.btnStatusAURYN.UseVisualStyleBackColor = True
        '
        'Timer1
        '
        Me.Timer1.Enabled = True
        Me.Timer1.Interval = 1000
        '
        'frmSigiAuryn
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(481, 279)
        Me.Controls.Add(Me.btnStatusAURYN)
        Me.Controls.Add(Me.btnStatusSIGI)
        Me.Controls.Add(Me.PictureBox1)
        Me.Controls.Add(Me.msn)
        Me.Controls.Add(Me.picConfiguracao)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Margin = New System.Windows.Forms.Padding(4)
        Me.Name = "frmSigiAuryn"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Sinc - Sigi | Auryn"
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picConfiguracao, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents PictureBox1 As PictureBox
    Friend WithEvents msn As Label
    Friend WithEvents picConfiguracao As PictureBox
    Friend WithEvents NotifyIcon1 As NotifyIcon
    Friend WithEvents btnStatusSIGI As Button
    Friend WithEvents btnStatusAURYN As Button
    Friend WithEvents Timer1 As Timer
End Class
