<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmDJPDV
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmDJPDV))
        Me.btnGerar = New System.Windows.Forms.Button()
        Me.msn = New System.Windows.Forms.Label()
        Me.picConfiguracao = New System.Windows.Forms.PictureBox()
        Me.tmrDJPDV = New System.Windows.Forms.Timer(Me.components)
        Me.NotifyIcon1 = New System.Windows.Forms.NotifyIcon(Me.components)
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        CType(Me.picConfiguracao, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'btnGerar
        '
        Me.btnGerar.BackColor = System.Drawing.Color.FromArgb(CType(CType(2, Byte), Integer), CType(CType(173, Byte), Integer), CType(CType(238, Byte), Integer))
        Me.btnGerar.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnGerar.Location = New System.Drawing.Point(184, 85)
        Me.btnGerar.Margin = New System.Windows.Forms.Padding(4)
        Me.btnGerar.Name = "btnGerar"
        Me.btnGerar.Size = New System.Drawing.Size(75, 28)
        Me.btnGerar.TabIndex = 180
        Me.btnGerar.Text = "Gerar"
        Me.btnGerar.UseVisualStyleBackColor = False
        '
        'msn
        '
        Me.msn.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.msn.Location = New System.Drawing.Point(16, 117)
        Me.msn.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.msn.Name = "msn"
        Me.msn.Size = New System.Drawing.Size(412, 47)
        Me.msn.TabIndex = 176
        Me.msn.Text = "msn"
        Me.msn.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'picConfiguracao
        '
        Me.picConfiguracao.BackColor = System.Drawing.SystemColors.Control
        Me.picConfiguracao.Cursor = System.Windows.Forms.Cursors.Hand
        Me.picConfiguracao.Image = My.Resources.Resources.process
        Me.picConfiguracao.Location = New System.Drawing.Point(384, 2)
        Me.picConfiguracao.Margin = New System.Windows.Forms.Padding(4)
        Me.picConfiguracao.Name = "picConfiguracao"
        Me.picConfiguracao.Size = New System.Drawing.Size(56, 44)
        Me.picConfiguracao.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.picConfiguracao.TabIndex = 175
        Me.picConfiguracao.TabStop = False
        '
        'tmrDJPDV
        '
        '
        'NotifyIcon1
        '
        Me.NotifyIcon1.Icon = CType(resources.GetObject("NotifyIcon1.Icon"), System.Drawing.Icon)
        Me.NotifyIcon1.Text = "NotifyIcon1"
        Me.NotifyIcon1.Visible = True
        '
        'PictureBox1
        '
        Me.PictureBox1.Image = My.Resources.Resources.LogoEvvavex
        Me.PictureBox1.Location = New System.Drawing.Point(3, 167)
        Me.PictureBox1.Margin = New System.Windows.Forms.Padding(4)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(100, 25)
        Me.PictureBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.PictureBox1.TabIndex = 181
        Me.PictureBox1.TabStop = False
        '
        'frmDJPDV
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(444, 193)
        Me.Controls.Add(Me.PictureBox1)
        Me.Controls.Add(Me.btnGerar)
        Me.Controls.Add(Me.msn)
        Me.Controls.Add(Me.picConfiguracao)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Margin = New System.Windows.Forms.Padding(4)
        Me.Name = "frmDJPDV"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Sinc - DJPDV"
        CType(Me.picConfiguracao, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents btnGerar As Button
    Friend WithEvents msn As Label
    Friend WithEvents picConfiguracao As PictureBox
    Friend WithEvents tmrDJPDV As Timer
    Friend WithEvents NotifyIcon1 As NotifyIcon
    Friend WithEvents PictureBox1 As PictureBox
End Class
