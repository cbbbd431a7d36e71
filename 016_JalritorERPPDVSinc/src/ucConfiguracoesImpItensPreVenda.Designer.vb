<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ucConfiguracoesImpItensPreVenda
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
        Me.txtCodUsuarioImpItensPreVenda = New System.Windows.Forms.TextBox()
        Me.Label35 = New System.Windows.Forms.Label()
        Me.txtCodTabelaPrecoImpItensPreVenda = New System.Windows.Forms.TextBox()
        Me.Label36 = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'txtCodUsuarioImpItensPreVenda
        '
        Me.txtCodUsuarioImpItensPreVenda.Location = New System.Drawing.Point(167, 4)
        Me.txtCodUsuarioImpItensPreVenda.Margin = New System.Windows.Forms.Padding(4)
        Me.txtCodUsuarioImpItensPreVenda.Name = "txtCodUsuarioImpItensPreVenda"
        Me.txtCodUsuarioImpItensPreVenda.Size = New System.Drawing.Size(99, 22)
        Me.txtCodUsuarioImpItensPreVenda.TabIndex = 216
        '
        'Label35
        '
        Me.Label35.AutoSize = True
        Me.Label35.Location = New System.Drawing.Point(6, 7)
        Me.Label35.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label35.Name = "Label35"
        Me.Label35.Size = New System.Drawing.Size(129, 17)
        Me.Label35.TabIndex = 215
        Me.Label35.Text = "Código do Usuário:"
        '
        'txtCodTabelaPrecoImpItensPreVenda
        '
        Me.txtCodTabelaPrecoImpItensPreVenda.Location = New System.Drawing.Point(504, 4)
        Me.txtCodTabelaPrecoImpItensPreVenda.Margin = New System.Windows.Forms.Padding(4)
        Me.txtCodTabelaPrecoImpItensPreVenda.Name = "txtCodTabelaPrecoImpItensPreVenda"
        Me.txtCodTabelaPrecoImpItensPreVenda.Size = New System.Drawing.Size(99, 22)
        Me.txtCodTabelaPrecoImpItensPreVenda.TabIndex = 214
        '
        'Label36
        '
        Me.Label36.AutoSize = True
        Me.Label36.Location = New System.Drawing.Point(330, 7)
        Me.Label36.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label36.Name = "Label36"
        Me.Label36.Size = New System.Drawing.Size(165, 17)
        Me.Label36.TabIndex = 213
        Me.Label36.Text = "Código Tabela de Preço:"
        '
        'ucConfiguracoesImpItensPreVenda
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.txtCodUsuarioImpItensPreVenda)
        Me.Controls.Add(Me.Label35)
        Me.Controls.Add(Me.txtCodTabelaPrecoImpItensPreVenda)
        Me.Controls.Add(Me.Label36)
        Me.Name = "ucConfiguracoesImpItensPreVenda"
        Me.Size = New System.Drawing.Size(611, 34)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents txtCodUsuarioImpItensPreVenda As TextBox
    Friend WithEvents Label35 As Label
    Friend WithEvents txtCodTabelaPrecoImpItensPreVenda As TextBox
    Friend WithEvents Label36 As Label
End Class
