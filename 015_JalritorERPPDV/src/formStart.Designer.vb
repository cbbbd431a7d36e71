<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class formStart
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(formStart))
        Me.lblHeader = New System.Windows.Forms.Label()
        Me.ProgressBar1 = New System.Windows.Forms.ProgressBar()
        Me.msn = New System.Windows.Forms.Label()
        Me.picLogoEvvavex = New System.Windows.Forms.PictureBox()
        CType(Me.picLogoEvvavex, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'lblHeader
        '
        Me.lblHeader.Font = New System.Drawing.Font("Microsoft Sans Serif", 16.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblHeader.Location = New System.Drawing.Point(12, 26)
        Me.lblHeader.Name = "lblHeader"
        Me.lblHeader.Size = New System.Drawing.Size(582, 47)
        Me.lblHeader.TabIndex = 18
        Me.lblHeader.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'ProgressBar1
        '
        Me.ProgressBar1.Location = New System.Drawing.Point(12, 100)
        Me.ProgressBar1.Name = "ProgressBar1"
        Me.ProgressBar1.Size = New System.Drawing.Size(582, 30)
        Me.ProgressBar1.TabIndex = 17
        '
        'msn
        '
        Me.msn.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.msn.Location = New System.Drawing.Point(12, 156)
        Me.msn.Name = "msn"
        Me.msn.Size = New System.Drawing.Size(582, 37)
        Me.msn.TabIndex = 16
        Me.msn.Text = "msn"
        Me.msn.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'picLogoEvvavex
        '
        Me.picLogoEvvavex.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.picLogoEvvavex.BackColor = System.Drawing.Color.Transparent
        Me.picLogoEvvavex.Image = My.Resources.Resources.LogoEvvavex
        Me.picLogoEvvavex.Location = New System.Drawing.Point(456, 240)
        Me.picLogoEvvavex.Name = "picLogoEvvavex"
        Me.picLogoEvvavex.Size = New System.Drawing.Size(146, 24)
        Me.picLogoEvvavex.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.picLogoEvvavex.TabIndex = 38
        Me.picLogoEvvavex.TabStop = False
        '
        'formStart
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.ClientSize = New System.Drawing.Size(607, 268)
        Me.Controls.Add(Me.picLogoEvvavex)
        Me.Controls.Add(Me.lblHeader)
        Me.Controls.Add(Me.ProgressBar1)
        Me.Controls.Add(Me.msn)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "formStart"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Evvavex"
        CType(Me.picLogoEvvavex, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents lblHeader As Label
    Friend WithEvents ProgressBar1 As ProgressBar
    Friend WithEvents msn As Label
    Friend WithEvents picLogoEvvavex As PictureBox
End Class
