<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ucConfiguracoesTELTENIX
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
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
        Me.txtValorCreditoTELTENIX = New System.Windows.Forms.TextBox()
        Me.Label52 = New System.Windows.Forms.Label()
        Me.txtDiretorioSalvarTELTENIX = New System.Windows.Forms.TextBox()
        Me.btnSelecionarDiretorioTELTENIX = New System.Windows.Forms.Button()
        Me.Label53 = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'txtValorCreditoTELTENIX
        '
        Me.txtValorCreditoTELTENIX.Location = New System.Drawing.Point(166, 36)
        Me.txtValorCreditoTELTENIX.Margin = New System.Windows.Forms.Padding(4)
        Me.txtValorCreditoTELTENIX.Name = "txtValorCreditoTELTENIX"
        Me.txtValorCreditoTELTENIX.Size = New System.Drawing.Size(145, 22)
        Me.txtValorCreditoTELTENIX.TabIndex = 199
        '
        'Label52
        '
        Me.Label52.AutoSize = True
        Me.Label52.Location = New System.Drawing.Point(5, 42)
        Me.Label52.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label52.Name = "Label52"
        Me.Label52.Size = New System.Drawing.Size(146, 17)
        Me.Label52.TabIndex = 198
        Me.Label52.Text = "Valor de Crédito (R$):"
        '
        'txtDiretorioSalvarTELTENIX
        '
        Me.txtDiretorioSalvarTELTENIX.Location = New System.Drawing.Point(166, 4)
        Me.txtDiretorioSalvarTELTENIX.Margin = New System.Windows.Forms.Padding(4)
        Me.txtDiretorioSalvarTELTENIX.Name = "txtDiretorioSalvarTELTENIX"
        Me.txtDiretorioSalvarTELTENIX.Size = New System.Drawing.Size(381, 22)
        Me.txtDiretorioSalvarTELTENIX.TabIndex = 196
        '
        'btnSelecionarDiretorioTELTENIX
        '
        Me.btnSelecionarDiretorioTELTENIX.BackColor = System.Drawing.Color.FromArgb(CType(CType(2, Byte), Integer), CType(CType(173, Byte), Integer), CType(CType(238, Byte), Integer))
        Me.btnSelecionarDiretorioTELTENIX.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnSelecionarDiretorioTELTENIX.Location = New System.Drawing.Point(557, 1)
        Me.btnSelecionarDiretorioTELTENIX.Margin = New System.Windows.Forms.Padding(4)
        Me.btnSelecionarDiretorioTELTENIX.Name = "btnSelecionarDiretorioTELTENIX"
        Me.btnSelecionarDiretorioTELTENIX.Size = New System.Drawing.Size(107, 28)
        Me.btnSelecionarDiretorioTELTENIX.TabIndex = 197
        Me.btnSelecionarDiretorioTELTENIX.Text = "Selecionar"
        Me.btnSelecionarDiretorioTELTENIX.UseVisualStyleBackColor = False
        '
        'Label53
        '
        Me.Label53.AutoSize = True
        Me.Label53.Location = New System.Drawing.Point(5, 7)
        Me.Label53.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label53.Name = "Label53"
        Me.Label53.Size = New System.Drawing.Size(110, 17)
        Me.Label53.TabIndex = 195
        Me.Label53.Text = "Diretório Salvar:"
        '
        'ucConfiguracoesTELTENIX
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.txtValorCreditoTELTENIX)
        Me.Controls.Add(Me.Label52)
        Me.Controls.Add(Me.txtDiretorioSalvarTELTENIX)
        Me.Controls.Add(Me.btnSelecionarDiretorioTELTENIX)
        Me.Controls.Add(Me.Label53)
        Me.Name = "ucConfiguracoesTELTENIX"
        Me.Size = New System.Drawing.Size(671, 63)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents txtValorCreditoTELTENIX As TextBox
    Friend WithEvents Label52 As Label
    Friend WithEvents txtDiretorioSalvarTELTENIX As TextBox
    Friend WithEvents btnSelecionarDiretorioTELTENIX As Button
    Friend WithEvents Label53 As Label
End Class
