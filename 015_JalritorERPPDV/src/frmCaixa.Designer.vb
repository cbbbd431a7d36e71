<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class frmCaixa
    Inherits System.Windows.Forms.Form

    'Descartar substituições de formulário para limpar a lista de componentes.
    <System.Diagnostics.DebuggerNonUserCode()>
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
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmCaixa))
        Me.cmbCodBanco = New System.Windows.Forms.ComboBox()
        Me.btnImprimir = New System.Windows.Forms.Button()
        Me.btnFecharCaixa = New System.Windows.Forms.Button()
        Me.btnSangria = New System.Windows.Forms.Button()
        Me.btnSuprimento = New System.Windows.Forms.Button()
        Me.btnAbrirCaixa = New System.Windows.Forms.Button()
        Me.btnFechar = New System.Windows.Forms.Button()
        Me.lblBancoBandeira = New System.Windows.Forms.Label()
        Me.cmbModoImpressao = New System.Windows.Forms.ComboBox()
        Me.SuspendLayout()
        '
        'cmbCodBanco
        '
        Me.cmbCodBanco.Font = New System.Drawing.Font("Segoe UI", 14.0!)
        Me.cmbCodBanco.ForeColor = System.Drawing.Color.FromArgb(CType(CType(20, Byte), Integer), CType(CType(20, Byte), Integer), CType(CType(20, Byte), Integer))
        Me.cmbCodBanco.FormattingEnabled = True
        Me.cmbCodBanco.Location = New System.Drawing.Point(67, 22)
        Me.cmbCodBanco.Name = "cmbCodBanco"
        Me.cmbCodBanco.Size = New System.Drawing.Size(247, 33)
        Me.cmbCodBanco.TabIndex = 142
        '
        'btnImprimir
        '
        Me.btnImprimir.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnImprimir.Font = New System.Drawing.Font("Microsoft Sans Serif", 15.0!)
        Me.btnImprimir.Location = New System.Drawing.Point(67, 411)
        Me.btnImprimir.Name = "btnImprimir"
        Me.btnImprimir.Size = New System.Drawing.Size(247, 65)
        Me.btnImprimir.TabIndex = 141
        Me.btnImprimir.Text = "IMPRIMIR"
        Me.btnImprimir.UseVisualStyleBackColor = False
        '
        'btnFecharCaixa
        '
        Me.btnFecharCaixa.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnFecharCaixa.Font = New System.Drawing.Font("Microsoft Sans Serif", 15.0!)
        Me.btnFecharCaixa.Location = New System.Drawing.Point(67, 327)
        Me.btnFecharCaixa.Name = "btnFecharCaixa"
        Me.btnFecharCaixa.Size = New System.Drawing.Size(247, 65)
        Me.btnFecharCaixa.TabIndex = 140
        Me.btnFecharCaixa.Text = "FECHAR CAIXA"
        Me.btnFecharCaixa.UseVisualStyleBackColor = False
        '
        'btnSangria
        '
        Me.btnSangria.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnSangria.Font = New System.Drawing.Font("Microsoft Sans Serif", 15.0!)
        Me.btnSangria.Location = New System.Drawing.Point(67, 243)
        Me.btnSangria.Name = "btnSangria"
        Me.btnSangria.Size = New System.Drawing.Size(247, 65)
        Me.btnSangria.TabIndex = 139
        Me.btnSangria.Text = "SANGRIA"
        Me.btnSangria.UseVisualStyleBackColor = False
        '
        'btnSuprimento
        '
        Me.btnSuprimento.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnSuprimento.Font = New System.Drawing.Font("Microsoft Sans Serif", 15.0!)
        Me.btnSuprimento.Location = New System.Drawing.Point(67, 161)
        Me.btnSuprimento.Name = "btnSuprimento"
        Me.btnSuprimento.Size = New System.Drawing.Size(247, 65)
        Me.btnSuprimento.TabIndex = 138
        Me.btnSuprimento.Text = "SUPRIMENTO"
        Me.btnSuprimento.UseVisualStyleBackColor = False
        '
        'btnAbrirCaixa
        '
        Me.btnAbrirCaixa.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnAbrirCaixa.Font = New System.Drawing.Font("Microsoft Sans Serif", 15.0!)
        Me.btnAbrirCaixa.Location = New System.Drawing.Point(67, 78)
        Me.btnAbrirCaixa.Name = "btnAbrirCaixa"
        Me.btnAbrirCaixa.Size = New System.Drawing.Size(247, 65)
        Me.btnAbrirCaixa.TabIndex = 137
        Me.btnAbrirCaixa.Text = "ABRIR CAIXA"
        Me.btnAbrirCaixa.UseVisualStyleBackColor = False
        '
        'btnFechar
        '
        Me.btnFechar.Location = New System.Drawing.Point(138, 541)
        Me.btnFechar.Name = "btnFechar"
        Me.btnFechar.Size = New System.Drawing.Size(100, 40)
        Me.btnFechar.TabIndex = 136
        Me.btnFechar.Text = "FECHAR"
        Me.btnFechar.UseVisualStyleBackColor = True
        '
        'lblBancoBandeira
        '
        Me.lblBancoBandeira.AutoSize = True
        Me.lblBancoBandeira.BackColor = System.Drawing.Color.Transparent
        Me.lblBancoBandeira.Font = New System.Drawing.Font("Segoe UI", 10.0!)
        Me.lblBancoBandeira.ForeColor = System.Drawing.Color.Gray
        Me.lblBancoBandeira.Location = New System.Drawing.Point(12, 31)
        Me.lblBancoBandeira.Name = "lblBancoBandeira"
        Me.lblBancoBandeira.Size = New System.Drawing.Size(49, 19)
        Me.lblBancoBandeira.TabIndex = 143
        Me.lblBancoBandeira.Text = "Banco:"
        '
        'cmbModoImpressao
        '
        Me.cmbModoImpressao.Font = New System.Drawing.Font("Segoe UI", 14.0!)
        Me.cmbModoImpressao.ForeColor = System.Drawing.Color.FromArgb(CType(CType(20, Byte), Integer), CType(CType(20, Byte), Integer), CType(CType(20, Byte), Integer))
        Me.cmbModoImpressao.FormattingEnabled = True
        Me.cmbModoImpressao.Items.AddRange(New Object() {"PDF", "PDF -80mm "})
        Me.cmbModoImpressao.Location = New System.Drawing.Point(138, 491)
        Me.cmbModoImpressao.Name = "cmbModoImpressao"
        Me.cmbModoImpressao.Size = New System.Drawing.Size(100, 33)
        Me.cmbModoImpressao.TabIndex = 144
        '
        'frmCaixa
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(364, 605)
        Me.Controls.Add(Me.cmbModoImpressao)
        Me.Controls.Add(Me.lblBancoBandeira)
        Me.Controls.Add(Me.cmbCodBanco)
        Me.Controls.Add(Me.btnImprimir)
        Me.Controls.Add(Me.btnFecharCaixa)
        Me.Controls.Add(Me.btnSangria)
        Me.Controls.Add(Me.btnSuprimento)
        Me.Controls.Add(Me.btnAbrirCaixa)
        Me.Controls.Add(Me.btnFechar)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmCaixa"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Evvavex - Caixa"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents cmbCodBanco As ComboBox
    Private WithEvents btnImprimir As Button
    Private WithEvents btnFecharCaixa As Button
    Private WithEvents btnSangria As Button
    Private WithEvents btnSuprimento As Button
    Private WithEvents btnAbrirCaixa As Button
    Private WithEvents btnFechar As Button
    Friend WithEvents lblBancoBandeira As Label
    Friend WithEvents cmbModoImpressao As ComboBox
End Class
