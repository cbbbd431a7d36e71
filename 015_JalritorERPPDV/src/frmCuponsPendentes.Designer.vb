<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmCuponsPendentes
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
        Me.txtNumeroAtendimento = New System.Windows.Forms.TextBox()
        Me.lblNumeroAtendimento = New System.Windows.Forms.Label()
        Me.btnExcluir = New System.Windows.Forms.Button()
        Me.dgwCupons = New System.Windows.Forms.DataGridView()
        Me.txtDescricaoClientes = New System.Windows.Forms.TextBox()
        Me.txtCodClientes = New System.Windows.Forms.TextBox()
        Me.lblClienteCadastrado = New System.Windows.Forms.Label()
        Me.btnProcuraClientes = New System.Windows.Forms.Button()
        CType(Me.dgwCupons, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'txtNumeroAtendimento
        '
        Me.txtNumeroAtendimento.BackColor = System.Drawing.SystemColors.Window
        Me.txtNumeroAtendimento.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtNumeroAtendimento.Font = New System.Drawing.Font("Microsoft Sans Serif", 16.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtNumeroAtendimento.Location = New System.Drawing.Point(129, 329)
        Me.txtNumeroAtendimento.Name = "txtNumeroAtendimento"
        Me.txtNumeroAtendimento.Size = New System.Drawing.Size(181, 32)
        Me.txtNumeroAtendimento.TabIndex = 32
        Me.txtNumeroAtendimento.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'lblNumeroAtendimento
        '
        Me.lblNumeroAtendimento.AutoSize = True
        Me.lblNumeroAtendimento.Location = New System.Drawing.Point(9, 340)
        Me.lblNumeroAtendimento.Name = "lblNumeroAtendimento"
        Me.lblNumeroAtendimento.Size = New System.Drawing.Size(109, 13)
        Me.lblNumeroAtendimento.TabIndex = 31
        Me.lblNumeroAtendimento.Text = "Número Atendimento:"
        '
        'btnExcluir
        '
        Me.btnExcluir.BackColor = System.Drawing.Color.LawnGreen
        Me.btnExcluir.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnExcluir.Location = New System.Drawing.Point(830, 331)
        Me.btnExcluir.Name = "btnExcluir"
        Me.btnExcluir.Size = New System.Drawing.Size(102, 30)
        Me.btnExcluir.TabIndex = 30
        Me.btnExcluir.Text = "Excluir Venda"
        Me.btnExcluir.UseVisualStyleBackColor = False
        '
        'dgwCupons
        '
        Me.dgwCupons.AllowUserToResizeRows = False
        Me.dgwCupons.BackgroundColor = System.Drawing.SystemColors.ButtonFace
        Me.dgwCupons.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgwCupons.Location = New System.Drawing.Point(12, 15)
        Me.dgwCupons.Name = "dgwCupons"
        Me.dgwCupons.ReadOnly = True
        Me.dgwCupons.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dgwCupons.Size = New System.Drawing.Size(920, 308)
        Me.dgwCupons.TabIndex = 29
        '
        'txtDescricaoClientes
        '
        Me.txtDescricaoClientes.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtDescricaoClientes.Location = New System.Drawing.Point(504, 333)
        Me.txtDescricaoClientes.Name = "txtDescricaoClientes"
        Me.txtDescricaoClientes.Size = New System.Drawing.Size(223, 20)
        Me.txtDescricaoClientes.TabIndex = 35
        '
        'txtCodClientes
        '
        Me.txtCodClientes.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtCodClientes.Location = New System.Drawing.Point(440, 333)
        Me.txtCodClientes.Name = "txtCodClientes"
        Me.txtCodClientes.Size = New System.Drawing.Size(58, 20)
        Me.txtCodClientes.TabIndex = 34
        '
        'lblClienteCadastrado
        '
        Me.lblClienteCadastrado.AutoSize = True
        Me.lblClienteCadastrado.Location = New System.Drawing.Point(392, 335)
        Me.lblClienteCadastrado.Name = "lblClienteCadastrado"
        Me.lblClienteCadastrado.Size = New System.Drawing.Size(42, 13)
        Me.lblClienteCadastrado.TabIndex = 33
        Me.lblClienteCadastrado.Text = "Cliente:"
        '
        'btnProcuraClientes
        '
        Me.btnProcuraClientes.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnProcuraClientes.Location = New System.Drawing.Point(733, 331)
        Me.btnProcuraClientes.Name = "btnProcuraClientes"
        Me.btnProcuraClientes.Size = New System.Drawing.Size(49, 24)
        Me.btnProcuraClientes.TabIndex = 36
        Me.btnProcuraClientes.Text = "... [F3]"
        Me.btnProcuraClientes.UseVisualStyleBackColor = True
        '
        'frmCuponsPendentes
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(944, 369)
        Me.Controls.Add(Me.btnProcuraClientes)
        Me.Controls.Add(Me.txtDescricaoClientes)
        Me.Controls.Add(Me.txtCodClientes)
        Me.Controls.Add(Me.lblClienteCadastrado)
        Me.Controls.Add(Me.txtNumeroAtendimento)
        Me.Controls.Add(Me.lblNumeroAtendimento)
        Me.Controls.Add(Me.btnExcluir)
        Me.Controls.Add(Me.dgwCupons)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.KeyPreview = True
        Me.Name = "frmCuponsPendentes"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Cupons Pendentes"
        CType(Me.dgwCupons, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents txtNumeroAtendimento As TextBox
    Friend WithEvents lblNumeroAtendimento As Label
    Friend WithEvents btnExcluir As Button
    Friend WithEvents dgwCupons As DataGridView
    Friend WithEvents txtDescricaoClientes As TextBox
    Friend WithEvents txtCodClientes As TextBox
    Friend WithEvents lblClienteCadastrado As Label
    Friend WithEvents btnProcuraClientes As Button
End Class
