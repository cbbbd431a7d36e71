<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmImportacaoItensPreVenda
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmImportacaoItensPreVenda))
        Me.btnImportar = New System.Windows.Forms.Button()
        Me.picConfiguracao = New System.Windows.Forms.PictureBox()
        Me.NotifyIcon1 = New System.Windows.Forms.NotifyIcon(Me.components)
        Me.btnArquivoImportar = New System.Windows.Forms.Button()
        Me.lblArquivoImportar = New System.Windows.Forms.Label()
        Me.txtArquivoImportar = New System.Windows.Forms.TextBox()
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        CType(Me.picConfiguracao, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'btnImportar
        '
        Me.btnImportar.BackColor = System.Drawing.Color.FromArgb(CType(CType(2, Byte), Integer), CType(CType(173, Byte), Integer), CType(CType(238, Byte), Integer))
        Me.btnImportar.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnImportar.Location = New System.Drawing.Point(183, 124)
        Me.btnImportar.Margin = New System.Windows.Forms.Padding(4)
        Me.btnImportar.Name = "btnImportar"
        Me.btnImportar.Size = New System.Drawing.Size(188, 28)
        Me.btnImportar.TabIndex = 180
        Me.btnImportar.Text = "Importar Itens Pré-Venda"
        Me.btnImportar.UseVisualStyleBackColor = False
        '
        'picConfiguracao
        '
        Me.picConfiguracao.BackColor = System.Drawing.SystemColors.Control
        Me.picConfiguracao.Cursor = System.Windows.Forms.Cursors.Hand
        Me.picConfiguracao.Image = My.Resources.Resources.process
        Me.picConfiguracao.Location = New System.Drawing.Point(483, 1)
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
        'btnArquivoImportar
        '
        Me.btnArquivoImportar.BackColor = System.Drawing.Color.FromArgb(CType(CType(2, Byte), Integer), CType(CType(173, Byte), Integer), CType(CType(238, Byte), Integer))
        Me.btnArquivoImportar.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnArquivoImportar.Location = New System.Drawing.Point(432, 71)
        Me.btnArquivoImportar.Margin = New System.Windows.Forms.Padding(4)
        Me.btnArquivoImportar.Name = "btnArquivoImportar"
        Me.btnArquivoImportar.Size = New System.Drawing.Size(92, 28)
        Me.btnArquivoImportar.TabIndex = 183
        Me.btnArquivoImportar.Text = "Selecionar"
        Me.btnArquivoImportar.UseVisualStyleBackColor = False
        '
        'lblArquivoImportar
        '
        Me.lblArquivoImportar.AutoSize = True
        Me.lblArquivoImportar.Location = New System.Drawing.Point(16, 78)
        Me.lblArquivoImportar.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblArquivoImportar.Name = "lblArquivoImportar"
        Me.lblArquivoImportar.Size = New System.Drawing.Size(60, 17)
        Me.lblArquivoImportar.TabIndex = 181
        Me.lblArquivoImportar.Text = "Arquivo:"
        Me.lblArquivoImportar.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'txtArquivoImportar
        '
        Me.txtArquivoImportar.Location = New System.Drawing.Point(85, 74)
        Me.txtArquivoImportar.Margin = New System.Windows.Forms.Padding(4)
        Me.txtArquivoImportar.Name = "txtArquivoImportar"
        Me.txtArquivoImportar.Size = New System.Drawing.Size(337, 22)
        Me.txtArquivoImportar.TabIndex = 182
        '
        'OpenFileDialog1
        '
        Me.OpenFileDialog1.FileName = "OpenFileDialog1"
        '
        'PictureBox1
        '
        Me.PictureBox1.Image = My.Resources.Resources.LogoEvvavex
        Me.PictureBox1.Location = New System.Drawing.Point(3, 154)
        Me.PictureBox1.Margin = New System.Windows.Forms.Padding(4)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(100, 25)
        Me.PictureBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.PictureBox1.TabIndex = 184
        Me.PictureBox1.TabStop = False
        '
        'frmImportacaoItensPreVenda
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(540, 181)
        Me.Controls.Add(Me.PictureBox1)
        Me.Controls.Add(Me.btnArquivoImportar)
        Me.Controls.Add(Me.lblArquivoImportar)
        Me.Controls.Add(Me.txtArquivoImportar)
        Me.Controls.Add(Me.btnImportar)
        Me.Controls.Add(Me.picConfiguracao)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Margin = New System.Windows.Forms.Padding(4)
        Me.Name = "frmImportacaoItensPreVenda"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Importação Itens Pré-Venda"
        CType(Me.picConfiguracao, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents btnImportar As Button
    Friend WithEvents picConfiguracao As PictureBox
    Friend WithEvents NotifyIcon1 As NotifyIcon
    Friend WithEvents btnArquivoImportar As Button
    Friend WithEvents lblArquivoImportar As Label
    Friend WithEvents txtArquivoImportar As TextBox
    Friend WithEvents OpenFileDialog1 As OpenFileDialog
    Friend WithEvents PictureBox1 As PictureBox
End Class
