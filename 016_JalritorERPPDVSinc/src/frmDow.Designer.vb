<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmDow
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmDow))
        Me.lblA = New System.Windows.Forms.Label()
        Me.btnGerar = New System.Windows.Forms.Button()
        Me.txtDataFinal = New System.Windows.Forms.TextBox()
        Me.txtDataInicial = New System.Windows.Forms.TextBox()
        Me.lblPeriodo = New System.Windows.Forms.Label()
        Me.msn = New System.Windows.Forms.Label()
        Me.picConfiguracao = New System.Windows.Forms.PictureBox()
        Me.tmrDow = New System.Windows.Forms.Timer(Me.components)
        Me.NotifyIcon1 = New System.Windows.Forms.NotifyIcon(Me.components)
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        CType(Me.picConfiguracao, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'lblA
        '
        Me.lblA.AutoSize = True
        Me.lblA.Location = New System.Drawing.Point(211, 76)
        Me.lblA.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblA.Name = "lblA"
        Me.lblA.Size = New System.Drawing.Size(16, 17)
        Me.lblA.TabIndex = 181
        Me.lblA.Text = "à"
        '
        'btnGerar
        '
        Me.btnGerar.BackColor = System.Drawing.Color.FromArgb(CType(CType(2, Byte), Integer), CType(CType(173, Byte), Integer), CType(CType(238, Byte), Integer))
        Me.btnGerar.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnGerar.Location = New System.Drawing.Point(339, 70)
        Me.btnGerar.Margin = New System.Windows.Forms.Padding(4)
        Me.btnGerar.Name = "btnGerar"
        Me.btnGerar.Size = New System.Drawing.Size(75, 28)
        Me.btnGerar.TabIndex = 180
        Me.btnGerar.Text = "Gerar"
        Me.btnGerar.UseVisualStyleBackColor = False
        '
        'txtDataFinal
        '
        Me.txtDataFinal.Location = New System.Drawing.Point(233, 73)
        Me.txtDataFinal.Margin = New System.Windows.Forms.Padding(4)
        Me.txtDataFinal.Name = "txtDataFinal"
        Me.txtDataFinal.Size = New System.Drawing.Size(87, 22)
        Me.txtDataFinal.TabIndex = 179
        '
        'txtDataInicial
        '
        Me.txtDataInicial.Location = New System.Drawing.Point(117, 73)
        Me.txtDataInicial.Margin = New System.Windows.Forms.Padding(4)
        Me.txtDataInicial.Name = "txtDataInicial"
        Me.txtDataInicial.Size = New System.Drawing.Size(87, 22)
        Me.txtDataInicial.TabIndex = 178
        '
        'lblPeriodo
        '
        Me.lblPeriodo.AutoSize = True
        Me.lblPeriodo.Location = New System.Drawing.Point(31, 76)
        Me.lblPeriodo.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblPeriodo.Name = "lblPeriodo"
        Me.lblPeriodo.Size = New System.Drawing.Size(61, 17)
        Me.lblPeriodo.TabIndex = 177
        Me.lblPeriodo.Text = "Período:"
        '
        'msn
        '
        Me.msn.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.msn.Location = New System.Drawing.Point(16, 117)
        Me.msn.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.msn.Name = "msn"
        Me.msn.Size = New System.Drawing.Size(412, 46)
        Me.msn.TabIndex = 176
        Me.msn.Text = "msn"
        Me.msn.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'picConfiguracao
        '
        Me.picConfiguracao.BackColor = System.Drawing.SystemColors.Control
        Me.picConfiguracao.Cursor = System.Windows.Forms.Cursors.Hand
        Me.picConfiguracao.Image = Global.Jalritor.ERP.PDVSinc.My.Resources.Resources.process
        Me.picConfiguracao.Location = New System.Drawing.Point(384, 2)
        Me.picConfiguracao.Margin = New System.Windows.Forms.Padding(4)
        Me.picConfiguracao.Name = "picConfiguracao"
        Me.picConfiguracao.Size = New System.Drawing.Size(56, 44)
        Me.picConfiguracao.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.picConfiguracao.TabIndex = 175
        Me.picConfiguracao.TabStop = False
        '
        'NotifyIcon1
        '
        Me.NotifyIcon1.Icon = CType(resources.GetObject("NotifyIcon1.Icon"), System.Drawing.Icon)
        Me.NotifyIcon1.Text = "NotifyIcon1"
        Me.NotifyIcon1.Visible = True
        '
        'PictureBox1
        '
        Me.PictureBox1.Image = Global.Jalritor.ERP.PDVSinc.My.Resources.Resources.LogoEvvavex
        Me.PictureBox1.Location = New System.Drawing.Point(3, 166)
        Me.PictureBox1.Margin = New System.Windows.Forms.Padding(4)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(100, 25)
        Me.PictureBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.PictureBox1.TabIndex = 182
        Me.PictureBox1.TabStop = False
        '
        'frmDow
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(444, 193)
        Me.Controls.Add(Me.PictureBox1)
        Me.Controls.Add(Me.lblA)
        Me.Controls.Add(Me.btnGerar)
        Me.Controls.Add(Me.txtDataFinal)
        Me.Controls.Add(Me.txtDataInicial)
        Me.Controls.Add(Me.lblPeriodo)
        Me.Controls.Add(Me.msn)
        Me.Controls.Add(Me.picConfiguracao)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Margin = New System.Windows.Forms.Padding(4)
        Me.Name = "frmDow"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Sinc - Dow"
        CType(Me.picConfiguracao, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lblA As Label
    Friend WithEvents btnGerar As Button
    Friend WithEvents txtDataFinal As TextBox
    Friend WithEvents txtDataInicial As TextBox
    Friend WithEvents lblPeriodo As Label
    Friend WithEvents msn As Label
    Friend WithEvents picConfiguracao As PictureBox
    Friend WithEvents tmrDow As Timer
    Friend WithEvents NotifyIcon1 As NotifyIcon
    Friend WithEvents PictureBox1 As PictureBox
End Class
