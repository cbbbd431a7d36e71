<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class ucConfiguracoesSigiAuryn
    Inherits System.Windows.Forms.UserControl

    'UserControl esta substituindo o Dispose para limpar a lista de componentes.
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
        Me.Label51 = New System.Windows.Forms.Label()
        Me.Label50 = New System.Windows.Forms.Label()
        Me.txtIntervaloMinutosAuryn = New System.Windows.Forms.TextBox()
        Me.Label45 = New System.Windows.Forms.Label()
        Me.txtUrlSistemaAuryn = New System.Windows.Forms.TextBox()
        Me.Label48 = New System.Windows.Forms.Label()
        Me.txtTokenApiAuryn = New System.Windows.Forms.TextBox()
        Me.Label49 = New System.Windows.Forms.Label()
        Me.txtDiretorioSigi = New System.Windows.Forms.TextBox()
        Me.btnSelecionarDiretorioSigi = New System.Windows.Forms.Button()
        Me.Label39 = New System.Windows.Forms.Label()
        Me.txtUrlSistemaSigi = New System.Windows.Forms.TextBox()
        Me.Label38 = New System.Windows.Forms.Label()
        Me.txtTokenApiSigi = New System.Windows.Forms.TextBox()
        Me.Label37 = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'Label51
        '
        Me.Label51.AutoSize = True
        Me.Label51.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label51.Location = New System.Drawing.Point(7, 145)
        Me.Label51.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label51.Name = "Label51"
        Me.Label51.Size = New System.Drawing.Size(147, 17)
        Me.Label51.TabIndex = 241
        Me.Label51.Text = "Configurações SIGI"
        '
        'Label50
        '
        Me.Label50.AutoSize = True
        Me.Label50.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label50.Location = New System.Drawing.Point(7, 6)
        Me.Label50.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label50.Name = "Label50"
        Me.Label50.Size = New System.Drawing.Size(170, 17)
        Me.Label50.TabIndex = 240
        Me.Label50.Text = "Configurações AURYN"
        '
        'txtIntervaloMinutosAuryn
        '
        Me.txtIntervaloMinutosAuryn.Location = New System.Drawing.Point(159, 94)
        Me.txtIntervaloMinutosAuryn.Margin = New System.Windows.Forms.Padding(4)
        Me.txtIntervaloMinutosAuryn.Name = "txtIntervaloMinutosAuryn"
        Me.txtIntervaloMinutosAuryn.Size = New System.Drawing.Size(120, 22)
        Me.txtIntervaloMinutosAuryn.TabIndex = 239
        '
        'Label45
        '
        Me.Label45.AutoSize = True
        Me.Label45.Location = New System.Drawing.Point(7, 97)
        Me.Label45.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label45.Name = "Label45"
        Me.Label45.Size = New System.Drawing.Size(142, 17)
        Me.Label45.TabIndex = 238
        Me.Label45.Text = "Intervalo em Minutos:"
        '
        'txtUrlSistemaAuryn
        '
        Me.txtUrlSistemaAuryn.Location = New System.Drawing.Point(159, 28)
        Me.txtUrlSistemaAuryn.Margin = New System.Windows.Forms.Padding(4)
        Me.txtUrlSistemaAuryn.Name = "txtUrlSistemaAuryn"
        Me.txtUrlSistemaAuryn.Size = New System.Drawing.Size(504, 22)
        Me.txtUrlSistemaAuryn.TabIndex = 237
        '
        'Label48
        '
        Me.Label48.AutoSize = True
        Me.Label48.Location = New System.Drawing.Point(7, 36)
        Me.Label48.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label48.Name = "Label48"
        Me.Label48.Size = New System.Drawing.Size(84, 17)
        Me.Label48.TabIndex = 236
        Me.Label48.Text = "Url Sistema:"
        '
        'txtTokenApiAuryn
        '
        Me.txtTokenApiAuryn.Location = New System.Drawing.Point(159, 60)
        Me.txtTokenApiAuryn.Margin = New System.Windows.Forms.Padding(4)
        Me.txtTokenApiAuryn.Name = "txtTokenApiAuryn"
        Me.txtTokenApiAuryn.Size = New System.Drawing.Size(504, 22)
        Me.txtTokenApiAuryn.TabIndex = 235
        '
        'Label49
        '
        Me.Label49.AutoSize = True
        Me.Label49.Location = New System.Drawing.Point(6, 67)
        Me.Label49.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label49.Name = "Label49"
        Me.Label49.Size = New System.Drawing.Size(76, 17)
        Me.Label49.TabIndex = 234
        Me.Label49.Text = "Token Api:"
        '
        'txtDiretorioSigi
        '
        Me.txtDiretorioSigi.Location = New System.Drawing.Point(159, 233)
        Me.txtDiretorioSigi.Margin = New System.Windows.Forms.Padding(4)
        Me.txtDiretorioSigi.Name = "txtDiretorioSigi"
        Me.txtDiretorioSigi.Size = New System.Drawing.Size(389, 22)
        Me.txtDiretorioSigi.TabIndex = 232
        '
        'btnSelecionarDiretorioSigi
        '
        Me.btnSelecionarDiretorioSigi.BackColor = System.Drawing.Color.FromArgb(CType(CType(2, Byte), Integer), CType(CType(173, Byte), Integer), CType(CType(238, Byte), Integer))
        Me.btnSelecionarDiretorioSigi.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnSelecionarDiretorioSigi.Location = New System.Drawing.Point(558, 230)
        Me.btnSelecionarDiretorioSigi.Margin = New System.Windows.Forms.Padding(4)
        Me.btnSelecionarDiretorioSigi.Name = "btnSelecionarDiretorioSigi"
        Me.btnSelecionarDiretorioSigi.Size = New System.Drawing.Size(107, 28)
        Me.btnSelecionarDiretorioSigi.TabIndex = 233
        Me.btnSelecionarDiretorioSigi.Text = "Selecionar"
        Me.btnSelecionarDiretorioSigi.UseVisualStyleBackColor = False
        '
        'Label39
        '
        Me.Label39.AutoSize = True
        Me.Label39.Location = New System.Drawing.Point(6, 236)
        Me.Label39.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label39.Name = "Label39"
        Me.Label39.Size = New System.Drawing.Size(125, 17)
        Me.Label39.TabIndex = 231
        Me.Label39.Text = "Diretório Arquivos:"
        '
        'txtUrlSistemaSigi
        '
        Me.txtUrlSistemaSigi.Location = New System.Drawing.Point(159, 168)
        Me.txtUrlSistemaSigi.Margin = New System.Windows.Forms.Padding(4)
        Me.txtUrlSistemaSigi.Name = "txtUrlSistemaSigi"
        Me.txtUrlSistemaSigi.Size = New System.Drawing.Size(504, 22)
        Me.txtUrlSistemaSigi.TabIndex = 230
        '
        'Label38
        '
        Me.Label38.AutoSize = True
        Me.Label38.Location = New System.Drawing.Point(7, 175)
        Me.Label38.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label38.Name = "Label38"
        Me.Label38.Size = New System.Drawing.Size(84, 17)
        Me.Label38.TabIndex = 229
        Me.Label38.Text = "Url Sistema:"
        '
        'txtTokenApiSigi
        '
        Me.txtTokenApiSigi.Location = New System.Drawing.Point(159, 200)
        Me.txtTokenApiSigi.Margin = New System.Windows.Forms.Padding(4)
        Me.txtTokenApiSigi.Name = "txtTokenApiSigi"
        Me.txtTokenApiSigi.Size = New System.Drawing.Size(504, 22)
        Me.txtTokenApiSigi.TabIndex = 228
        '
        'Label37
        '
        Me.Label37.AutoSize = True
        Me.Label37.Location = New System.Drawing.Point(6, 206)
        Me.Label37.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label37.Name = "Label37"
        Me.Label37.Size = New System.Drawing.Size(76, 17)
        Me.Label37.TabIndex = 227
        Me.Label37.Text = "Token Api:"
        '
        'ucConfiguracoesSigiAuryn
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.Label51)
        Me.Controls.Add(Me.Label50)
        Me.Controls.Add(Me.txtIntervaloMinutosAuryn)
        Me.Controls.Add(Me.Label45)
        Me.Controls.Add(Me.txtUrlSistemaAuryn)
        Me.Controls.Add(Me.Label48)
        Me.Controls.Add(Me.txtTokenApiAuryn)
        Me.Controls.Add(Me.Label49)
        Me.Controls.Add(Me.txtDiretorioSigi)
        Me.Controls.Add(Me.btnSelecionarDiretorioSigi)
        Me.Controls.Add(Me.Label39)
        Me.Controls.Add(Me.txtUrlSistemaSigi)
        Me.Controls.Add(Me.Label38)
        Me.Controls.Add(Me.txtTokenApiSigi)
        Me.Controls.Add(Me.Label37)
        Me.Name = "ucConfiguracoesSigiAuryn"
        Me.Size = New System.Drawing.Size(671, 269)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label51 As Label
    Friend WithEvents Label50 As Label
    Friend WithEvents txtIntervaloMinutosAuryn As TextBox
    Friend WithEvents Label45 As Label
    Friend WithEvents txtUrlSistemaAuryn As TextBox
    Friend WithEvents Label48 As Label
    Friend WithEvents txtTokenApiAuryn As TextBox
    Friend WithEvents Label49 As Label
    Friend WithEvents txtDiretorioSigi As TextBox
    Friend WithEvents btnSelecionarDiretorioSigi As Button
    Friend WithEvents Label39 As Label
    Friend WithEvents txtUrlSistemaSigi As TextBox
    Friend WithEvents Label38 As Label
    Friend WithEvents txtTokenApiSigi As TextBox
    Friend WithEvents Label37 As Label
End Class
