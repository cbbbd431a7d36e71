<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmEntrega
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
        Me.txtConferencia = New System.Windows.Forms.TextBox()
        Me.lblConferencia = New System.Windows.Forms.Label()
        Me.lblCodPreVenda = New System.Windows.Forms.Label()
        Me.txtNumeroAtendimento = New System.Windows.Forms.TextBox()
        Me.lblNumeroAtendimento = New System.Windows.Forms.Label()
        Me.dgwItens = New System.Windows.Forms.DataGridView()
        Me.btnConfirmar = New System.Windows.Forms.Button()
        Me.dgwCupons = New System.Windows.Forms.DataGridView()
        CType(Me.dgwItens, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dgwCupons, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'txtConferencia
        '
        Me.txtConferencia.BackColor = System.Drawing.SystemColors.Window
        Me.txtConferencia.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtConferencia.Font = New System.Drawing.Font("Microsoft Sans Serif", 16.0!)
        Me.txtConferencia.Location = New System.Drawing.Point(202, 217)
        Me.txtConferencia.Name = "txtConferencia"
        Me.txtConferencia.Size = New System.Drawing.Size(181, 32)
        Me.txtConferencia.TabIndex = 41
        Me.txtConferencia.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'lblConferencia
        '
        Me.lblConferencia.AutoSize = True
        Me.lblConferencia.Location = New System.Drawing.Point(11, 228)
        Me.lblConferencia.Name = "lblConferencia"
        Me.lblConferencia.Size = New System.Drawing.Size(181, 13)
        Me.lblConferencia.TabIndex = 40
        Me.lblConferencia.Text = "Conferência (Codigo / Codigo Barra):"
        '
        'lblCodPreVenda
        '
        Me.lblCodPreVenda.AutoSize = True
        Me.lblCodPreVenda.Location = New System.Drawing.Point(662, 22)
        Me.lblCodPreVenda.Name = "lblCodPreVenda"
        Me.lblCodPreVenda.Size = New System.Drawing.Size(83, 13)
        Me.lblCodPreVenda.TabIndex = 39
        Me.lblCodPreVenda.Text = "lblCodPreVenda"
        Me.lblCodPreVenda.Visible = False
        '
        'txtNumeroAtendimento
        '
        Me.txtNumeroAtendimento.BackColor = System.Drawing.SystemColors.Window
        Me.txtNumeroAtendimento.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtNumeroAtendimento.Font = New System.Drawing.Font("Microsoft Sans Serif", 16.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtNumeroAtendimento.Location = New System.Drawing.Point(136, 11)
        Me.txtNumeroAtendimento.Name = "txtNumeroAtendimento"
        Me.txtNumeroAtendimento.Size = New System.Drawing.Size(181, 32)
        Me.txtNumeroAtendimento.TabIndex = 38
        Me.txtNumeroAtendimento.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'lblNumeroAtendimento
        '
        Me.lblNumeroAtendimento.AutoSize = True
        Me.lblNumeroAtendimento.Location = New System.Drawing.Point(11, 22)
        Me.lblNumeroAtendimento.Name = "lblNumeroAtendimento"
        Me.lblNumeroAtendimento.Size = New System.Drawing.Size(109, 13)
        Me.lblNumeroAtendimento.TabIndex = 37
        Me.lblNumeroAtendimento.Text = "Número Atendimento:"
        '
        'dgwItens
        '
        Me.dgwItens.AllowUserToAddRows = False
        Me.dgwItens.AllowUserToResizeRows = False
        Me.dgwItens.BackgroundColor = System.Drawing.SystemColors.ButtonFace
        Me.dgwItens.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgwItens.Location = New System.Drawing.Point(12, 253)
        Me.dgwItens.Name = "dgwItens"
        Me.dgwItens.ReadOnly = True
        Me.dgwItens.RowHeadersVisible = False
        Me.dgwItens.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dgwItens.Size = New System.Drawing.Size(866, 266)
        Me.dgwItens.TabIndex = 36
        '
        'btnConfirmar
        '
        Me.btnConfirmar.BackColor = System.Drawing.Color.LawnGreen
        Me.btnConfirmar.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnConfirmar.Location = New System.Drawing.Point(776, 13)
        Me.btnConfirmar.Name = "btnConfirmar"
        Me.btnConfirmar.Size = New System.Drawing.Size(102, 30)
        Me.btnConfirmar.TabIndex = 35
        Me.btnConfirmar.Text = "Confirmar Entrega"
        Me.btnConfirmar.UseVisualStyleBackColor = False
        '
        'dgwCupons
        '
        Me.dgwCupons.AllowUserToAddRows = False
        Me.dgwCupons.AllowUserToResizeRows = False
        Me.dgwCupons.BackgroundColor = System.Drawing.SystemColors.ButtonFace
        Me.dgwCupons.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgwCupons.Location = New System.Drawing.Point(12, 54)
        Me.dgwCupons.Name = "dgwCupons"
        Me.dgwCupons.ReadOnly = True
        Me.dgwCupons.RowHeadersVisible = False
        Me.dgwCupons.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dgwCupons.Size = New System.Drawing.Size(866, 158)
        Me.dgwCupons.TabIndex = 34
        '
        'frmEntrega
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(894, 531)
        Me.Controls.Add(Me.txtConferencia)
        Me.Controls.Add(Me.lblConferencia)
        Me.Controls.Add(Me.lblCodPreVenda)
        Me.Controls.Add(Me.txtNumeroAtendimento)
        Me.Controls.Add(Me.lblNumeroAtendimento)
        Me.Controls.Add(Me.dgwItens)
        Me.Controls.Add(Me.btnConfirmar)
        Me.Controls.Add(Me.dgwCupons)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.KeyPreview = True
        Me.Name = "frmEntrega"
        Me.ShowInTaskbar = False
        Me.Text = "Entrega"
        CType(Me.dgwItens, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dgwCupons, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents txtConferencia As TextBox
    Friend WithEvents lblConferencia As Label
    Friend WithEvents lblCodPreVenda As Label
    Friend WithEvents txtNumeroAtendimento As TextBox
    Friend WithEvents lblNumeroAtendimento As Label
    Friend WithEvents dgwItens As DataGridView
    Friend WithEvents btnConfirmar As Button
    Friend WithEvents dgwCupons As DataGridView
End Class
