<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmConfiguracoes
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmConfiguracoes))
        Me.Label1 = New System.Windows.Forms.Label()
        Me.cmbTipoSincronizador = New System.Windows.Forms.ComboBox()
        Me.tlpStatusPedidosIntegrar = New System.Windows.Forms.ToolTip(Me.components)
        Me.tlpDiasSincronizacao = New System.Windows.Forms.ToolTip(Me.components)
        Me.pnlBotoes = New System.Windows.Forms.Panel()
        Me.btnCancelar = New System.Windows.Forms.Button()
        Me.btnOK = New System.Windows.Forms.Button()
        Me.pnlConfiguracao = New System.Windows.Forms.Panel()
        Me.pnlConfiguracaoWSPDVSQL = New System.Windows.Forms.Panel()
        Me.txtUrlWebServicePDVDSi = New System.Windows.Forms.TextBox()
        Me.lblUrlWSPDVDSI = New System.Windows.Forms.Label()
        Me.txtUrlWebServicePDV = New System.Windows.Forms.TextBox()
        Me.lblUrlWSPDV = New System.Windows.Forms.Label()
        Me.pnlConfiguracaoBancoSQL = New System.Windows.Forms.Panel()
        Me.lblBancoSQL = New System.Windows.Forms.Label()
        Me.txtBancoSQL = New System.Windows.Forms.TextBox()
        Me.lblServidorSQL = New System.Windows.Forms.Label()
        Me.txtServidorSQL = New System.Windows.Forms.TextBox()
        Me.txtSenhaSQL = New System.Windows.Forms.TextBox()
        Me.lblUsuarioSQL = New System.Windows.Forms.Label()
        Me.lblSenhaSQL = New System.Windows.Forms.Label()
        Me.txtUsuarioSQL = New System.Windows.Forms.TextBox()
        Me.FlowLayoutPanel1 = New System.Windows.Forms.FlowLayoutPanel()
        Me.tlpCodigosEmpresasUniagro = New System.Windows.Forms.ToolTip(Me.components)
        Me.tlpCodigosFornecedoresUniagro = New System.Windows.Forms.ToolTip(Me.components)
        Me.pnlBotoes.SuspendLayout()
        Me.pnlConfiguracaoWSPDVSQL.SuspendLayout()
        Me.pnlConfiguracaoBancoSQL.SuspendLayout()
        Me.FlowLayoutPanel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(20, 7)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(101, 13)
        Me.Label1.TabIndex = 120
        Me.Label1.Text = "Tipo Sincronizador: "
        '
        'cmbTipoSincronizador
        '
        Me.cmbTipoSincronizador.FormattingEnabled = True
        Me.cmbTipoSincronizador.Location = New System.Drawing.Point(133, 5)
        Me.cmbTipoSincronizador.Name = "cmbTipoSincronizador"
        Me.cmbTipoSincronizador.Size = New System.Drawing.Size(373, 21)
        Me.cmbTipoSincronizador.TabIndex = 175
        '
        'pnlBotoes
        '
        Me.pnlBotoes.Controls.Add(Me.btnCancelar)
        Me.pnlBotoes.Controls.Add(Me.btnOK)
        Me.pnlBotoes.Location = New System.Drawing.Point(3, 434)
        Me.pnlBotoes.Name = "pnlBotoes"
        Me.pnlBotoes.Size = New System.Drawing.Size(675, 35)
        Me.pnlBotoes.TabIndex = 223
        '
        'btnCancelar
        '
        Me.btnCancelar.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.btnCancelar.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnCancelar.Location = New System.Drawing.Point(186, 6)
        Me.btnCancelar.Name = "btnCancelar"
        Me.btnCancelar.Size = New System.Drawing.Size(75, 23)
        Me.btnCancelar.TabIndex = 209
        Me.btnCancelar.Text = "Cancelar"
        Me.btnCancelar.UseVisualStyleBackColor = False
        '
        'btnOK
        '
        Me.btnOK.BackColor = System.Drawing.Color.FromArgb(CType(CType(2, Byte), Integer), CType(CType(173, Byte), Integer), CType(CType(238, Byte), Integer))
        Me.btnOK.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnOK.Location = New System.Drawing.Point(267, 6)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(75, 23)
        Me.btnOK.TabIndex = 208
        Me.btnOK.Text = "Gravar"
        Me.btnOK.UseVisualStyleBackColor = False
        '
        'pnlConfiguracao
        '
        Me.pnlConfiguracao.BackColor = System.Drawing.SystemColors.Control
        Me.pnlConfiguracao.Location = New System.Drawing.Point(3, 139)
        Me.pnlConfiguracao.Name = "pnlConfiguracao"
        Me.pnlConfiguracao.Size = New System.Drawing.Size(675, 289)
        Me.pnlConfiguracao.TabIndex = 0
        '
        'pnlConfiguracaoWSPDVSQL
        '
        Me.pnlConfiguracaoWSPDVSQL.BackColor = System.Drawing.SystemColors.Control
        Me.pnlConfiguracaoWSPDVSQL.Controls.Add(Me.txtUrlWebServicePDVDSi)
        Me.pnlConfiguracaoWSPDVSQL.Controls.Add(Me.lblUrlWSPDVDSI)
        Me.pnlConfiguracaoWSPDVSQL.Controls.Add(Me.txtUrlWebServicePDV)
        Me.pnlConfiguracaoWSPDVSQL.Controls.Add(Me.lblUrlWSPDV)
        Me.pnlConfiguracaoWSPDVSQL.Location = New System.Drawing.Point(3, 73)
        Me.pnlConfiguracaoWSPDVSQL.Name = "pnlConfiguracaoWSPDVSQL"
        Me.pnlConfiguracaoWSPDVSQL.Size = New System.Drawing.Size(675, 60)
        Me.pnlConfiguracaoWSPDVSQL.TabIndex = 213
        '
        'txtUrlWebServicePDVDSi
        '
        Me.txtUrlWebServicePDVDSi.Location = New System.Drawing.Point(129, 34)
        Me.txtUrlWebServicePDVDSi.Name = "txtUrlWebServicePDVDSi"
        Me.txtUrlWebServicePDVDSi.Size = New System.Drawing.Size(311, 20)
        Me.txtUrlWebServicePDVDSi.TabIndex = 220
        '
        'lblUrlWSPDVDSI
        '
        Me.lblUrlWSPDVDSI.Location = New System.Drawing.Point(22, 39)
        Me.lblUrlWSPDVDSI.Name = "lblUrlWSPDVDSI"
        Me.lblUrlWSPDVDSI.Size = New System.Drawing.Size(95, 13)
        Me.lblUrlWSPDVDSI.TabIndex = 219
        Me.lblUrlWSPDVDSI.Text = "Url WS ALVOLIN :"
        Me.lblUrlWSPDVDSI.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtUrlWebServicePDV
        '
        Me.txtUrlWebServicePDV.Location = New System.Drawing.Point(129, 6)
        Me.txtUrlWebServicePDV.Name = "txtUrlWebServicePDV"
        Me.txtUrlWebServicePDV.Size = New System.Drawing.Size(311, 20)
        Me.txtUrlWebServicePDV.TabIndex = 218
        '
        'lblUrlWSPDV
        '
        Me.lblUrlWSPDV.Location = New System.Drawing.Point(22, 8)
        Me.lblUrlWSPDV.Name = "lblUrlWSPDV"
        Me.lblUrlWSPDV.Size = New System.Drawing.Size(95, 13)
        Me.lblUrlWSPDV.TabIndex = 217
        Me.lblUrlWSPDV.Text = "Url WS PDV:"
        Me.lblUrlWSPDV.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'pnlConfiguracaoBancoSQL
        '
        Me.pnlConfiguracaoBancoSQL.BackColor = System.Drawing.SystemColors.Control
        Me.pnlConfiguracaoBancoSQL.Controls.Add(Me.lblBancoSQL)
        Me.pnlConfiguracaoBancoSQL.Controls.Add(Me.txtBancoSQL)
        Me.pnlConfiguracaoBancoSQL.Controls.Add(Me.lblServidorSQL)
        Me.pnlConfiguracaoBancoSQL.Controls.Add(Me.txtServidorSQL)
        Me.pnlConfiguracaoBancoSQL.Controls.Add(Me.txtSenhaSQL)
        Me.pnlConfiguracaoBancoSQL.Controls.Add(Me.lblUsuarioSQL)
        Me.pnlConfiguracaoBancoSQL.Controls.Add(Me.lblSenhaSQL)
        Me.pnlConfiguracaoBancoSQL.Controls.Add(Me.txtUsuarioSQL)
        Me.pnlConfiguracaoBancoSQL.Location = New System.Drawing.Point(3, 3)
        Me.pnlConfiguracaoBancoSQL.Name = "pnlConfiguracaoBancoSQL"
        Me.pnlConfiguracaoBancoSQL.Size = New System.Drawing.Size(675, 64)
        Me.pnlConfiguracaoBancoSQL.TabIndex = 200
        '
        'lblBancoSQL
        '
        Me.lblBancoSQL.Location = New System.Drawing.Point(264, 6)
        Me.lblBancoSQL.Name = "lblBancoSQL"
        Me.lblBancoSQL.Size = New System.Drawing.Size(61, 13)
        Me.lblBancoSQL.TabIndex = 209
        Me.lblBancoSQL.Text = "Banco:"
        Me.lblBancoSQL.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtBancoSQL
        '
        Me.txtBancoSQL.Location = New System.Drawing.Point(331, 4)
        Me.txtBancoSQL.Name = "txtBancoSQL"
        Me.txtBancoSQL.Size = New System.Drawing.Size(106, 20)
        Me.txtBancoSQL.TabIndex = 210
        '
        'lblServidorSQL
        '
        Me.lblServidorSQL.Location = New System.Drawing.Point(53, 10)
        Me.lblServidorSQL.Name = "lblServidorSQL"
        Me.lblServidorSQL.Size = New System.Drawing.Size(64, 13)
        Me.lblServidorSQL.TabIndex = 211
        Me.lblServidorSQL.Text = "Servidor:"
        Me.lblServidorSQL.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtServidorSQL
        '
        Me.txtServidorSQL.Location = New System.Drawing.Point(129, 6)
        Me.txtServidorSQL.Name = "txtServidorSQL"
        Me.txtServidorSQL.Size = New System.Drawing.Size(93, 20)
        Me.txtServidorSQL.TabIndex = 212
        '
        'txtSenhaSQL
        '
        Me.txtSenhaSQL.Location = New System.Drawing.Point(331, 32)
        Me.txtSenhaSQL.Name = "txtSenhaSQL"
        Me.txtSenhaSQL.Size = New System.Drawing.Size(106, 20)
        Me.txtSenhaSQL.TabIndex = 216
        '
        'lblUsuarioSQL
        '
        Me.lblUsuarioSQL.Location = New System.Drawing.Point(53, 37)
        Me.lblUsuarioSQL.Name = "lblUsuarioSQL"
        Me.lblUsuarioSQL.Size = New System.Drawing.Size(64, 13)
        Me.lblUsuarioSQL.TabIndex = 213
        Me.lblUsuarioSQL.Text = "Usuário:"
        Me.lblUsuarioSQL.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblSenhaSQL
        '
        Me.lblSenhaSQL.Location = New System.Drawing.Point(267, 34)
        Me.lblSenhaSQL.Name = "lblSenhaSQL"
        Me.lblSenhaSQL.Size = New System.Drawing.Size(58, 13)
        Me.lblSenhaSQL.TabIndex = 215
        Me.lblSenhaSQL.Text = "Senha:"
        Me.lblSenhaSQL.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtUsuarioSQL
        '
        Me.txtUsuarioSQL.Location = New System.Drawing.Point(129, 32)
        Me.txtUsuarioSQL.Name = "txtUsuarioSQL"
        Me.txtUsuarioSQL.Size = New System.Drawing.Size(93, 20)
        Me.txtUsuarioSQL.TabIndex = 214
        '
        'FlowLayoutPanel1
        '
        Me.FlowLayoutPanel1.Controls.Add(Me.pnlConfiguracaoBancoSQL)
        Me.FlowLayoutPanel1.Controls.Add(Me.pnlConfiguracaoWSPDVSQL)
        Me.FlowLayoutPanel1.Controls.Add(Me.pnlConfiguracao)
        Me.FlowLayoutPanel1.Controls.Add(Me.pnlBotoes)
        Me.FlowLayoutPanel1.FlowDirection = System.Windows.Forms.FlowDirection.TopDown
        Me.FlowLayoutPanel1.Location = New System.Drawing.Point(1, 32)
        Me.FlowLayoutPanel1.Name = "FlowLayoutPanel1"
        Me.FlowLayoutPanel1.Size = New System.Drawing.Size(689, 481)
        Me.FlowLayoutPanel1.TabIndex = 179
        '
        'frmConfiguracoes
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.ClientSize = New System.Drawing.Size(702, 513)
        Me.Controls.Add(Me.FlowLayoutPanel1)
        Me.Controls.Add(Me.cmbTipoSincronizador)
        Me.Controls.Add(Me.Label1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmConfiguracoes"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Configurações"
        Me.pnlBotoes.ResumeLayout(False)
        Me.pnlConfiguracaoWSPDVSQL.ResumeLayout(False)
        Me.pnlConfiguracaoWSPDVSQL.PerformLayout()
        Me.pnlConfiguracaoBancoSQL.ResumeLayout(False)
        Me.pnlConfiguracaoBancoSQL.PerformLayout()
        Me.FlowLayoutPanel1.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents Label1 As Label
    Friend WithEvents cmbTipoSincronizador As ComboBox
    Friend WithEvents tlpStatusPedidosIntegrar As ToolTip
    Friend WithEvents tlpDiasSincronizacao As ToolTip
    Friend WithEvents pnlBotoes As Panel
    Friend WithEvents btnCancelar As Button
    Friend WithEvents btnOK As Button
    Friend WithEvents pnlConfiguracao As Panel
    Friend WithEvents pnlConfiguracaoWSPDVSQL As Panel
    Friend WithEvents txtUrlWebServicePDVDSi As TextBox
    Friend WithEvents lblUrlWSPDVDSI As Label
    Friend WithEvents txtUrlWebServicePDV As TextBox
    Friend WithEvents lblUrlWSPDV As Label
    Friend WithEvents pnlConfiguracaoBancoSQL As Panel
    Friend WithEvents lblBancoSQL As Label
    Friend WithEvents txtBancoSQL As TextBox
    Friend WithEvents lblServidorSQL As Label
    Friend WithEvents txtServidorSQL As TextBox
    Friend WithEvents txtSenhaSQL As TextBox
    Friend WithEvents lblUsuarioSQL As Label
    Friend WithEvents lblSenhaSQL As Label
    Friend WithEvents txtUsuarioSQL As TextBox
    Friend WithEvents FlowLayoutPanel1 As FlowLayoutPanel
    Friend WithEvents tlpCodigosEmpresasUniagro As ToolTip
    Friend WithEvents tlpCodigosFornecedoresUniagro As ToolTip
End Class
