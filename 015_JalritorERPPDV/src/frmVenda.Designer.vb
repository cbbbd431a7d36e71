Partial Class frmVenda
    Inherits System.Windows.Forms.Form

    'NOTA: o procedimento a seguir é exigido pelo Windows Form Designer
    'Pode ser modificado usando o Windows Form Designer.  
    'Não o modifique usando o editor de códigos.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle4 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle5 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmVenda))
        Me.ToolStrip1 = New System.Windows.Forms.ToolStrip()
        Me.tsbSair = New System.Windows.Forms.ToolStripButton()
        Me.tsbConfig = New System.Windows.Forms.ToolStripButton()
        Me.btnMenuFiscal = New System.Windows.Forms.ToolStripButton()
        Me.tsbSincronizar = New System.Windows.Forms.ToolStripButton()
        Me.tsbAbreGaveta = New System.Windows.Forms.ToolStripButton()
        Me.tsbNFCePendentes = New System.Windows.Forms.ToolStripButton()
        Me.tsbNFCeConsulta = New System.Windows.Forms.ToolStripButton()
        Me.tsbTEF = New System.Windows.Forms.ToolStripButton()
        Me.tsbFechamentoCaixa = New System.Windows.Forms.ToolStripButton()
        Me.tsbEntrega = New System.Windows.Forms.ToolStripButton()
        Me.tsbCuponsPendentes = New System.Windows.Forms.ToolStripButton()
        Me.tsbPromocoes = New System.Windows.Forms.ToolStripButton()
        Me.tsbClientes = New System.Windows.Forms.ToolStripButton()
        Me.lblMensagemPDV = New System.Windows.Forms.Label()
        Me.chkConexao = New System.Windows.Forms.CheckBox()
        Me.pnlConectando = New System.Windows.Forms.Panel()
        Me.lblConectando = New System.Windows.Forms.Label()
        Me.lblResposta = New System.Windows.Forms.Label()
        Me.chkSincronizandoManual = New System.Windows.Forms.CheckBox()
        Me.pnlTopo = New System.Windows.Forms.Panel()
        Me.lblUsuario = New System.Windows.Forms.Label()
        Me.picSincronizando = New System.Windows.Forms.PictureBox()
        Me.picConexao = New System.Windows.Forms.PictureBox()
        Me.pnlBusca = New System.Windows.Forms.Panel()
        Me.lblDesabilitarInclusaoAutomatica = New System.Windows.Forms.Label()
        Me.lblListaProdutos = New System.Windows.Forms.Label()
        Me.lblPrecoInclusaoAutomatica = New System.Windows.Forms.Label()
        Me.lblQuantidadeInclusaoAutomatica = New System.Windows.Forms.Label()
        Me.lblReferencia = New System.Windows.Forms.Label()
        Me.txtReferencia = New System.Windows.Forms.TextBox()
        Me.lblLocalizarProduto = New System.Windows.Forms.Label()
        Me.chkEstoque = New System.Windows.Forms.CheckBox()
        Me.txtProduto = New System.Windows.Forms.TextBox()
        Me.dgwProdutos = New System.Windows.Forms.DataGridView()
        Me.pnlProduto = New System.Windows.Forms.Panel()
        Me.lblCodProdutosMarcas = New System.Windows.Forms.Label()
        Me.lblKitProdutos = New System.Windows.Forms.Label()
        Me.lblControlarGrade = New System.Windows.Forms.Label()
        Me.lblMarca = New System.Windows.Forms.Label()
        Me.lblPrecoTabela = New System.Windows.Forms.Label()
        Me.lblUsarPesoBalanca = New System.Windows.Forms.Label()
        Me.lblTabelaPreco = New System.Windows.Forms.Label()
        Me.cmbCodProdutosPrecosTipos = New System.Windows.Forms.ComboBox()
        Me.lblCodProdutosGrupos = New System.Windows.Forms.Label()
        Me.lblPostosTanquesBombasBicos = New System.Windows.Forms.Label()
        Me.lblControlaLMC = New System.Windows.Forms.Label()
        Me.lblControlarLote = New System.Windows.Forms.Label()
        Me.lblPreco = New System.Windows.Forms.Label()
        Me.lblQuantidade = New System.Windows.Forms.Label()
        Me.lblPreco3 = New System.Windows.Forms.Label()
        Me.lblPreco2 = New System.Windows.Forms.Label()
        Me.txtObservacoesNF = New System.Windows.Forms.TextBox()
        Me.cmbCodGrade = New Jalritor.Util.Forms.ComboBoxAutoComplete()
        Me.lblUnidadeProdutos = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.picImagemProduto = New System.Windows.Forms.PictureBox()
        Me.lblDescricaoProdutos = New System.Windows.Forms.Label()
        Me.txtQuantidade = New System.Windows.Forms.TextBox()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.txtPreco = New System.Windows.Forms.TextBox()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.btnAdicionar = New System.Windows.Forms.Button()
        Me.lblCodProdutos = New System.Windows.Forms.Label()
        Me.txtDescricaoProdutoGenerico = New System.Windows.Forms.TextBox()
        Me.lblPermiteVendaFracionada = New System.Windows.Forms.Label()
        Me.lblDescAcr = New System.Windows.Forms.Label()
        Me.txtDescontoAcrescimo = New System.Windows.Forms.TextBox()
        Me.lblLiquido = New System.Windows.Forms.Label()
        Me.lblNotificacoes = New System.Windows.Forms.Label()
        Me.grbVendidos = New System.Windows.Forms.GroupBox()
        Me.txtDescontoGeral = New System.Windows.Forms.TextBox()
        Me.lblDescontoGeral = New System.Windows.Forms.Label()
        Me.btnNovaVenda = New System.Windows.Forms.Button()
        Me.btnFinalizaVenda = New System.Windows.Forms.Button()
        Me.btnCancelaItem = New System.Windows.Forms.Button()
        Me.lblTotal = New System.Windows.Forms.Label()
        Me.lblValorTotalVenda = New System.Windows.Forms.Label()
        Me.dgwVenda = New System.Windows.Forms.DataGridView()
        Me.lblValorTotalVendaLiquido = New System.Windows.Forms.Label()
        Me.picLogomarca = New System.Windows.Forms.PictureBox()
        Me.picLogoEvvavex = New System.Windows.Forms.PictureBox()
        Me.tmrExbibeNotificacoes = New System.Windows.Forms.Timer(Me.components)
        Me.lblContNotificacao = New System.Windows.Forms.Label()
        Me.tmrControleNotificacoes = New System.Windows.Forms.Timer(Me.components)
        Me.srpBalanca = New System.IO.Ports.SerialPort(Me.components)
        Me.lblCliente = New System.Windows.Forms.Label()
        Me.picPosicaoFinanceira = New System.Windows.Forms.PictureBox()
        Me.picStatusCliente = New System.Windows.Forms.PictureBox()
        Me.lblStatusCliente = New System.Windows.Forms.Label()
        Me.pnlInformacoesCliente = New System.Windows.Forms.Panel()
        Me.lblCodCliente = New System.Windows.Forms.Label()
        Me.ToolStrip1.SuspendLayout()
        Me.pnlConectando.SuspendLayout()
        Me.pnlTopo.SuspendLayout()
        CType(Me.picSincronizando, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picConexao, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlBusca.SuspendLayout()
        CType(Me.dgwProdutos, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlProduto.SuspendLayout()
        CType(Me.picImagemProduto, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grbVendidos.SuspendLayout()
        CType(Me.dgwVenda, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picLogomarca, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picLogoEvvavex, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picPosicaoFinanceira, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picStatusCliente, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlInformacoesCliente.SuspendLayout()
        Me.SuspendLayout()
        '
        'ToolStrip1
        '
        Me.ToolStrip1.BackColor = System.Drawing.Color.Transparent
        Me.ToolStrip1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.ToolStrip1.ImageScalingSize = New System.Drawing.Size(32, 32)
        Me.ToolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsbSair, Me.tsbConfig, Me.btnMenuFiscal, Me.tsbSincronizar, Me.tsbAbreGaveta, Me.tsbNFCePendentes, Me.tsbNFCeConsulta, Me.tsbTEF, Me.tsbFechamentoCaixa, Me.tsbEntrega, Me.tsbCuponsPendentes, Me.tsbPromocoes, Me.tsbClientes})
        Me.ToolStrip1.Location = New System.Drawing.Point(0, 1085)
        Me.ToolStrip1.Name = "ToolStrip1"
        Me.ToolStrip1.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.ToolStrip1.Size = New System.Drawing.Size(1511, 41)
        Me.ToolStrip1.TabIndex = 10
        Me.ToolStrip1.Text = "ToolStrip1"
        '
        'tsbSair
        '
        Me.tsbSair.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsbSair.Image = My.Resources.Resources.shut_down
        Me.tsbSair.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbSair.Name = "tsbSair"
        Me.tsbSair.Size = New System.Drawing.Size(36, 36)
        Me.tsbSair.Text = "Sair"
        '
        'tsbConfig
        '
        Me.tsbConfig.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsbConfig.Image = My.Resources.Resources.tool
        Me.tsbConfig.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbConfig.Name = "tsbConfig"
        Me.tsbConfig.Size = New System.Drawing.Size(36, 36)
        Me.tsbConfig.Text = "Configurações do Terminal"
        '
        'btnMenuFiscal
        '
        Me.btnMenuFiscal.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.btnMenuFiscal.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(1, Byte), True)
        Me.btnMenuFiscal.Image = My.Resources.Resources.computer
        Me.btnMenuFiscal.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnMenuFiscal.Name = "btnMenuFiscal"
        Me.btnMenuFiscal.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.btnMenuFiscal.Size = New System.Drawing.Size(116, 36)
        Me.btnMenuFiscal.Text = "Menu Fiscal"
        Me.btnMenuFiscal.ToolTipText = "Menu Fiscal"
        '
        'tsbSincronizar
        '
        Me.tsbSincronizar.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsbSincronizar.Image = My.Resources.Resources.sincronizacao
        Me.tsbSincronizar.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbSincronizar.Name = "tsbSincronizar"
        Me.tsbSincronizar.Size = New System.Drawing.Size(36, 36)
        Me.tsbSincronizar.Text = "Sincronização"
        Me.tsbSincronizar.ToolTipText = "Sincronização"
        '
        'tsbAbreGaveta
        '
        Me.tsbAbreGaveta.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsbAbreGaveta.Image = My.Resources.Resources.Gaveta
        Me.tsbAbreGaveta.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbAbreGaveta.Name = "tsbAbreGaveta"
        Me.tsbAbreGaveta.Size = New System.Drawing.Size(36, 36)
        Me.tsbAbreGaveta.Text = "Abrir Gaveta"
        '
        'tsbNFCePendentes
        '
        Me.tsbNFCePendentes.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsbNFCePendentes.Image = My.Resources.Resources.NFCePendente
        Me.tsbNFCePendentes.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbNFCePendentes.Name = "tsbNFCePendentes"
        Me.tsbNFCePendentes.Size = New System.Drawing.Size(36, 36)
        Me.tsbNFCePendentes.Text = "NFCe Pendente"
        '
        'tsbNFCeConsulta
        '
        Me.tsbNFCeConsulta.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsbNFCeConsulta.Image = My.Resources.Resources.NFCeConsulta
        Me.tsbNFCeConsulta.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbNFCeConsulta.Name = "tsbNFCeConsulta"
        Me.tsbNFCeConsulta.Size = New System.Drawing.Size(36, 36)
        Me.tsbNFCeConsulta.Text = "NFCe Consulta"
        '
        'tsbTEF
        '
        Me.tsbTEF.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsbTEF.Image = My.Resources.Resources.credit_card
        Me.tsbTEF.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbTEF.Name = "tsbTEF"
        Me.tsbTEF.Size = New System.Drawing.Size(36, 36)
        Me.tsbTEF.Text = "Funções Administrativas TEF"
        '
        'tsbFechamentoCaixa
        '
        Me.tsbFechamentoCaixa.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsbFechamentoCaixa.Image = My.Resources.Resources.dollar_currency_sign
        Me.tsbFechamentoCaixa.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbFechamentoCaixa.Name = "tsbFechamentoCaixa"
        Me.tsbFechamentoCaixa.Size = New System.Drawing.Size(36, 36)
        Me.tsbFechamentoCaixa.Text = "Fechamento Caixa"
        Me.tsbFechamentoCaixa.ToolTipText = "Fechamento Caixa"
        '
        'tsbEntrega
        '
        Me.tsbEntrega.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsbEntrega.Image = My.Resources.Resources.Entrega
        Me.tsbEntrega.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbEntrega.Name = "tsbEntrega"
        Me.tsbEntrega.Size = New System.Drawing.Size(36, 36)
        Me.tsbEntrega.Text = "Entrega"
        Me.tsbEntrega.ToolTipText = "Entrega"
        '
        'tsbCuponsPendentes
        '
        Me.tsbCuponsPendentes.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsbCuponsPendentes.Image = My.Resources.Resources.shopping_cart
        Me.tsbCuponsPendentes.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbCuponsPendentes.Name = "tsbCuponsPendentes"
        Me.tsbCuponsPendentes.Size = New System.Drawing.Size(36, 36)
        Me.tsbCuponsPendentes.Text = "Cupons Pendentes"
        Me.tsbCuponsPendentes.ToolTipText = "Cupons Pendentes"
        '
        'tsbPromocoes
        '
        Me.tsbPromocoes.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsbPromocoes.Image = My.Resources.Resources.icone_promocao
        Me.tsbPromocoes.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbPromocoes.Name = "tsbPromocoes"
        Me.tsbPromocoes.Size = New System.Drawing.Size(36, 36)
        Me.tsbPromocoes.Text = "Promoções"
        Me.tsbPromocoes.ToolTipText = "Promoções"
        '
        'tsbClientes
        '
        Me.tsbClientes.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsbClientes.Image = My.Resources.Resources.userTile
        Me.tsbClientes.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbClientes.Name = "tsbClientes"
        Me.tsbClientes.Size = New System.Drawing.Size(36, 36)
        Me.tsbClientes.Text = "tsbClientes"
        Me.tsbClientes.ToolTipText = "Informar Cliente na Venda (F10)"
        '
        'lblMensagemPDV
        '
        Me.lblMensagemPDV.BackColor = System.Drawing.Color.Transparent
        Me.lblMensagemPDV.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblMensagemPDV.Font = New System.Drawing.Font("Segoe UI", 20.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblMensagemPDV.Location = New System.Drawing.Point(0, 0)
        Me.lblMensagemPDV.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblMensagemPDV.Name = "lblMensagemPDV"
        Me.lblMensagemPDV.Size = New System.Drawing.Size(1513, 59)
        Me.lblMensagemPDV.TabIndex = 2
        Me.lblMensagemPDV.Text = "lblMensagemPDV"
        Me.lblMensagemPDV.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'chkConexao
        '
        Me.chkConexao.AutoSize = True
        Me.chkConexao.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkConexao.Location = New System.Drawing.Point(942, 22)
        Me.chkConexao.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.chkConexao.Name = "chkConexao"
        Me.chkConexao.Size = New System.Drawing.Size(129, 27)
        Me.chkConexao.TabIndex = 4
        Me.chkConexao.Text = "chkConexao"
        Me.chkConexao.UseVisualStyleBackColor = True
        Me.chkConexao.Visible = False
        '
        'pnlConectando
        '
        Me.pnlConectando.Controls.Add(Me.lblConectando)
        Me.pnlConectando.Location = New System.Drawing.Point(791, 0)
        Me.pnlConectando.Name = "pnlConectando"
        Me.pnlConectando.Size = New System.Drawing.Size(147, 44)
        Me.pnlConectando.TabIndex = 9
        '
        'lblConectando
        '
        Me.lblConectando.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.lblConectando.AutoSize = True
        Me.lblConectando.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblConectando.Location = New System.Drawing.Point(6, 15)
        Me.lblConectando.Name = "lblConectando"
        Me.lblConectando.Size = New System.Drawing.Size(115, 23)
        Me.lblConectando.TabIndex = 0
        Me.lblConectando.Text = "Conectando..."
        Me.lblConectando.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblResposta
        '
        Me.lblResposta.BackColor = System.Drawing.Color.Transparent
        Me.lblResposta.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblResposta.Location = New System.Drawing.Point(1322, 52)
        Me.lblResposta.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblResposta.Name = "lblResposta"
        Me.lblResposta.Size = New System.Drawing.Size(189, 19)
        Me.lblResposta.TabIndex = 7
        Me.lblResposta.Text = "lblResposta"
        Me.lblResposta.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'chkSincronizandoManual
        '
        Me.chkSincronizandoManual.AutoSize = True
        Me.chkSincronizandoManual.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkSincronizandoManual.Location = New System.Drawing.Point(942, 0)
        Me.chkSincronizandoManual.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.chkSincronizandoManual.Name = "chkSincronizandoManual"
        Me.chkSincronizandoManual.Size = New System.Drawing.Size(227, 27)
        Me.chkSincronizandoManual.TabIndex = 3
        Me.chkSincronizandoManual.Text = "chkSincronizandoManual"
        Me.chkSincronizandoManual.UseVisualStyleBackColor = True
        Me.chkSincronizandoManual.Visible = False
        '
        'pnlTopo
        '
        Me.pnlTopo.BackColor = System.Drawing.Color.Transparent
        Me.pnlTopo.Controls.Add(Me.lblUsuario)
        Me.pnlTopo.Controls.Add(Me.chkSincronizandoManual)
        Me.pnlTopo.Controls.Add(Me.picSincronizando)
        Me.pnlTopo.Controls.Add(Me.chkConexao)
        Me.pnlTopo.Controls.Add(Me.lblResposta)
        Me.pnlTopo.Controls.Add(Me.picConexao)
        Me.pnlTopo.Controls.Add(Me.lblMensagemPDV)
        Me.pnlTopo.Location = New System.Drawing.Point(-1, 0)
        Me.pnlTopo.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.pnlTopo.Name = "pnlTopo"
        Me.pnlTopo.Size = New System.Drawing.Size(1513, 78)
        Me.pnlTopo.TabIndex = 1
        '
        'lblUsuario
        '
        Me.lblUsuario.BackColor = System.Drawing.Color.Transparent
        Me.lblUsuario.Font = New System.Drawing.Font("Segoe UI", 10.0!, System.Drawing.FontStyle.Bold)
        Me.lblUsuario.Location = New System.Drawing.Point(1084, 22)
        Me.lblUsuario.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblUsuario.Name = "lblUsuario"
        Me.lblUsuario.Size = New System.Drawing.Size(312, 28)
        Me.lblUsuario.TabIndex = 8
        Me.lblUsuario.Text = "lblUsuario"
        Me.lblUsuario.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'picSincronizando
        '
        Me.picSincronizando.BackColor = System.Drawing.Color.Transparent
        Me.picSincronizando.Cursor = System.Windows.Forms.Cursors.Default
        Me.picSincronizando.Location = New System.Drawing.Point(1405, 8)
        Me.picSincronizando.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.picSincronizando.Name = "picSincronizando"
        Me.picSincronizando.Size = New System.Drawing.Size(48, 49)
        Me.picSincronizando.TabIndex = 5
        Me.picSincronizando.TabStop = False
        Me.picSincronizando.Visible = False
        '
        'picConexao
        '
        Me.picConexao.BackColor = System.Drawing.Color.Transparent
        Me.picConexao.Cursor = System.Windows.Forms.Cursors.Hand
        Me.picConexao.Location = New System.Drawing.Point(1458, 8)
        Me.picConexao.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.picConexao.Name = "picConexao"
        Me.picConexao.Size = New System.Drawing.Size(48, 49)
        Me.picConexao.TabIndex = 6
        Me.picConexao.TabStop = False
        '
        'pnlBusca
        '
        Me.pnlBusca.BackColor = System.Drawing.Color.Transparent
        Me.pnlBusca.Controls.Add(Me.lblDesabilitarInclusaoAutomatica)
        Me.pnlBusca.Controls.Add(Me.lblListaProdutos)
        Me.pnlBusca.Controls.Add(Me.lblPrecoInclusaoAutomatica)
        Me.pnlBusca.Controls.Add(Me.lblQuantidadeInclusaoAutomatica)
        Me.pnlBusca.Controls.Add(Me.lblReferencia)
        Me.pnlBusca.Controls.Add(Me.txtReferencia)
        Me.pnlBusca.Controls.Add(Me.lblLocalizarProduto)
        Me.pnlBusca.Controls.Add(Me.chkEstoque)
        Me.pnlBusca.Controls.Add(Me.txtProduto)
        Me.pnlBusca.Controls.Add(Me.dgwProdutos)
        Me.pnlBusca.Location = New System.Drawing.Point(6, 111)
        Me.pnlBusca.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.pnlBusca.Name = "pnlBusca"
        Me.pnlBusca.Size = New System.Drawing.Size(750, 448)
        Me.pnlBusca.TabIndex = 64
        '
        'lblDesabilitarInclusaoAutomatica
        '
        Me.lblDesabilitarInclusaoAutomatica.AutoSize = True
        Me.lblDesabilitarInclusaoAutomatica.BackColor = System.Drawing.Color.Transparent
        Me.lblDesabilitarInclusaoAutomatica.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblDesabilitarInclusaoAutomatica.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.lblDesabilitarInclusaoAutomatica.Location = New System.Drawing.Point(336, 5)
        Me.lblDesabilitarInclusaoAutomatica.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblDesabilitarInclusaoAutomatica.Name = "lblDesabilitarInclusaoAutomatica"
        Me.lblDesabilitarInclusaoAutomatica.Size = New System.Drawing.Size(235, 23)
        Me.lblDesabilitarInclusaoAutomatica.TabIndex = 35
        Me.lblDesabilitarInclusaoAutomatica.Text = "Desativar Inclusão Auto (F12):"
        '
        'lblListaProdutos
        '
        Me.lblListaProdutos.AutoSize = True
        Me.lblListaProdutos.BackColor = System.Drawing.Color.Transparent
        Me.lblListaProdutos.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblListaProdutos.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.lblListaProdutos.Location = New System.Drawing.Point(559, 5)
        Me.lblListaProdutos.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblListaProdutos.Name = "lblListaProdutos"
        Me.lblListaProdutos.Size = New System.Drawing.Size(154, 23)
        Me.lblListaProdutos.TabIndex = 34
        Me.lblListaProdutos.Text = "Lista Produtos (F9):"
        '
        'lblPrecoInclusaoAutomatica
        '
        Me.lblPrecoInclusaoAutomatica.AutoSize = True
        Me.lblPrecoInclusaoAutomatica.BackColor = System.Drawing.Color.Transparent
        Me.lblPrecoInclusaoAutomatica.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblPrecoInclusaoAutomatica.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.lblPrecoInclusaoAutomatica.Location = New System.Drawing.Point(252, 5)
        Me.lblPrecoInclusaoAutomatica.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblPrecoInclusaoAutomatica.Name = "lblPrecoInclusaoAutomatica"
        Me.lblPrecoInclusaoAutomatica.Size = New System.Drawing.Size(89, 23)
        Me.lblPrecoInclusaoAutomatica.TabIndex = 29
        Me.lblPrecoInclusaoAutomatica.Text = "Preço (F3):"
        '
        'lblQuantidadeInclusaoAutomatica
        '
        Me.lblQuantidadeInclusaoAutomatica.AutoSize = True
        Me.lblQuantidadeInclusaoAutomatica.BackColor = System.Drawing.Color.Transparent
        Me.lblQuantidadeInclusaoAutomatica.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblQuantidadeInclusaoAutomatica.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.lblQuantidadeInclusaoAutomatica.Location = New System.Drawing.Point(174, 5)
        Me.lblQuantidadeInclusaoAutomatica.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblQuantidadeInclusaoAutomatica.Name = "lblQuantidadeInclusaoAutomatica"
        Me.lblQuantidadeInclusaoAutomatica.Size = New System.Drawing.Size(84, 23)
        Me.lblQuantidadeInclusaoAutomatica.TabIndex = 28
        Me.lblQuantidadeInclusaoAutomatica.Text = "Qtde (F2):"
        '
        'lblReferencia
        '
        Me.lblReferencia.AutoSize = True
        Me.lblReferencia.BackColor = System.Drawing.Color.Transparent
        Me.lblReferencia.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblReferencia.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.lblReferencia.Location = New System.Drawing.Point(572, 5)
        Me.lblReferencia.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblReferencia.Name = "lblReferencia"
        Me.lblReferencia.Size = New System.Drawing.Size(89, 23)
        Me.lblReferencia.TabIndex = 27
        Me.lblReferencia.Text = "Referência"
        '
        'txtReferencia
        '
        Me.txtReferencia.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtReferencia.Font = New System.Drawing.Font("Segoe UI", 18.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtReferencia.Location = New System.Drawing.Point(537, 29)
        Me.txtReferencia.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.txtReferencia.Name = "txtReferencia"
        Me.txtReferencia.Size = New System.Drawing.Size(209, 55)
        Me.txtReferencia.TabIndex = 26
        '
        'lblLocalizarProduto
        '
        Me.lblLocalizarProduto.AutoSize = True
        Me.lblLocalizarProduto.BackColor = System.Drawing.Color.Transparent
        Me.lblLocalizarProduto.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblLocalizarProduto.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.lblLocalizarProduto.Location = New System.Drawing.Point(0, 5)
        Me.lblLocalizarProduto.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblLocalizarProduto.Name = "lblLocalizarProduto"
        Me.lblLocalizarProduto.Size = New System.Drawing.Size(179, 23)
        Me.lblLocalizarProduto.TabIndex = 25
        Me.lblLocalizarProduto.Text = "Localizar Produto (F1):"
        '
        'chkEstoque
        '
        Me.chkEstoque.AutoSize = True
        Me.chkEstoque.Checked = True
        Me.chkEstoque.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkEstoque.Location = New System.Drawing.Point(3, 418)
        Me.chkEstoque.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.chkEstoque.Name = "chkEstoque"
        Me.chkEstoque.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.chkEstoque.Size = New System.Drawing.Size(172, 24)
        Me.chkEstoque.TabIndex = 10
        Me.chkEstoque.Text = "Em Estoque(Alt+E)"
        Me.chkEstoque.UseVisualStyleBackColor = True
        '
        'txtProduto
        '
        Me.txtProduto.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtProduto.Font = New System.Drawing.Font("Segoe UI", 18.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtProduto.Location = New System.Drawing.Point(4, 29)
        Me.txtProduto.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.txtProduto.Name = "txtProduto"
        Me.txtProduto.Size = New System.Drawing.Size(527, 55)
        Me.txtProduto.TabIndex = 11
        '
        'dgwProdutos
        '
        Me.dgwProdutos.BackgroundColor = System.Drawing.SystemColors.ButtonFace
        Me.dgwProdutos.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.dgwProdutos.ColumnHeadersBorderStyle = System.Windows.Forms.DataGridViewHeaderBorderStyle.None
        DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle1.BackColor = System.Drawing.Color.SteelBlue
        DataGridViewCellStyle1.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle1.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle1.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle1.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle1.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.dgwProdutos.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle1
        Me.dgwProdutos.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgwProdutos.GridColor = System.Drawing.Color.SkyBlue
        Me.dgwProdutos.Location = New System.Drawing.Point(8, 98)
        Me.dgwProdutos.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.dgwProdutos.MultiSelect = False
        Me.dgwProdutos.Name = "dgwProdutos"
        Me.dgwProdutos.ReadOnly = True
        Me.dgwProdutos.RowHeadersVisible = False
        Me.dgwProdutos.RowHeadersWidth = 51
        DataGridViewCellStyle2.BackColor = System.Drawing.Color.SkyBlue
        DataGridViewCellStyle2.ForeColor = System.Drawing.Color.Black
        DataGridViewCellStyle2.SelectionBackColor = System.Drawing.Color.LawnGreen
        DataGridViewCellStyle2.SelectionForeColor = System.Drawing.Color.Black
        Me.dgwProdutos.RowsDefaultCellStyle = DataGridViewCellStyle2
        Me.dgwProdutos.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dgwProdutos.Size = New System.Drawing.Size(735, 312)
        Me.dgwProdutos.TabIndex = 8
        '
        'pnlProduto
        '
        Me.pnlProduto.BackColor = System.Drawing.Color.Transparent
        Me.pnlProduto.Controls.Add(Me.lblCodProdutosMarcas)
        Me.pnlProduto.Controls.Add(Me.lblKitProdutos)
        Me.pnlProduto.Controls.Add(Me.lblControlarGrade)
        Me.pnlProduto.Controls.Add(Me.lblMarca)
        Me.pnlProduto.Controls.Add(Me.lblPrecoTabela)
        Me.pnlProduto.Controls.Add(Me.lblUsarPesoBalanca)
        Me.pnlProduto.Controls.Add(Me.lblTabelaPreco)
        Me.pnlProduto.Controls.Add(Me.cmbCodProdutosPrecosTipos)
        Me.pnlProduto.Controls.Add(Me.lblCodProdutosGrupos)
        Me.pnlProduto.Controls.Add(Me.lblPostosTanquesBombasBicos)
        Me.pnlProduto.Controls.Add(Me.lblControlaLMC)
        Me.pnlProduto.Controls.Add(Me.lblControlarLote)
        Me.pnlProduto.Controls.Add(Me.lblPreco)
        Me.pnlProduto.Controls.Add(Me.lblQuantidade)
        Me.pnlProduto.Controls.Add(Me.lblPreco3)
        Me.pnlProduto.Controls.Add(Me.lblPreco2)
        Me.pnlProduto.Controls.Add(Me.txtObservacoesNF)
        Me.pnlProduto.Controls.Add(Me.cmbCodGrade)
        Me.pnlProduto.Controls.Add(Me.lblUnidadeProdutos)
        Me.pnlProduto.Controls.Add(Me.Label1)
        Me.pnlProduto.Controls.Add(Me.picImagemProduto)
        Me.pnlProduto.Controls.Add(Me.lblDescricaoProdutos)
        Me.pnlProduto.Controls.Add(Me.txtQuantidade)
        Me.pnlProduto.Controls.Add(Me.Label14)
        Me.pnlProduto.Controls.Add(Me.txtPreco)
        Me.pnlProduto.Controls.Add(Me.Label15)
        Me.pnlProduto.Controls.Add(Me.btnAdicionar)
        Me.pnlProduto.Controls.Add(Me.lblCodProdutos)
        Me.pnlProduto.Controls.Add(Me.txtDescricaoProdutoGenerico)
        Me.pnlProduto.Controls.Add(Me.lblPermiteVendaFracionada)
        Me.pnlProduto.Controls.Add(Me.lblDescAcr)
        Me.pnlProduto.Controls.Add(Me.txtDescontoAcrescimo)
        Me.pnlProduto.Controls.Add(Me.lblLiquido)
        Me.pnlProduto.Location = New System.Drawing.Point(6, 569)
        Me.pnlProduto.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.pnlProduto.Name = "pnlProduto"
        Me.pnlProduto.Size = New System.Drawing.Size(750, 489)
        Me.pnlProduto.TabIndex = 65
        '
        'lblCodProdutosMarcas
        '
        Me.lblCodProdutosMarcas.AutoSize = True
        Me.lblCodProdutosMarcas.BackColor = System.Drawing.Color.Transparent
        Me.lblCodProdutosMarcas.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCodProdutosMarcas.Location = New System.Drawing.Point(255, 252)
        Me.lblCodProdutosMarcas.Name = "lblCodProdutosMarcas"
        Me.lblCodProdutosMarcas.Size = New System.Drawing.Size(182, 23)
        Me.lblCodProdutosMarcas.TabIndex = 81
        Me.lblCodProdutosMarcas.Text = "lblCodProdutosMarcas"
        Me.lblCodProdutosMarcas.Visible = False
        '
        'lblKitProdutos
        '
        Me.lblKitProdutos.AutoSize = True
        Me.lblKitProdutos.BackColor = System.Drawing.Color.Transparent
        Me.lblKitProdutos.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblKitProdutos.Location = New System.Drawing.Point(638, 269)
        Me.lblKitProdutos.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblKitProdutos.Name = "lblKitProdutos"
        Me.lblKitProdutos.Size = New System.Drawing.Size(117, 23)
        Me.lblKitProdutos.TabIndex = 80
        Me.lblKitProdutos.Text = "lblKitProdutos"
        Me.lblKitProdutos.Visible = False
        '
        'lblControlarGrade
        '
        Me.lblControlarGrade.AutoSize = True
        Me.lblControlarGrade.BackColor = System.Drawing.Color.Transparent
        Me.lblControlarGrade.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblControlarGrade.Location = New System.Drawing.Point(428, 229)
        Me.lblControlarGrade.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblControlarGrade.Name = "lblControlarGrade"
        Me.lblControlarGrade.Size = New System.Drawing.Size(146, 23)
        Me.lblControlarGrade.TabIndex = 79
        Me.lblControlarGrade.Text = "lblControlarGrade"
        Me.lblControlarGrade.Visible = False
        '
        'lblMarca
        '
        Me.lblMarca.AutoSize = True
        Me.lblMarca.BackColor = System.Drawing.Color.Transparent
        Me.lblMarca.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblMarca.Location = New System.Drawing.Point(672, 269)
        Me.lblMarca.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblMarca.Name = "lblMarca"
        Me.lblMarca.Size = New System.Drawing.Size(59, 23)
        Me.lblMarca.TabIndex = 78
        Me.lblMarca.Text = "Label2"
        Me.lblMarca.Visible = False
        '
        'lblPrecoTabela
        '
        Me.lblPrecoTabela.AutoSize = True
        Me.lblPrecoTabela.BackColor = System.Drawing.Color.Transparent
        Me.lblPrecoTabela.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblPrecoTabela.Location = New System.Drawing.Point(320, 249)
        Me.lblPrecoTabela.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblPrecoTabela.Name = "lblPrecoTabela"
        Me.lblPrecoTabela.Size = New System.Drawing.Size(119, 23)
        Me.lblPrecoTabela.TabIndex = 77
        Me.lblPrecoTabela.Text = "lblPrecoTabela"
        Me.lblPrecoTabela.Visible = False
        '
        'lblUsarPesoBalanca
        '
        Me.lblUsarPesoBalanca.AutoSize = True
        Me.lblUsarPesoBalanca.Location = New System.Drawing.Point(586, 249)
        Me.lblUsarPesoBalanca.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblUsarPesoBalanca.Name = "lblUsarPesoBalanca"
        Me.lblUsarPesoBalanca.Size = New System.Drawing.Size(152, 20)
        Me.lblUsarPesoBalanca.TabIndex = 76
        Me.lblUsarPesoBalanca.Text = "lblUsarPesoBalanca"
        Me.lblUsarPesoBalanca.Visible = False
        '
        'lblTabelaPreco
        '
        Me.lblTabelaPreco.AutoSize = True
        Me.lblTabelaPreco.BackColor = System.Drawing.Color.Transparent
        Me.lblTabelaPreco.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTabelaPreco.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.lblTabelaPreco.Location = New System.Drawing.Point(102, 159)
        Me.lblTabelaPreco.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblTabelaPreco.Name = "lblTabelaPreco"
        Me.lblTabelaPreco.Size = New System.Drawing.Size(106, 23)
        Me.lblTabelaPreco.TabIndex = 75
        Me.lblTabelaPreco.Text = "Tabela Preço"
        '
        'cmbCodProdutosPrecosTipos
        '
        Me.cmbCodProdutosPrecosTipos.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmbCodProdutosPrecosTipos.DropDownWidth = 38
        Me.cmbCodProdutosPrecosTipos.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmbCodProdutosPrecosTipos.Font = New System.Drawing.Font("Segoe UI", 18.0!, System.Drawing.FontStyle.Bold)
        Me.cmbCodProdutosPrecosTipos.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cmbCodProdutosPrecosTipos.FormattingEnabled = True
        Me.cmbCodProdutosPrecosTipos.Location = New System.Drawing.Point(129, 182)
        Me.cmbCodProdutosPrecosTipos.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.cmbCodProdutosPrecosTipos.Name = "cmbCodProdutosPrecosTipos"
        Me.cmbCodProdutosPrecosTipos.Size = New System.Drawing.Size(55, 56)
        Me.cmbCodProdutosPrecosTipos.TabIndex = 74
        '
        'lblCodProdutosGrupos
        '
        Me.lblCodProdutosGrupos.AutoSize = True
        Me.lblCodProdutosGrupos.BackColor = System.Drawing.Color.Transparent
        Me.lblCodProdutosGrupos.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCodProdutosGrupos.Location = New System.Drawing.Point(51, 249)
        Me.lblCodProdutosGrupos.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblCodProdutosGrupos.Name = "lblCodProdutosGrupos"
        Me.lblCodProdutosGrupos.Size = New System.Drawing.Size(183, 23)
        Me.lblCodProdutosGrupos.TabIndex = 73
        Me.lblCodProdutosGrupos.Text = "lblCodProdutosGrupos"
        Me.lblCodProdutosGrupos.Visible = False
        '
        'lblPostosTanquesBombasBicos
        '
        Me.lblPostosTanquesBombasBicos.AutoSize = True
        Me.lblPostosTanquesBombasBicos.BackColor = System.Drawing.Color.Transparent
        Me.lblPostosTanquesBombasBicos.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblPostosTanquesBombasBicos.Location = New System.Drawing.Point(12, 269)
        Me.lblPostosTanquesBombasBicos.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblPostosTanquesBombasBicos.Name = "lblPostosTanquesBombasBicos"
        Me.lblPostosTanquesBombasBicos.Size = New System.Drawing.Size(239, 23)
        Me.lblPostosTanquesBombasBicos.TabIndex = 72
        Me.lblPostosTanquesBombasBicos.Text = "lblPostosTanquesBombasBicos"
        Me.lblPostosTanquesBombasBicos.Visible = False
        '
        'lblControlaLMC
        '
        Me.lblControlaLMC.AutoSize = True
        Me.lblControlaLMC.BackColor = System.Drawing.Color.Transparent
        Me.lblControlaLMC.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblControlaLMC.Location = New System.Drawing.Point(12, 249)
        Me.lblControlaLMC.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblControlaLMC.Name = "lblControlaLMC"
        Me.lblControlaLMC.Size = New System.Drawing.Size(128, 23)
        Me.lblControlaLMC.TabIndex = 71
        Me.lblControlaLMC.Text = "lblControlaLMC"
        Me.lblControlaLMC.Visible = False
        '
        'lblControlarLote
        '
        Me.lblControlarLote.AutoSize = True
        Me.lblControlarLote.BackColor = System.Drawing.Color.Transparent
        Me.lblControlarLote.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblControlarLote.Location = New System.Drawing.Point(507, 269)
        Me.lblControlarLote.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblControlarLote.Name = "lblControlarLote"
        Me.lblControlarLote.Size = New System.Drawing.Size(133, 23)
        Me.lblControlarLote.TabIndex = 70
        Me.lblControlarLote.Text = "lblControlarLote"
        Me.lblControlarLote.Visible = False
        '
        'lblPreco
        '
        Me.lblPreco.AutoSize = True
        Me.lblPreco.BackColor = System.Drawing.Color.Transparent
        Me.lblPreco.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblPreco.Location = New System.Drawing.Point(450, 269)
        Me.lblPreco.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblPreco.Name = "lblPreco"
        Me.lblPreco.Size = New System.Drawing.Size(71, 23)
        Me.lblPreco.TabIndex = 69
        Me.lblPreco.Text = "lblPreco"
        Me.lblPreco.Visible = False
        '
        'lblQuantidade
        '
        Me.lblQuantidade.AutoSize = True
        Me.lblQuantidade.BackColor = System.Drawing.Color.Transparent
        Me.lblQuantidade.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblQuantidade.Location = New System.Drawing.Point(320, 269)
        Me.lblQuantidade.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblQuantidade.Name = "lblQuantidade"
        Me.lblQuantidade.Size = New System.Drawing.Size(118, 23)
        Me.lblQuantidade.TabIndex = 68
        Me.lblQuantidade.Text = "lblQuantidade"
        Me.lblQuantidade.Visible = False
        '
        'lblPreco3
        '
        Me.lblPreco3.BackColor = System.Drawing.Color.Transparent
        Me.lblPreco3.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblPreco3.Location = New System.Drawing.Point(135, 266)
        Me.lblPreco3.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblPreco3.Name = "lblPreco3"
        Me.lblPreco3.Size = New System.Drawing.Size(150, 22)
        Me.lblPreco3.TabIndex = 67
        Me.lblPreco3.Text = "lblPreco3"
        Me.lblPreco3.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'lblPreco2
        '
        Me.lblPreco2.BackColor = System.Drawing.Color.Transparent
        Me.lblPreco2.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblPreco2.Location = New System.Drawing.Point(135, 246)
        Me.lblPreco2.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblPreco2.Name = "lblPreco2"
        Me.lblPreco2.Size = New System.Drawing.Size(150, 22)
        Me.lblPreco2.TabIndex = 66
        Me.lblPreco2.Text = "lblPreco2"
        Me.lblPreco2.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'txtObservacoesNF
        '
        Me.txtObservacoesNF.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtObservacoesNF.Font = New System.Drawing.Font("Segoe UI", 18.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtObservacoesNF.Location = New System.Drawing.Point(4, 92)
        Me.txtObservacoesNF.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.txtObservacoesNF.Name = "txtObservacoesNF"
        Me.txtObservacoesNF.Size = New System.Drawing.Size(488, 55)
        Me.txtObservacoesNF.TabIndex = 28
        '
        'cmbCodGrade
        '
        Me.cmbCodGrade.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Suggest
        Me.cmbCodGrade.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmbCodGrade.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmbCodGrade.Font = New System.Drawing.Font("Segoe UI", 18.0!, System.Drawing.FontStyle.Bold)
        Me.cmbCodGrade.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cmbCodGrade.FormattingEnabled = True
        Me.cmbCodGrade.Location = New System.Drawing.Point(503, 92)
        Me.cmbCodGrade.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.cmbCodGrade.Name = "cmbCodGrade"
        Me.cmbCodGrade.Size = New System.Drawing.Size(235, 56)
        Me.cmbCodGrade.TabIndex = 29
        '
        'lblUnidadeProdutos
        '
        Me.lblUnidadeProdutos.BackColor = System.Drawing.Color.Transparent
        Me.lblUnidadeProdutos.Font = New System.Drawing.Font("Segoe UI", 24.0!, System.Drawing.FontStyle.Bold)
        Me.lblUnidadeProdutos.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.lblUnidadeProdutos.Location = New System.Drawing.Point(645, 14)
        Me.lblUnidadeProdutos.Margin = New System.Windows.Forms.Padding(0)
        Me.lblUnidadeProdutos.Name = "lblUnidadeProdutos"
        Me.lblUnidadeProdutos.Size = New System.Drawing.Size(109, 72)
        Me.lblUnidadeProdutos.TabIndex = 29
        Me.lblUnidadeProdutos.Text = "UN"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.BackColor = System.Drawing.Color.Transparent
        Me.Label1.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.Label1.Location = New System.Drawing.Point(489, 160)
        Me.Label1.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(50, 23)
        Me.Label1.TabIndex = 60
        Me.Label1.Text = "Total:"
        '
        'picImagemProduto
        '
        Me.picImagemProduto.BackColor = System.Drawing.Color.Transparent
        Me.picImagemProduto.Location = New System.Drawing.Point(8, 294)
        Me.picImagemProduto.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.picImagemProduto.Name = "picImagemProduto"
        Me.picImagemProduto.Size = New System.Drawing.Size(735, 181)
        Me.picImagemProduto.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.picImagemProduto.TabIndex = 32
        Me.picImagemProduto.TabStop = False
        '
        'lblDescricaoProdutos
        '
        Me.lblDescricaoProdutos.BackColor = System.Drawing.Color.Transparent
        Me.lblDescricaoProdutos.Font = New System.Drawing.Font("Segoe UI", 24.0!, System.Drawing.FontStyle.Bold)
        Me.lblDescricaoProdutos.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.lblDescricaoProdutos.Location = New System.Drawing.Point(198, 14)
        Me.lblDescricaoProdutos.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblDescricaoProdutos.Name = "lblDescricaoProdutos"
        Me.lblDescricaoProdutos.Size = New System.Drawing.Size(495, 72)
        Me.lblDescricaoProdutos.TabIndex = 27
        Me.lblDescricaoProdutos.Text = "Produto"
        '
        'txtQuantidade
        '
        Me.txtQuantidade.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtQuantidade.Font = New System.Drawing.Font("Segoe UI", 18.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtQuantidade.Location = New System.Drawing.Point(4, 185)
        Me.txtQuantidade.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.txtQuantidade.Name = "txtQuantidade"
        Me.txtQuantidade.Size = New System.Drawing.Size(118, 55)
        Me.txtQuantidade.TabIndex = 30
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.BackColor = System.Drawing.Color.Transparent
        Me.Label14.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label14.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.Label14.Location = New System.Drawing.Point(1, 160)
        Me.Label14.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(84, 23)
        Me.Label14.TabIndex = 24
        Me.Label14.Text = "Qtde (F2):"
        '
        'txtPreco
        '
        Me.txtPreco.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtPreco.Font = New System.Drawing.Font("Segoe UI", 18.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtPreco.Location = New System.Drawing.Point(192, 182)
        Me.txtPreco.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.txtPreco.Name = "txtPreco"
        Me.txtPreco.Size = New System.Drawing.Size(158, 55)
        Me.txtPreco.TabIndex = 31
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.BackColor = System.Drawing.Color.Transparent
        Me.Label15.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label15.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.Label15.Location = New System.Drawing.Point(202, 159)
        Me.Label15.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(89, 23)
        Me.Label15.TabIndex = 26
        Me.Label15.Text = "Preço (F3):"
        '
        'btnAdicionar
        '
        Me.btnAdicionar.BackColor = System.Drawing.Color.LawnGreen
        Me.btnAdicionar.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnAdicionar.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnAdicionar.Location = New System.Drawing.Point(611, 186)
        Me.btnAdicionar.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.btnAdicionar.Name = "btnAdicionar"
        Me.btnAdicionar.Size = New System.Drawing.Size(136, 59)
        Me.btnAdicionar.TabIndex = 20
        Me.btnAdicionar.Text = "Adicionar(F4)"
        Me.btnAdicionar.UseVisualStyleBackColor = False
        '
        'lblCodProdutos
        '
        Me.lblCodProdutos.BackColor = System.Drawing.Color.Transparent
        Me.lblCodProdutos.Font = New System.Drawing.Font("Segoe UI", 24.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCodProdutos.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.lblCodProdutos.Location = New System.Drawing.Point(-6, 14)
        Me.lblCodProdutos.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblCodProdutos.Name = "lblCodProdutos"
        Me.lblCodProdutos.Size = New System.Drawing.Size(197, 72)
        Me.lblCodProdutos.TabIndex = 28
        Me.lblCodProdutos.Text = "Cod"
        '
        'txtDescricaoProdutoGenerico
        '
        Me.txtDescricaoProdutoGenerico.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtDescricaoProdutoGenerico.Font = New System.Drawing.Font("Microsoft Sans Serif", 20.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtDescricaoProdutoGenerico.Location = New System.Drawing.Point(199, 9)
        Me.txtDescricaoProdutoGenerico.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.txtDescricaoProdutoGenerico.Name = "txtDescricaoProdutoGenerico"
        Me.txtDescricaoProdutoGenerico.Size = New System.Drawing.Size(473, 53)
        Me.txtDescricaoProdutoGenerico.TabIndex = 58
        '
        'lblPermiteVendaFracionada
        '
        Me.lblPermiteVendaFracionada.AutoSize = True
        Me.lblPermiteVendaFracionada.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblPermiteVendaFracionada.Location = New System.Drawing.Point(420, 245)
        Me.lblPermiteVendaFracionada.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblPermiteVendaFracionada.Name = "lblPermiteVendaFracionada"
        Me.lblPermiteVendaFracionada.Size = New System.Drawing.Size(217, 23)
        Me.lblPermiteVendaFracionada.TabIndex = 57
        Me.lblPermiteVendaFracionada.Text = "lblPermiteVendaFracionada"
        Me.lblPermiteVendaFracionada.Visible = False
        '
        'lblDescAcr
        '
        Me.lblDescAcr.AutoSize = True
        Me.lblDescAcr.BackColor = System.Drawing.Color.Transparent
        Me.lblDescAcr.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblDescAcr.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.lblDescAcr.Location = New System.Drawing.Point(351, 159)
        Me.lblDescAcr.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblDescAcr.Name = "lblDescAcr"
        Me.lblDescAcr.Size = New System.Drawing.Size(111, 23)
        Me.lblDescAcr.TabIndex = 56
        Me.lblDescAcr.Text = "Desc/Acr (%):"
        '
        'txtDescontoAcrescimo
        '
        Me.txtDescontoAcrescimo.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtDescontoAcrescimo.Font = New System.Drawing.Font("Segoe UI", 18.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtDescontoAcrescimo.Location = New System.Drawing.Point(357, 182)
        Me.txtDescontoAcrescimo.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.txtDescontoAcrescimo.Name = "txtDescontoAcrescimo"
        Me.txtDescontoAcrescimo.Size = New System.Drawing.Size(70, 55)
        Me.txtDescontoAcrescimo.TabIndex = 32
        '
        'lblLiquido
        '
        Me.lblLiquido.BackColor = System.Drawing.Color.Transparent
        Me.lblLiquido.Font = New System.Drawing.Font("Segoe UI", 18.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblLiquido.Location = New System.Drawing.Point(433, 191)
        Me.lblLiquido.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblLiquido.Name = "lblLiquido"
        Me.lblLiquido.Size = New System.Drawing.Size(174, 48)
        Me.lblLiquido.TabIndex = 54
        Me.lblLiquido.Text = "lblLiquido"
        '
        'lblNotificacoes
        '
        Me.lblNotificacoes.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblNotificacoes.AutoSize = True
        Me.lblNotificacoes.Font = New System.Drawing.Font("Microsoft Sans Serif", 20.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblNotificacoes.ForeColor = System.Drawing.Color.Red
        Me.lblNotificacoes.Location = New System.Drawing.Point(413, 1074)
        Me.lblNotificacoes.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblNotificacoes.Name = "lblNotificacoes"
        Me.lblNotificacoes.Size = New System.Drawing.Size(305, 47)
        Me.lblNotificacoes.TabIndex = 69
        Me.lblNotificacoes.Text = "lblNotificacoes"
        Me.lblNotificacoes.Visible = False
        '
        'grbVendidos
        '
        Me.grbVendidos.BackColor = System.Drawing.Color.Transparent
        Me.grbVendidos.Controls.Add(Me.txtDescontoGeral)
        Me.grbVendidos.Controls.Add(Me.lblDescontoGeral)
        Me.grbVendidos.Controls.Add(Me.btnNovaVenda)
        Me.grbVendidos.Controls.Add(Me.btnFinalizaVenda)
        Me.grbVendidos.Controls.Add(Me.btnCancelaItem)
        Me.grbVendidos.Controls.Add(Me.lblTotal)
        Me.grbVendidos.Controls.Add(Me.lblValorTotalVenda)
        Me.grbVendidos.Controls.Add(Me.dgwVenda)
        Me.grbVendidos.Controls.Add(Me.lblValorTotalVendaLiquido)
        Me.grbVendidos.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.grbVendidos.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.grbVendidos.Location = New System.Drawing.Point(775, 94)
        Me.grbVendidos.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.grbVendidos.Name = "grbVendidos"
        Me.grbVendidos.Padding = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.grbVendidos.Size = New System.Drawing.Size(728, 694)
        Me.grbVendidos.TabIndex = 66
        Me.grbVendidos.TabStop = False
        Me.grbVendidos.Text = "Venda (F8)"
        '
        'txtDescontoGeral
        '
        Me.txtDescontoGeral.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtDescontoGeral.Font = New System.Drawing.Font("Segoe UI", 18.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtDescontoGeral.Location = New System.Drawing.Point(156, 542)
        Me.txtDescontoGeral.Margin = New System.Windows.Forms.Padding(0)
        Me.txtDescontoGeral.Name = "txtDescontoGeral"
        Me.txtDescontoGeral.Size = New System.Drawing.Size(119, 55)
        Me.txtDescontoGeral.TabIndex = 59
        '
        'lblDescontoGeral
        '
        Me.lblDescontoGeral.AutoSize = True
        Me.lblDescontoGeral.Font = New System.Drawing.Font("Segoe UI", 18.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblDescontoGeral.Location = New System.Drawing.Point(4, 546)
        Me.lblDescontoGeral.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblDescontoGeral.Name = "lblDescontoGeral"
        Me.lblDescontoGeral.Size = New System.Drawing.Size(155, 48)
        Me.lblDescontoGeral.TabIndex = 58
        Me.lblDescontoGeral.Text = "Desc(%):"
        '
        'btnNovaVenda
        '
        Me.btnNovaVenda.BackColor = System.Drawing.Color.LawnGreen
        Me.btnNovaVenda.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnNovaVenda.Font = New System.Drawing.Font("Segoe UI", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnNovaVenda.Location = New System.Drawing.Point(246, 608)
        Me.btnNovaVenda.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.btnNovaVenda.Name = "btnNovaVenda"
        Me.btnNovaVenda.Size = New System.Drawing.Size(225, 74)
        Me.btnNovaVenda.TabIndex = 14
        Me.btnNovaVenda.Text = "Nova Venda (F6)"
        Me.btnNovaVenda.UseVisualStyleBackColor = False
        '
        'btnFinalizaVenda
        '
        Me.btnFinalizaVenda.BackColor = System.Drawing.Color.LawnGreen
        Me.btnFinalizaVenda.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnFinalizaVenda.Font = New System.Drawing.Font("Segoe UI", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnFinalizaVenda.Location = New System.Drawing.Point(477, 608)
        Me.btnFinalizaVenda.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.btnFinalizaVenda.Name = "btnFinalizaVenda"
        Me.btnFinalizaVenda.Size = New System.Drawing.Size(248, 74)
        Me.btnFinalizaVenda.TabIndex = 13
        Me.btnFinalizaVenda.Text = "Finaliza Venda (F7)"
        Me.btnFinalizaVenda.UseVisualStyleBackColor = False
        '
        'btnCancelaItem
        '
        Me.btnCancelaItem.BackColor = System.Drawing.Color.LawnGreen
        Me.btnCancelaItem.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnCancelaItem.Font = New System.Drawing.Font("Segoe UI", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnCancelaItem.Location = New System.Drawing.Point(4, 608)
        Me.btnCancelaItem.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.btnCancelaItem.Name = "btnCancelaItem"
        Me.btnCancelaItem.Size = New System.Drawing.Size(234, 74)
        Me.btnCancelaItem.TabIndex = 12
        Me.btnCancelaItem.Text = "Cancela Item (F5)"
        Me.btnCancelaItem.UseVisualStyleBackColor = False
        '
        'lblTotal
        '
        Me.lblTotal.AutoSize = True
        Me.lblTotal.Font = New System.Drawing.Font("Segoe UI", 18.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTotal.Location = New System.Drawing.Point(278, 546)
        Me.lblTotal.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblTotal.Name = "lblTotal"
        Me.lblTotal.Size = New System.Drawing.Size(103, 48)
        Me.lblTotal.TabIndex = 11
        Me.lblTotal.Text = "Total:"
        '
        'lblValorTotalVenda
        '
        Me.lblValorTotalVenda.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblValorTotalVenda.Location = New System.Drawing.Point(274, 529)
        Me.lblValorTotalVenda.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblValorTotalVenda.Name = "lblValorTotalVenda"
        Me.lblValorTotalVenda.Size = New System.Drawing.Size(158, 21)
        Me.lblValorTotalVenda.TabIndex = 10
        Me.lblValorTotalVenda.Text = "lblValorTotalVenda"
        Me.lblValorTotalVenda.TextAlign = System.Drawing.ContentAlignment.TopRight
        Me.lblValorTotalVenda.Visible = False
        '
        'dgwVenda
        '
        Me.dgwVenda.AllowUserToAddRows = False
        Me.dgwVenda.AllowUserToDeleteRows = False
        Me.dgwVenda.AllowUserToResizeColumns = False
        Me.dgwVenda.AllowUserToResizeRows = False
        Me.dgwVenda.BackgroundColor = System.Drawing.SystemColors.Window
        Me.dgwVenda.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.dgwVenda.CellBorderStyle = System.Windows.Forms.DataGridViewCellBorderStyle.None
        Me.dgwVenda.ColumnHeadersBorderStyle = System.Windows.Forms.DataGridViewHeaderBorderStyle.None
        DataGridViewCellStyle3.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle3.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle3.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle3.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle3.SelectionBackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle3.SelectionForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle3.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.dgwVenda.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle3
        Me.dgwVenda.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgwVenda.Cursor = System.Windows.Forms.Cursors.Default
        Me.dgwVenda.EnableHeadersVisualStyles = False
        Me.dgwVenda.GridColor = System.Drawing.Color.SkyBlue
        Me.dgwVenda.Location = New System.Drawing.Point(6, 31)
        Me.dgwVenda.Margin = New System.Windows.Forms.Padding(6, 6, 6, 6)
        Me.dgwVenda.MultiSelect = False
        Me.dgwVenda.Name = "dgwVenda"
        Me.dgwVenda.ReadOnly = True
        Me.dgwVenda.RowHeadersBorderStyle = System.Windows.Forms.DataGridViewHeaderBorderStyle.None
        DataGridViewCellStyle4.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle4.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle4.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle4.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle4.SelectionBackColor = System.Drawing.Color.LawnGreen
        DataGridViewCellStyle4.SelectionForeColor = System.Drawing.Color.Black
        DataGridViewCellStyle4.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.dgwVenda.RowHeadersDefaultCellStyle = DataGridViewCellStyle4
        Me.dgwVenda.RowHeadersVisible = False
        Me.dgwVenda.RowHeadersWidth = 51
        DataGridViewCellStyle5.BackColor = System.Drawing.Color.SkyBlue
        DataGridViewCellStyle5.ForeColor = System.Drawing.Color.Black
        DataGridViewCellStyle5.SelectionBackColor = System.Drawing.Color.LawnGreen
        DataGridViewCellStyle5.SelectionForeColor = System.Drawing.Color.Black
        Me.dgwVenda.RowsDefaultCellStyle = DataGridViewCellStyle5
        Me.dgwVenda.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.dgwVenda.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dgwVenda.Size = New System.Drawing.Size(960, 614)
        Me.dgwVenda.TabIndex = 9
        '
        'lblValorTotalVendaLiquido
        '
        Me.lblValorTotalVendaLiquido.BackColor = System.Drawing.Color.Transparent
        Me.lblValorTotalVendaLiquido.Font = New System.Drawing.Font("Segoe UI", 32.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblValorTotalVendaLiquido.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.lblValorTotalVendaLiquido.Location = New System.Drawing.Point(378, 522)
        Me.lblValorTotalVendaLiquido.Margin = New System.Windows.Forms.Padding(0)
        Me.lblValorTotalVendaLiquido.Name = "lblValorTotalVendaLiquido"
        Me.lblValorTotalVendaLiquido.Size = New System.Drawing.Size(351, 80)
        Me.lblValorTotalVendaLiquido.TabIndex = 60
        Me.lblValorTotalVendaLiquido.Text = "lblValorTotalVendaLiquido"
        Me.lblValorTotalVendaLiquido.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'picLogomarca
        '
        Me.picLogomarca.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.picLogomarca.BackColor = System.Drawing.Color.Transparent
        Me.picLogomarca.Location = New System.Drawing.Point(976, 861)
        Me.picLogomarca.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.picLogomarca.Name = "picLogomarca"
        Me.picLogomarca.Size = New System.Drawing.Size(523, 191)
        Me.picLogomarca.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.picLogomarca.TabIndex = 68
        Me.picLogomarca.TabStop = False
        '
        'picLogoEvvavex
        '
        Me.picLogoEvvavex.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.picLogoEvvavex.BackColor = System.Drawing.Color.Transparent
        Me.picLogoEvvavex.Image = My.Resources.Resources.LogoEvvavex
        Me.picLogoEvvavex.Location = New System.Drawing.Point(6, 1075)
        Me.picLogoEvvavex.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.picLogoEvvavex.Name = "picLogoEvvavex"
        Me.picLogoEvvavex.Size = New System.Drawing.Size(208, 48)
        Me.picLogoEvvavex.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.picLogoEvvavex.TabIndex = 8
        Me.picLogoEvvavex.TabStop = False
        '
        'lblContNotificacao
        '
        Me.lblContNotificacao.AutoSize = True
        Me.lblContNotificacao.Location = New System.Drawing.Point(768, 1098)
        Me.lblContNotificacao.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblContNotificacao.Name = "lblContNotificacao"
        Me.lblContNotificacao.Size = New System.Drawing.Size(155, 20)
        Me.lblContNotificacao.TabIndex = 70
        Me.lblContNotificacao.Text = "lblContNotificacao10"
        Me.lblContNotificacao.Visible = False
        '
        'lblCliente
        '
        Me.lblCliente.Location = New System.Drawing.Point(1, 8)
        Me.lblCliente.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblCliente.Name = "lblCliente"
        Me.lblCliente.Size = New System.Drawing.Size(73, 20)
        Me.lblCliente.TabIndex = 72
        Me.lblCliente.Text = "lblCliente"
        '
        'picPosicaoFinanceira
        '
        Me.picPosicaoFinanceira.Cursor = System.Windows.Forms.Cursors.Hand
        Me.picPosicaoFinanceira.Location = New System.Drawing.Point(80, 1)
        Me.picPosicaoFinanceira.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.picPosicaoFinanceira.Name = "picPosicaoFinanceira"
        Me.picPosicaoFinanceira.Size = New System.Drawing.Size(24, 25)
        Me.picPosicaoFinanceira.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.picPosicaoFinanceira.TabIndex = 73
        Me.picPosicaoFinanceira.TabStop = False
        '
        'picStatusCliente
        '
        Me.picStatusCliente.Cursor = System.Windows.Forms.Cursors.Hand
        Me.picStatusCliente.Location = New System.Drawing.Point(114, 1)
        Me.picStatusCliente.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.picStatusCliente.Name = "picStatusCliente"
        Me.picStatusCliente.Size = New System.Drawing.Size(24, 25)
        Me.picStatusCliente.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.picStatusCliente.TabIndex = 74
        Me.picStatusCliente.TabStop = False
        '
        'lblStatusCliente
        '
        Me.lblStatusCliente.AutoSize = True
        Me.lblStatusCliente.Location = New System.Drawing.Point(147, 8)
        Me.lblStatusCliente.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblStatusCliente.Name = "lblStatusCliente"
        Me.lblStatusCliente.Size = New System.Drawing.Size(120, 20)
        Me.lblStatusCliente.TabIndex = 75
        Me.lblStatusCliente.Text = "lblStatusCliente"
        Me.lblStatusCliente.Visible = False
        '
        'pnlInformacoesCliente
        '
        Me.pnlInformacoesCliente.Controls.Add(Me.lblCodCliente)
        Me.pnlInformacoesCliente.Controls.Add(Me.lblCliente)
        Me.pnlInformacoesCliente.Controls.Add(Me.lblStatusCliente)
        Me.pnlInformacoesCliente.Controls.Add(Me.picPosicaoFinanceira)
        Me.pnlInformacoesCliente.Controls.Add(Me.picStatusCliente)
        Me.pnlInformacoesCliente.Location = New System.Drawing.Point(6, 80)
        Me.pnlInformacoesCliente.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.pnlInformacoesCliente.Name = "pnlInformacoesCliente"
        Me.pnlInformacoesCliente.Size = New System.Drawing.Size(750, 29)
        Me.pnlInformacoesCliente.TabIndex = 77
        Me.pnlInformacoesCliente.Visible = False
        '
        'lblCodCliente
        '
        Me.lblCodCliente.AutoSize = True
        Me.lblCodCliente.Location = New System.Drawing.Point(269, 8)
        Me.lblCodCliente.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblCodCliente.Name = "lblCodCliente"
        Me.lblCodCliente.Size = New System.Drawing.Size(102, 20)
        Me.lblCodCliente.TabIndex = 76
        Me.lblCodCliente.Text = "lblCodCliente"
        '
        'frmVenda
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(9.0!, 20.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.ClientSize = New System.Drawing.Size(1511, 1126)
        Me.Controls.Add(Me.pnlInformacoesCliente)
        Me.Controls.Add(Me.lblNotificacoes)
        Me.Controls.Add(Me.lblContNotificacao)
        Me.Controls.Add(Me.picLogomarca)
        Me.Controls.Add(Me.grbVendidos)
        Me.Controls.Add(Me.pnlProduto)
        Me.Controls.Add(Me.pnlBusca)
        Me.Controls.Add(Me.picLogoEvvavex)
        Me.Controls.Add(Me.ToolStrip1)
        Me.Controls.Add(Me.pnlTopo)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.Name = "frmVenda"
        Me.Text = "Evvavex - Terminal de Venda"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        Me.ToolStrip1.ResumeLayout(False)
        Me.ToolStrip1.PerformLayout()
        Me.pnlConectando.ResumeLayout(False)
        Me.pnlConectando.PerformLayout()
        Me.pnlTopo.ResumeLayout(False)
        Me.pnlTopo.PerformLayout()
        CType(Me.picSincronizando, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picConexao, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlBusca.ResumeLayout(False)
        Me.pnlBusca.PerformLayout()
        CType(Me.dgwProdutos, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlProduto.ResumeLayout(False)
        Me.pnlProduto.PerformLayout()
        CType(Me.picImagemProduto, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grbVendidos.ResumeLayout(False)
        Me.grbVendidos.PerformLayout()
        CType(Me.dgwVenda, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picLogomarca, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picLogoEvvavex, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picPosicaoFinanceira, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picStatusCliente, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlInformacoesCliente.ResumeLayout(False)
        Me.pnlInformacoesCliente.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
