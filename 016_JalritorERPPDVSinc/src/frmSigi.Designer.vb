<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSigi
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmSigi))
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.msn = New System.Windows.Forms.Label()
        Me.picConfiguracao = New System.Windows.Forms.PictureBox()
        Me.PictureBox2 = New System.Windows.Forms.PictureBox()
        Me.NotifyIcon1 = New System.Windows.Forms.NotifyIcon(Me.components)
        Me.btnStatus = New System.Windows.Forms.Button()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picConfiguracao, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'PictureBox1
        '
        Me.PictureBox1.Image = CType(resources.GetObject("PictureBox1.Image"), System.Drawing.Image)
        Me.PictureBox1.Location = New System.Drawing.Point(2, 204)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(75, 20)
        Me.PictureBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PictureBox1.TabIndex = 185
        Me.PictureBox1.TabStop = False
        '
        'msn
        '
        Me.msn.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.msn.Location = New System.Drawing.Point(12, 53)
        Me.msn.Name = "msn"
        Me.msn.Size = New System.Drawing.Size(309, 148)
        Me.msn.TabIndex = 184
        Me.msn.Text = "msn"
        Me.msn.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'picConfiguracao
        '
        Me.picConfiguracao.BackColor = System.Drawing.SystemColors.Control
        Me.picConfiguracao.Cursor = System.Windows.Forms.Cursors.Hand
        Me.picConfiguracao.Image = My.Resources.Resources.process
        Me.picConfiguracao.Location = New System.Drawing.Point(288, 1)
        Me.picConfiguracao.Name = "picConfiguracao"
        Me.picConfiguracao.Size = New System.Drawing.Size(42, 36)
        Me.picConfiguracao.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.picConfiguracao.TabIndex = 183
        Me.picConfiguracao.TabStop = False
        '
        'PictureBox2
        '
        Me.PictureBox2.Image = My.Resources.Resources.Sinc
        Me.PictureBox2.Location = New System.Drawing.Point(2, 1)
        Me.PictureBox2.Name = "PictureBox2"
        Me.PictureBox2.Size = New System.Drawing.Size(91, 30)
        Me.PictureBox2.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.PictureBox2.TabIndex = 182
        Me.PictureBox2.TabStop = False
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
        Me.btnStatus.Location = New System.Drawing.Point(200, 4)
        Me.btnStatus.Name = "btnStatus"
        Me.btnStatus.Size = New System.Drawing.Size(82, 33)
        Me.btnStatus.TabIndex = 186
        Me.btnStatus.Text = "Start"
        Me.btnStatus.UseVisualStyleBackColor = True
        '
        'frmSigi
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(333, 227)
        Me.Controls.Add(Me.btnStatus)
        Me.Controls.Add(Me.PictureBox1)
        Me.Controls.Add(Me.msn)
        Me.Controls.Add(Me.picConfiguracao)
        Me.Controls.Add(Me.PictureBox2)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmSigi"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Sinc Sigi"
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picConfiguracao, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents PictureBox1 As PictureBox
    Friend WithEvents msn As Label
    Friend WithEvents picConfiguracao As PictureBox
    Friend WithEvents PictureBox2 As PictureBox
    Friend WithEvents NotifyIcon1 As NotifyIcon
    Friend WithEvents btnStatus As Button
End Class
