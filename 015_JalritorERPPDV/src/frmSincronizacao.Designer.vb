<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSincronizacao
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
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.chkDetalheLote = New System.Windows.Forms.CheckBox()
        Me.chkGrupos = New System.Windows.Forms.CheckBox()
        Me.chkConfiguradorGeral = New System.Windows.Forms.CheckBox()
        Me.chkRegrasPromocoes = New System.Windows.Forms.CheckBox()
        Me.chkGrades = New System.Windows.Forms.CheckBox()
        Me.chkEmpresa = New System.Windows.Forms.CheckBox()
        Me.chkBancos = New System.Windows.Forms.CheckBox()
        Me.btnIniciarRecebimento = New System.Windows.Forms.Button()
        Me.chkCodigosBarra = New System.Windows.Forms.CheckBox()
        Me.chkClientes = New System.Windows.Forms.CheckBox()
        Me.chkFuncionarios = New System.Windows.Forms.CheckBox()
        Me.chkNaturezasOperacao = New System.Windows.Forms.CheckBox()
        Me.chkProdutos = New System.Windows.Forms.CheckBox()
        Me.chkEstoques = New System.Windows.Forms.CheckBox()
        Me.chkPrecos = New System.Windows.Forms.CheckBox()
        Me.chkCidades = New System.Windows.Forms.CheckBox()
        Me.TabPage2 = New System.Windows.Forms.TabPage()
        Me.lblCaixasPendentesFechamento = New System.Windows.Forms.Label()
        Me.lblCaixasCegoPendentes = New System.Windows.Forms.Label()
        Me.lblCaixasLancamentosPendentes = New System.Windows.Forms.Label()
        Me.lblCaixasPendentes = New System.Windows.Forms.Label()
        Me.chkApagarEncontradosNoServidor = New System.Windows.Forms.CheckBox()
        Me.lblVendasPendentes = New System.Windows.Forms.Label()
        Me.btnEnvio = New System.Windows.Forms.Button()
        Me.txtLog = New System.Windows.Forms.TextBox()
        Me.lblVendasCanceladasPendentes = New System.Windows.Forms.Label()
        Me.TabControl1.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.TabPage2.SuspendLayout()
        Me.SuspendLayout()
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.TabPage1)
        Me.TabControl1.Controls.Add(Me.TabPage2)
        Me.TabControl1.Location = New System.Drawing.Point(2, 5)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(527, 164)
        Me.TabControl1.TabIndex = 11
        '
        'TabPage1
        '
        Me.TabPage1.Controls.Add(Me.chkDetalheLote)
        Me.TabPage1.Controls.Add(Me.chkGrupos)
        Me.TabPage1.Controls.Add(Me.chkConfiguradorGeral)
        Me.TabPage1.Controls.Add(Me.chkRegrasPromocoes)
        Me.TabPage1.Controls.Add(Me.chkGrades)
        Me.TabPage1.Controls.Add(Me.chkEmpresa)
        Me.TabPage1.Controls.Add(Me.chkBancos)
        Me.TabPage1.Controls.Add(Me.btnIniciarRecebimento)
        Me.TabPage1.Controls.Add(Me.chkCodigosBarra)
        Me.TabPage1.Controls.Add(Me.chkClientes)
        Me.TabPage1.Controls.Add(Me.chkFuncionarios)
        Me.TabPage1.Controls.Add(Me.chkNaturezasOperacao)
        Me.TabPage1.Controls.Add(Me.chkProdutos)
        Me.TabPage1.Controls.Add(Me.chkEstoques)
        Me.TabPage1.Controls.Add(Me.chkPrecos)
        Me.TabPage1.Controls.Add(Me.chkCidades)
        Me.TabPage1.Location = New System.Drawing.Point(4, 22)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage1.Size = New System.Drawing.Size(519, 138)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "Recebimento"
        Me.TabPage1.UseVisualStyleBackColor = True
        '
        'chkDetalheLote
        '
        Me.chkDetalheLote.AutoSize = True
        Me.chkDetalheLote.Checked = True
        Me.chkDetalheLote.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkDetalheLote.Location = New System.Drawing.Point(431, 29)
        Me.chkDetalheLote.Name = "chkDetalheLote"
        Me.chkDetalheLote.Size = New System.Drawing.Size(87, 17)
        Me.chkDetalheLote.TabIndex = 23
        Me.chkDetalheLote.Text = "Detalhe Lote"
        Me.chkDetalheLote.UseVisualStyleBackColor = True
        '
        'chkGrupos
        '
        Me.chkGrupos.AutoSize = True
        Me.chkGrupos.Checked = True
        Me.chkGrupos.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkGrupos.Location = New System.Drawing.Point(228, 6)
        Me.chkGrupos.Name = "chkGrupos"
        Me.chkGrupos.Size = New System.Drawing.Size(60, 17)
        Me.chkGrupos.TabIndex = 22
        Me.chkGrupos.Text = "Grupos"
        Me.chkGrupos.UseVisualStyleBackColor = True
        '
        'chkConfiguradorGeral
        '
        Me.chkConfiguradorGeral.AutoSize = True
        Me.chkConfiguradorGeral.Checked = True
        Me.chkConfiguradorGeral.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkConfiguradorGeral.Location = New System.Drawing.Point(313, 29)
        Me.chkConfiguradorGeral.Name = "chkConfiguradorGeral"
        Me.chkConfiguradorGeral.Size = New System.Drawing.Size(114, 17)
        Me.chkConfiguradorGeral.TabIndex = 20
        Me.chkConfiguradorGeral.Text = "Configurador Geral"
        Me.chkConfiguradorGeral.UseVisualStyleBackColor = True
        '
        'chkRegrasPromocoes
        '
        Me.chkRegrasPromocoes.AutoSize = True
        Me.chkRegrasPromocoes.Checked = True
        Me.chkRegrasPromocoes.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkRegrasPromocoes.Location = New System.Drawing.Point(313, 52)
        Me.chkRegrasPromocoes.Name = "chkRegrasPromocoes"
        Me.chkRegrasPromocoes.Size = New System.Drawing.Size(116, 17)
        Me.chkRegrasPromocoes.TabIndex = 19
        Me.chkRegrasPromocoes.Text = "Regras Promoções"
        Me.chkRegrasPromocoes.UseVisualStyleBackColor = True
        '
        'chkGrades
        '
        Me.chkGrades.AutoSize = True
        Me.chkGrades.Checked = True
        Me.chkGrades.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkGrades.Location = New System.Drawing.Point(431, 6)
        Me.chkGrades.Name = "chkGrades"
        Me.chkGrades.Size = New System.Drawing.Size(60, 17)
        Me.chkGrades.TabIndex = 17
        Me.chkGrades.Text = "Grades"
        Me.chkGrades.UseVisualStyleBackColor = True
        '
        'chkEmpresa
        '
        Me.chkEmpresa.AutoSize = True
        Me.chkEmpresa.Checked = True
        Me.chkEmpresa.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkEmpresa.Location = New System.Drawing.Point(3, 6)
        Me.chkEmpresa.Name = "chkEmpresa"
        Me.chkEmpresa.Size = New System.Drawing.Size(67, 17)
        Me.chkEmpresa.TabIndex = 16
        Me.chkEmpresa.Text = "Empresa"
        Me.chkEmpresa.UseVisualStyleBackColor = True
        '
        'chkBancos
        '
        Me.chkBancos.AutoSize = True
        Me.chkBancos.Checked = True
        Me.chkBancos.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkBancos.Location = New System.Drawing.Point(95, 52)
        Me.chkBancos.Name = "chkBancos"
        Me.chkBancos.Size = New System.Drawing.Size(62, 17)
        Me.chkBancos.TabIndex = 15
        Me.chkBancos.Text = "Bancos"
        Me.chkBancos.UseVisualStyleBackColor = True
        '
        'btnIniciarRecebimento
        '
        Me.btnIniciarRecebimento.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnIniciarRecebimento.Location = New System.Drawing.Point(200, 103)
        Me.btnIniciarRecebimento.Name = "btnIniciarRecebimento"
        Me.btnIniciarRecebimento.Size = New System.Drawing.Size(94, 29)
        Me.btnIniciarRecebimento.TabIndex = 11
        Me.btnIniciarRecebimento.Text = "Iniciar"
        Me.btnIniciarRecebimento.UseVisualStyleBackColor = True
        '
        'chkCodigosBarra
        '
        Me.chkCodigosBarra.AutoSize = True
        Me.chkCodigosBarra.Checked = True
        Me.chkCodigosBarra.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkCodigosBarra.Location = New System.Drawing.Point(313, 6)
        Me.chkCodigosBarra.Name = "chkCodigosBarra"
        Me.chkCodigosBarra.Size = New System.Drawing.Size(112, 17)
        Me.chkCodigosBarra.TabIndex = 9
        Me.chkCodigosBarra.Text = "Códigos de Barras"
        Me.chkCodigosBarra.UseVisualStyleBackColor = True
        '
        'chkClientes
        '
        Me.chkClientes.AutoSize = True
        Me.chkClientes.Checked = True
        Me.chkClientes.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkClientes.Location = New System.Drawing.Point(3, 52)
        Me.chkClientes.Name = "chkClientes"
        Me.chkClientes.Size = New System.Drawing.Size(63, 17)
        Me.chkClientes.TabIndex = 8
        Me.chkClientes.Text = "Clientes"
        Me.chkClientes.UseVisualStyleBackColor = True
        '
        'chkFuncionarios
        '
        Me.chkFuncionarios.AutoSize = True
        Me.chkFuncionarios.Checked = True
        Me.chkFuncionarios.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkFuncionarios.Location = New System.Drawing.Point(95, 6)
        Me.chkFuncionarios.Name = "chkFuncionarios"
        Me.chkFuncionarios.Size = New System.Drawing.Size(86, 17)
        Me.chkFuncionarios.TabIndex = 6
        Me.chkFuncionarios.Text = "Funcionários"
        Me.chkFuncionarios.UseVisualStyleBackColor = True
        '
        'chkNaturezasOperacao
        '
        Me.chkNaturezasOperacao.AutoSize = True
        Me.chkNaturezasOperacao.Checked = True
        Me.chkNaturezasOperacao.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkNaturezasOperacao.Location = New System.Drawing.Point(95, 29)
        Me.chkNaturezasOperacao.Name = "chkNaturezasOperacao"
        Me.chkNaturezasOperacao.Size = New System.Drawing.Size(119, 17)
        Me.chkNaturezasOperacao.TabIndex = 4
        Me.chkNaturezasOperacao.Text = "Natureza Operação"
        Me.chkNaturezasOperacao.UseVisualStyleBackColor = True
        '
        'chkProdutos
        '
        Me.chkProdutos.AutoSize = True
        Me.chkProdutos.Checked = True
        Me.chkProdutos.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkProdutos.Location = New System.Drawing.Point(228, 29)
        Me.chkProdutos.Name = "chkProdutos"
        Me.chkProdutos.Size = New System.Drawing.Size(68, 17)
        Me.chkProdutos.TabIndex = 3
        Me.chkProdutos.Text = "Produtos"
        Me.chkProdutos.UseVisualStyleBackColor = True
        '
        'chkEstoques
        '
        Me.chkEstoques.AutoSize = True
        Me.chkEstoques.Checked = True
        Me.chkEstoques.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkEstoques.Location = New System.Drawing.Point(431, 52)
        Me.chkEstoques.Name = "chkEstoques"
        Me.chkEstoques.Size = New System.Drawing.Size(70, 17)
        Me.chkEstoques.TabIndex = 2
        Me.chkEstoques.Text = "Estoques"
        Me.chkEstoques.UseVisualStyleBackColor = True
        '
        'chkPrecos
        '
        Me.chkPrecos.AutoSize = True
        Me.chkPrecos.Checked = True
        Me.chkPrecos.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkPrecos.Location = New System.Drawing.Point(228, 52)
        Me.chkPrecos.Name = "chkPrecos"
        Me.chkPrecos.Size = New System.Drawing.Size(59, 17)
        Me.chkPrecos.TabIndex = 1
        Me.chkPrecos.Text = "Preços"
        Me.chkPrecos.UseVisualStyleBackColor = True
        '
        'chkCidades
        '
        Me.chkCidades.AutoSize = True
        Me.chkCidades.Checked = True
        Me.chkCidades.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkCidades.Location = New System.Drawing.Point(3, 29)
        Me.chkCidades.Name = "chkCidades"
        Me.chkCidades.Size = New System.Drawing.Size(64, 17)
        Me.chkCidades.TabIndex = 0
        Me.chkCidades.Text = "Cidades"
        Me.chkCidades.UseVisualStyleBackColor = True
        '
        'TabPage2
        '
        Me.TabPage2.Controls.Add(Me.lblVendasCanceladasPendentes)
        Me.TabPage2.Controls.Add(Me.lblCaixasPendentesFechamento)
        Me.TabPage2.Controls.Add(Me.lblCaixasCegoPendentes)
        Me.TabPage2.Controls.Add(Me.lblCaixasLancamentosPendentes)
        Me.TabPage2.Controls.Add(Me.lblCaixasPendentes)
        Me.TabPage2.Controls.Add(Me.chkApagarEncontradosNoServidor)
        Me.TabPage2.Controls.Add(Me.lblVendasPendentes)
        Me.TabPage2.Controls.Add(Me.btnEnvio)
        Me.TabPage2.Location = New System.Drawing.Point(4, 22)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage2.Size = New System.Drawing.Size(519, 138)
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.Text = "Envio"
        Me.TabPage2.UseVisualStyleBackColor = True
        '
        'lblCaixasPendentesFechamento
        '
        Me.lblCaixasPendentesFechamento.AutoSize = True
        Me.lblCaixasPendentesFechamento.Location = New System.Drawing.Point(3, 117)
        Me.lblCaixasPendentesFechamento.Name = "lblCaixasPendentesFechamento"
        Me.lblCaixasPendentesFechamento.Size = New System.Drawing.Size(158, 13)
        Me.lblCaixasPendentesFechamento.TabIndex = 18
        Me.lblCaixasPendentesFechamento.Text = "lblCaixasPendentesFechamento"
        '
        'lblCaixasCegoPendentes
        '
        Me.lblCaixasCegoPendentes.AutoSize = True
        Me.lblCaixasCegoPendentes.Location = New System.Drawing.Point(3, 96)
        Me.lblCaixasCegoPendentes.Name = "lblCaixasCegoPendentes"
        Me.lblCaixasCegoPendentes.Size = New System.Drawing.Size(124, 13)
        Me.lblCaixasCegoPendentes.TabIndex = 17
        Me.lblCaixasCegoPendentes.Text = "lblCaixasCegoPendentes"
        '
        'lblCaixasLancamentosPendentes
        '
        Me.lblCaixasLancamentosPendentes.AutoSize = True
        Me.lblCaixasLancamentosPendentes.Location = New System.Drawing.Point(3, 76)
        Me.lblCaixasLancamentosPendentes.Name = "lblCaixasLancamentosPendentes"
        Me.lblCaixasLancamentosPendentes.Size = New System.Drawing.Size(163, 13)
        Me.lblCaixasLancamentosPendentes.TabIndex = 16
        Me.lblCaixasLancamentosPendentes.Text = "lblCaixasLancamentosPendentes"
        '
        'lblCaixasPendentes
        '
        Me.lblCaixasPendentes.AutoSize = True
        Me.lblCaixasPendentes.Location = New System.Drawing.Point(3, 55)
        Me.lblCaixasPendentes.Name = "lblCaixasPendentes"
        Me.lblCaixasPendentes.Size = New System.Drawing.Size(99, 13)
        Me.lblCaixasPendentes.TabIndex = 15
        Me.lblCaixasPendentes.Text = "lblCaixasPendentes"
        '
        'chkApagarEncontradosNoServidor
        '
        Me.chkApagarEncontradosNoServidor.AutoSize = True
        Me.chkApagarEncontradosNoServidor.Location = New System.Drawing.Point(296, 12)
        Me.chkApagarEncontradosNoServidor.Name = "chkApagarEncontradosNoServidor"
        Me.chkApagarEncontradosNoServidor.Size = New System.Drawing.Size(233, 17)
        Me.chkApagarEncontradosNoServidor.TabIndex = 14
        Me.chkApagarEncontradosNoServidor.Text = "Apagar Cupons Já Encontrados no Servidor"
        Me.chkApagarEncontradosNoServidor.UseVisualStyleBackColor = True
        '
        'lblVendasPendentes
        '
        Me.lblVendasPendentes.AutoSize = True
        Me.lblVendasPendentes.Location = New System.Drawing.Point(3, 12)
        Me.lblVendasPendentes.Name = "lblVendasPendentes"
        Me.lblVendasPendentes.Size = New System.Drawing.Size(104, 13)
        Me.lblVendasPendentes.TabIndex = 13
        Me.lblVendasPendentes.Text = "lblVendasPendentes"
        '
        'btnEnvio
        '
        Me.btnEnvio.Location = New System.Drawing.Point(392, 85)
        Me.btnEnvio.Name = "btnEnvio"
        Me.btnEnvio.Size = New System.Drawing.Size(124, 33)
        Me.btnEnvio.TabIndex = 12
        Me.btnEnvio.Text = "Enviar"
        Me.btnEnvio.UseVisualStyleBackColor = True
        '
        'txtLog
        '
        Me.txtLog.Location = New System.Drawing.Point(6, 175)
        Me.txtLog.Multiline = True
        Me.txtLog.Name = "txtLog"
        Me.txtLog.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtLog.Size = New System.Drawing.Size(519, 210)
        Me.txtLog.TabIndex = 12
        '
        'lblVendasCanceladasPendentes
        '
        Me.lblVendasCanceladasPendentes.AutoSize = True
        Me.lblVendasCanceladasPendentes.Location = New System.Drawing.Point(3, 33)
        Me.lblVendasCanceladasPendentes.Name = "lblVendasCanceladasPendentes"
        Me.lblVendasCanceladasPendentes.Size = New System.Drawing.Size(160, 13)
        Me.lblVendasCanceladasPendentes.TabIndex = 19
        Me.lblVendasCanceladasPendentes.Text = "lblVendasCanceladasPendentes"
        '
        'frmSincronizacao
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(530, 391)
        Me.Controls.Add(Me.TabControl1)
        Me.Controls.Add(Me.txtLog)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.KeyPreview = True
        Me.Name = "frmSincronizacao"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Sincronização"
        Me.TabControl1.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.TabPage1.PerformLayout()
        Me.TabPage2.ResumeLayout(False)
        Me.TabPage2.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents TabControl1 As TabControl
    Friend WithEvents TabPage1 As TabPage
    Friend WithEvents chkBancos As CheckBox
    Friend WithEvents btnIniciarRecebimento As Button
    Friend WithEvents chkCodigosBarra As CheckBox
    Friend WithEvents chkClientes As CheckBox
    Friend WithEvents chkFuncionarios As CheckBox
    Friend WithEvents chkNaturezasOperacao As CheckBox
    Friend WithEvents chkProdutos As CheckBox
    Friend WithEvents chkEstoques As CheckBox
    Friend WithEvents chkPrecos As CheckBox
    Friend WithEvents chkCidades As CheckBox
    Friend WithEvents TabPage2 As TabPage
    Friend WithEvents chkApagarEncontradosNoServidor As CheckBox
    Friend WithEvents lblVendasPendentes As Label
    Friend WithEvents btnEnvio As Button
    Friend WithEvents txtLog As TextBox
    Friend WithEvents chkEmpresa As CheckBox
    Friend WithEvents chkGrades As CheckBox
    Friend WithEvents chkRegrasPromocoes As CheckBox
    Friend WithEvents chkConfiguradorGeral As CheckBox
    Friend WithEvents chkGrupos As CheckBox
    Friend WithEvents chkDetalheLote As CheckBox
    Friend WithEvents lblCaixasPendentes As Label
    Friend WithEvents lblCaixasCegoPendentes As Label
    Friend WithEvents lblCaixasLancamentosPendentes As Label
    Friend WithEvents lblCaixasPendentesFechamento As Label
    Friend WithEvents lblVendasCanceladasPendentes As Label
End Class
