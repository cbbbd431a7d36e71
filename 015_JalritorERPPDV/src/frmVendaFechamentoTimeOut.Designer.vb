<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmVendaFechamentoTimeOut
    Inherits System.Windows.Forms.Form

    'Form substitui Dispose para limpar a lista de componentes.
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmVendaFechamentoTimeOut))
        Me.btnImprimir = New System.Windows.Forms.Button()
        Me.btnFinalizarNovamente = New System.Windows.Forms.Button()
        Me.txtRetorno = New System.Windows.Forms.TextBox()
        Me.txtInformacoesNota = New System.Windows.Forms.TextBox()
        Me.txtInstrucoes = New System.Windows.Forms.TextBox()
        Me.SuspendLayout()
        '
        'btnImprimir
        '
        Me.btnImprimir.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnImprimir.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!)
        Me.btnImprimir.Location = New System.Drawing.Point(486, 155)
        Me.btnImprimir.Name = "btnImprimir"
        Me.btnImprimir.Size = New System.Drawing.Size(115, 33)
        Me.btnImprimir.TabIndex = 64
        Me.btnImprimir.TabStop = False
        Me.btnImprimir.Text = "Imprimir"
        Me.btnImprimir.UseVisualStyleBackColor = True
        '
        'btnFinalizarNovamente
        '
        Me.btnFinalizarNovamente.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnFinalizarNovamente.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!)
        Me.btnFinalizarNovamente.Location = New System.Drawing.Point(605, 155)
        Me.btnFinalizarNovamente.Name = "btnFinalizarNovamente"
        Me.btnFinalizarNovamente.Size = New System.Drawing.Size(157, 33)
        Me.btnFinalizarNovamente.TabIndex = 65
        Me.btnFinalizarNovamente.TabStop = False
        Me.btnFinalizarNovamente.Text = "Finalizar Novamente"
        Me.btnFinalizarNovamente.UseVisualStyleBackColor = True
        '
        'txtRetorno
        '
        Me.txtRetorno.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtRetorno.Cursor = System.Windows.Forms.Cursors.No
        Me.txtRetorno.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte), True)
        Me.txtRetorno.Location = New System.Drawing.Point(11, 11)
        Me.txtRetorno.Margin = New System.Windows.Forms.Padding(2)
        Me.txtRetorno.Multiline = True
        Me.txtRetorno.Name = "txtRetorno"
        Me.txtRetorno.ReadOnly = True
        Me.txtRetorno.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtRetorno.Size = New System.Drawing.Size(751, 80)
        Me.txtRetorno.TabIndex = 66
        Me.txtRetorno.Text = "Retorno"
        '
        'txtInformacoesNota
        '
        Me.txtInformacoesNota.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtInformacoesNota.Cursor = System.Windows.Forms.Cursors.No
        Me.txtInformacoesNota.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte), True)
        Me.txtInformacoesNota.Location = New System.Drawing.Point(11, 75)
        Me.txtInformacoesNota.Margin = New System.Windows.Forms.Padding(2)
        Me.txtInformacoesNota.Multiline = True
        Me.txtInformacoesNota.Name = "txtInformacoesNota"
        Me.txtInformacoesNota.ReadOnly = True
        Me.txtInformacoesNota.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtInformacoesNota.Size = New System.Drawing.Size(751, 30)
        Me.txtInformacoesNota.TabIndex = 67
        Me.txtInformacoesNota.Text = "Informações Nota"
        '
        'txtInstrucoes
        '
        Me.txtInstrucoes.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtInstrucoes.Cursor = System.Windows.Forms.Cursors.No
        Me.txtInstrucoes.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte), True)
        Me.txtInstrucoes.Location = New System.Drawing.Point(11, 109)
        Me.txtInstrucoes.Margin = New System.Windows.Forms.Padding(2)
        Me.txtInstrucoes.Multiline = True
        Me.txtInstrucoes.Name = "txtInstrucoes"
        Me.txtInstrucoes.ReadOnly = True
        Me.txtInstrucoes.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtInstrucoes.Size = New System.Drawing.Size(751, 30)
        Me.txtInstrucoes.TabIndex = 68
        Me.txtInstrucoes.Text = "Instruções"
        '
        'frmVendaFechamentoTimeOut
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.ClientSize = New System.Drawing.Size(784, 203)
        Me.ControlBox = False
        Me.Controls.Add(Me.txtInstrucoes)
        Me.Controls.Add(Me.txtInformacoesNota)
        Me.Controls.Add(Me.txtRetorno)
        Me.Controls.Add(Me.btnFinalizarNovamente)
        Me.Controls.Add(Me.btnImprimir)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmVendaFechamentoTimeOut"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Time Out"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents btnImprimir As Button
    Friend WithEvents btnFinalizarNovamente As Button
    Friend WithEvents txtRetorno As TextBox
    Friend WithEvents txtInformacoesNota As TextBox
    Friend WithEvents txtInstrucoes As TextBox
End Class
