Partial Class frmConfiguracoes
    Inherits System.Windows.Forms.Form

    'OBSERVAÇÃO: o procedimento a seguir é exigido pelo Windows Form Designer
    'Pode ser modificado usando o Windows Form Designer.  
    'Não o modifique usando o editor de códigos.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim DataGridViewCellStyle49 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.tbcConfiguracoes = New System.Windows.Forms.TabControl()
        Me.tabGeral = New System.Windows.Forms.TabPage()
        Me.Label39 = New System.Windows.Forms.Label()
        Me.chkCalcularImpostos = New System.Windows.Forms.CheckBox()
        Me.GroupBox8 = New System.Windows.Forms.GroupBox()
        Me.btnAssociarAssinaturaAC = New System.Windows.Forms.Button()
        Me.btnGerarAssinaturaAC = New System.Windows.Forms.Button()
        Me.txtVersaoLeiauteSAT = New System.Windows.Forms.TextBox()
        Me.lblVersaoLeiauteSat = New System.Windows.Forms.Label()
        Me.txtAssinaturaAc = New System.Windows.Forms.TextBox()
        Me.txtCodigoAtivacaoSat = New System.Windows.Forms.TextBox()
        Me.Label35 = New System.Windows.Forms.Label()
        Me.Label33 = New System.Windows.Forms.Label()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.cmbModeloSat = New System.Windows.Forms.ComboBox()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.rbtImpressoraWindows = New System.Windows.Forms.RadioButton()
        Me.cmbImpressoraNFCe = New System.Windows.Forms.ComboBox()
        Me.rbtEmPDF = New System.Windows.Forms.RadioButton()
        Me.rbtSemImpressora = New System.Windows.Forms.RadioButton()
        Me.GroupBox15 = New System.Windows.Forms.GroupBox()
        Me.chkValidarDescontoMaximoPrecoMinimoAdicionarProdutoVenda = New System.Windows.Forms.CheckBox()
        Me.chkSolicitarCpfCnpjConsumidorFinalVenda = New System.Windows.Forms.CheckBox()
        Me.chkSolicitarVendedorAuxiliar = New System.Windows.Forms.CheckBox()
        Me.chkSolicitarEnvioCpfSefaz = New System.Windows.Forms.CheckBox()
        Me.chkMostrarDescontoPromocaoItem = New System.Windows.Forms.CheckBox()
        Me.chkAgruparProdutosIguais = New System.Windows.Forms.CheckBox()
        Me.chkImprimirListagemConferencia = New System.Windows.Forms.CheckBox()
        Me.chkMostrarMarca = New System.Windows.Forms.CheckBox()
        Me.chkBloquearExclusaoItensVenda = New System.Windows.Forms.CheckBox()
        Me.chkLerProdutoCodigoGeradoBalanca = New System.Windows.Forms.CheckBox()
        Me.chkSolicitarTabelaPreco = New System.Windows.Forms.CheckBox()
        Me.chkSolicitarValorFrete = New System.Windows.Forms.CheckBox()
        Me.chkAbrirEntregaMercFinalizarVenda = New System.Windows.Forms.CheckBox()
        Me.chkAbrirGavetaFinalizaVenda = New System.Windows.Forms.CheckBox()
        Me.chkImprimirOrdemEntrega = New System.Windows.Forms.CheckBox()
        Me.chkOcultarEstoque = New System.Windows.Forms.CheckBox()
        Me.chkObrigarPreVendaFaturamento = New System.Windows.Forms.CheckBox()
        Me.chkSolicitarLoginCancelarPreVenda = New System.Windows.Forms.CheckBox()
        Me.chkMostrarImagensProdutos = New System.Windows.Forms.CheckBox()
        Me.chkSolicitarLoginCancelarItemVenda = New System.Windows.Forms.CheckBox()
        Me.chkUsarControleConferencia = New System.Windows.Forms.CheckBox()
        Me.chkSolicitarObservacaoProduto = New System.Windows.Forms.CheckBox()
        Me.chkTelaInteira = New System.Windows.Forms.CheckBox()
        Me.chkImprimirComprovanteVenda = New System.Windows.Forms.CheckBox()
        Me.chkUsarPesquisaReferencia = New System.Windows.Forms.CheckBox()
        Me.chkBloquearCancelamentoCupom = New System.Windows.Forms.CheckBox()
        Me.chkMostrarReferencia = New System.Windows.Forms.CheckBox()
        Me.chkBloquearExclusaoPreVenda = New System.Windows.Forms.CheckBox()
        Me.chkUsarControleEntrega = New System.Windows.Forms.CheckBox()
        Me.chkUsarNumeroAtendimento = New System.Windows.Forms.CheckBox()
        Me.chkSolicitarBancoFinalizarVenda = New System.Windows.Forms.CheckBox()
        Me.chkImprimePreVenda = New System.Windows.Forms.CheckBox()
        Me.chkBloquearVendaEstoqueNegativo = New System.Windows.Forms.CheckBox()
        Me.chkSolicitarDescontoAcrescimo = New System.Windows.Forms.CheckBox()
        Me.chkMostrarEstoqueDisponivel = New System.Windows.Forms.CheckBox()
        Me.chkMostrarProdutosSemEstoque = New System.Windows.Forms.CheckBox()
        Me.chkPermiteAlterarPreco = New System.Windows.Forms.CheckBox()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.txtMensagemPDV = New System.Windows.Forms.TextBox()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.txtMensagemCupom = New System.Windows.Forms.TextBox()
        Me.GroupBox7 = New System.Windows.Forms.GroupBox()
        Me.rbtinclusaoProdutoAutomatico = New System.Windows.Forms.RadioButton()
        Me.rbtInclusaoProdutoManual = New System.Windows.Forms.RadioButton()
        Me.Label43 = New System.Windows.Forms.Label()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.rbtPreVendaNunca = New System.Windows.Forms.RadioButton()
        Me.rbtPreVendaSempre = New System.Windows.Forms.RadioButton()
        Me.rbtPreVendaPerguntar = New System.Windows.Forms.RadioButton()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.chkAtualizarBanco = New System.Windows.Forms.CheckBox()
        Me.txtVersao = New System.Windows.Forms.TextBox()
        Me.Label88 = New System.Windows.Forms.Label()
        Me.Label26 = New System.Windows.Forms.Label()
        Me.txtSenha = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.txtCodTerminal = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.txtCodEmpresas = New System.Windows.Forms.TextBox()
        Me.tabAdicionais = New System.Windows.Forms.TabPage()
        Me.txtPercentualDescontoFormaPagamentoCheque = New System.Windows.Forms.TextBox()
        Me.lblPercentualDescontoFormaPagamentoCheque = New System.Windows.Forms.Label()
        Me.txtPercentualDescontoFormaPagamentoDinheiro = New System.Windows.Forms.TextBox()
        Me.lblPercentualDescontoFormaPagamentoDinheiro = New System.Windows.Forms.Label()
        Me.chkSolicitarSenhaLiberacaoPreco = New System.Windows.Forms.CheckBox()
        Me.cmbCodCondicoes = New System.Windows.Forms.ComboBox()
        Me.chkNaoBloquearVendaClienteTitulosAtrasados = New System.Windows.Forms.CheckBox()
        Me.txtNumeroViasCompVenda = New System.Windows.Forms.TextBox()
        Me.Label37 = New System.Windows.Forms.Label()
        Me.txtPercentualDescontoMaximoDinheiro = New System.Windows.Forms.TextBox()
        Me.Label30 = New System.Windows.Forms.Label()
        Me.txtNumeroViasNFCe = New System.Windows.Forms.TextBox()
        Me.Label29 = New System.Windows.Forms.Label()
        Me.GroupBox11 = New System.Windows.Forms.GroupBox()
        Me.rbtLimiteCreditoBloquearLiberarSenha = New System.Windows.Forms.RadioButton()
        Me.rbtLimiteCreditoNaoControlar = New System.Windows.Forms.RadioButton()
        Me.rbtLimiteCreditoAvisar = New System.Windows.Forms.RadioButton()
        Me.rbtLimiteCreditoBloquear = New System.Windows.Forms.RadioButton()
        Me.Label32 = New System.Windows.Forms.Label()
        Me.txtCodOrdensServicosStatus = New System.Windows.Forms.TextBox()
        Me.lblCodOrdensServicosStatus = New System.Windows.Forms.Label()
        Me.Label82 = New System.Windows.Forms.Label()
        Me.txtDescontoPadraoGeral = New System.Windows.Forms.TextBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label85 = New System.Windows.Forms.Label()
        Me.txtCasasDecimaisTotalItem = New System.Windows.Forms.TextBox()
        Me.Label84 = New System.Windows.Forms.Label()
        Me.txtCodVendedorPadrao = New System.Windows.Forms.TextBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label45 = New System.Windows.Forms.Label()
        Me.txtCodNaturezaOperacaoPadrao2 = New System.Windows.Forms.TextBox()
        Me.txtCodBancosPadrao = New System.Windows.Forms.TextBox()
        Me.Label34 = New System.Windows.Forms.Label()
        Me.txtCodtabelaPreco3 = New System.Windows.Forms.TextBox()
        Me.txtCodtabelaPreco2 = New System.Windows.Forms.TextBox()
        Me.txtCodNaturezaOperacaoPadrao = New System.Windows.Forms.TextBox()
        Me.Label19 = New System.Windows.Forms.Label()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.txtSerie2 = New System.Windows.Forms.TextBox()
        Me.txtCodClientesConsumidorFinal = New System.Windows.Forms.TextBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.txtCodtabelaPreco = New System.Windows.Forms.TextBox()
        Me.txtQuantidadePadrao = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.txtSerie = New System.Windows.Forms.TextBox()
        Me.tabConexao = New System.Windows.Forms.TabPage()
        Me.GroupBox4 = New System.Windows.Forms.GroupBox()
        Me.lblCodNumeracoes = New System.Windows.Forms.Label()
        Me.dgwNumeracoes = New System.Windows.Forms.DataGridView()
        Me.Cod = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.CodEmpresas = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Serie = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Modelo = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Numero = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.AtualizaNumero = New System.Windows.Forms.DataGridViewImageColumn()
        Me.Editar = New System.Windows.Forms.DataGridViewImageColumn()
        Me.Excluir = New System.Windows.Forms.DataGridViewImageColumn()
        Me.btnAdicionarNumeracoes = New System.Windows.Forms.Button()
        Me.Label28 = New System.Windows.Forms.Label()
        Me.Label27 = New System.Windows.Forms.Label()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.txtNumeracoesSerie = New System.Windows.Forms.TextBox()
        Me.txtNumeracoesModelo = New System.Windows.Forms.TextBox()
        Me.txtNumeracoesCodEmpresas = New System.Windows.Forms.TextBox()
        Me.Label46 = New System.Windows.Forms.Label()
        Me.txtLinkCadastroClientes = New System.Windows.Forms.TextBox()
        Me.btnNavegadorHTML = New System.Windows.Forms.Button()
        Me.Label36 = New System.Windows.Forms.Label()
        Me.txtNavegadorHTML = New System.Windows.Forms.TextBox()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.txtURLWEBService = New System.Windows.Forms.TextBox()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.txtSenhaSQL = New System.Windows.Forms.TextBox()
        Me.txtUsuarioSQL = New System.Windows.Forms.TextBox()
        Me.txtBaseDados = New System.Windows.Forms.TextBox()
        Me.Label83 = New System.Windows.Forms.Label()
        Me.txtServidorSQL = New System.Windows.Forms.TextBox()
        Me.Label52 = New System.Windows.Forms.Label()
        Me.txtTempoSincronizacaoEnv = New System.Windows.Forms.TextBox()
        Me.Label51 = New System.Windows.Forms.Label()
        Me.txtTempoSincronizacaoRec = New System.Windows.Forms.TextBox()
        Me.GroupBox5 = New System.Windows.Forms.GroupBox()
        Me.rbtRedeOnLine = New System.Windows.Forms.RadioButton()
        Me.rbtRedeOffLine = New System.Windows.Forms.RadioButton()
        Me.Label38 = New System.Windows.Forms.Label()
        Me.tabLayout = New System.Windows.Forms.TabPage()
        Me.btnProcurarFundo = New System.Windows.Forms.Button()
        Me.txtFundo = New System.Windows.Forms.TextBox()
        Me.Label50 = New System.Windows.Forms.Label()
        Me.btnProcurarLogomarca = New System.Windows.Forms.Button()
        Me.txtLogomarca = New System.Windows.Forms.TextBox()
        Me.Label25 = New System.Windows.Forms.Label()
        Me.cmbCor2 = New System.Windows.Forms.ComboBox()
        Me.cmbCor3 = New System.Windows.Forms.ComboBox()
        Me.cmbCor4 = New System.Windows.Forms.ComboBox()
        Me.cmbCor5 = New System.Windows.Forms.ComboBox()
        Me.cmbCor1 = New System.Windows.Forms.ComboBox()
        Me.Label24 = New System.Windows.Forms.Label()
        Me.Label23 = New System.Windows.Forms.Label()
        Me.Label22 = New System.Windows.Forms.Label()
        Me.Label21 = New System.Windows.Forms.Label()
        Me.Label20 = New System.Windows.Forms.Label()
        Me.picCor2 = New System.Windows.Forms.PictureBox()
        Me.picCor3 = New System.Windows.Forms.PictureBox()
        Me.picCor4 = New System.Windows.Forms.PictureBox()
        Me.picCor5 = New System.Windows.Forms.PictureBox()
        Me.picCor1 = New System.Windows.Forms.PictureBox()
        Me.tabBalanca = New System.Windows.Forms.TabPage()
        Me.GroupBox6 = New System.Windows.Forms.GroupBox()
        Me.txtTempoLimiteEscrita = New System.Windows.Forms.TextBox()
        Me.txtTempoLimiteLeitura = New System.Windows.Forms.TextBox()
        Me.lblASCII = New System.Windows.Forms.Label()
        Me.lblDTR = New System.Windows.Forms.Label()
        Me.lblParidade = New System.Windows.Forms.Label()
        Me.cmbParidade = New System.Windows.Forms.ComboBox()
        Me.chkCodificacaoASCII = New System.Windows.Forms.CheckBox()
        Me.chkHabilitarDTR = New System.Windows.Forms.CheckBox()
        Me.lblTempoEscrita = New System.Windows.Forms.Label()
        Me.lblTempoLeitura = New System.Windows.Forms.Label()
        Me.lblFluxo = New System.Windows.Forms.Label()
        Me.cmbFluxo = New System.Windows.Forms.ComboBox()
        Me.lblBitsParada = New System.Windows.Forms.Label()
        Me.cmbBitsParada = New System.Windows.Forms.ComboBox()
        Me.lblBitsDados = New System.Windows.Forms.Label()
        Me.cmbBitsDados = New System.Windows.Forms.ComboBox()
        Me.lblTaxaTransmissao = New System.Windows.Forms.Label()
        Me.cmbTaxaTransmissao = New System.Windows.Forms.ComboBox()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.rbtOpcaoBalancaElginDP30CK = New System.Windows.Forms.RadioButton()
        Me.rbtOpcaoBalancaUranoUDC = New System.Windows.Forms.RadioButton()
        Me.lblPortaBalanca = New System.Windows.Forms.Label()
        Me.cmbPortaBalanca = New System.Windows.Forms.ComboBox()
        Me.rbtOpcaoBalancaToledoPrix3Plus = New System.Windows.Forms.RadioButton()
        Me.rbtOpcaoBalancaToledo8217 = New System.Windows.Forms.RadioButton()
        Me.rbtOpcaoBalancaSemBalanca = New System.Windows.Forms.RadioButton()
        Me.GroupBox10 = New System.Windows.Forms.GroupBox()
        Me.btnGeraArquivoBalanca = New System.Windows.Forms.Button()
        Me.btnCaminhoArquivoBalanca = New System.Windows.Forms.Button()
        Me.txtBalancaCaminhoArquivo = New System.Windows.Forms.TextBox()
        Me.Label67 = New System.Windows.Forms.Label()
        Me.GroupBox9 = New System.Windows.Forms.GroupBox()
        Me.txtBalancaPreco3 = New System.Windows.Forms.TextBox()
        Me.Label66 = New System.Windows.Forms.Label()
        Me.txtBalancaCodigoProduto3 = New System.Windows.Forms.TextBox()
        Me.txtBalancaPrefixo3 = New System.Windows.Forms.TextBox()
        Me.txtBalancaPreco2 = New System.Windows.Forms.TextBox()
        Me.Label65 = New System.Windows.Forms.Label()
        Me.txtBalancaCodigoProduto2 = New System.Windows.Forms.TextBox()
        Me.txtBalancaPrefixo2 = New System.Windows.Forms.TextBox()
        Me.txtBalancaPreco1 = New System.Windows.Forms.TextBox()
        Me.Label64 = New System.Windows.Forms.Label()
        Me.Label61 = New System.Windows.Forms.Label()
        Me.txtBalancaCodigoProduto1 = New System.Windows.Forms.TextBox()
        Me.txtBalancaPrefixo1 = New System.Windows.Forms.TextBox()
        Me.Label62 = New System.Windows.Forms.Label()
        Me.Label63 = New System.Windows.Forms.Label()
        Me.tabCarne = New System.Windows.Forms.TabPage()
        Me.cmbLayout = New System.Windows.Forms.ComboBox()
        Me.Label31 = New System.Windows.Forms.Label()
        Me.chkGeraCarne = New System.Windows.Forms.CheckBox()
        Me.Label81 = New System.Windows.Forms.Label()
        Me.txtCarneTaxaJuros = New System.Windows.Forms.TextBox()
        Me.Label80 = New System.Windows.Forms.Label()
        Me.txtCarneMensagem = New System.Windows.Forms.TextBox()
        Me.Label79 = New System.Windows.Forms.Label()
        Me.txtDescricaoEmpresa = New System.Windows.Forms.TextBox()
        Me.tabTef = New System.Windows.Forms.TabPage()
        Me.lblTlpInformacoesSubAdquirenciaTEF = New System.Windows.Forms.Label()
        Me.txtInformacoesSubAdquirenciaTEF = New System.Windows.Forms.TextBox()
        Me.lblInformacoesSubAdquirenciaTEF = New System.Windows.Forms.Label()
        Me.txtDiretorioTEF = New System.Windows.Forms.TextBox()
        Me.lblDiretorioTEF = New System.Windows.Forms.Label()
        Me.grbTipoTEF = New System.Windows.Forms.GroupBox()
        Me.rbtTipoTEFLinx = New System.Windows.Forms.RadioButton()
        Me.rbtTipoTEFAuttarGetnet = New System.Windows.Forms.RadioButton()
        Me.rbtTipoTEFSitef = New System.Windows.Forms.RadioButton()
        Me.rbtTipoTEFAccipiens = New System.Windows.Forms.RadioButton()
        Me.rbtTipoTEFGeral = New System.Windows.Forms.RadioButton()
        Me.lblTipoTEF = New System.Windows.Forms.Label()
        Me.lblTipoAmbienteTEF = New System.Windows.Forms.Label()
        Me.grbTipoAmbiente = New System.Windows.Forms.GroupBox()
        Me.rbtTipoAmbienteTEFHomologacao = New System.Windows.Forms.RadioButton()
        Me.rbtTipoAmbienteTEFProducao = New System.Windows.Forms.RadioButton()
        Me.txtIPServidorTEF = New System.Windows.Forms.TextBox()
        Me.lblIPServidorTEF = New System.Windows.Forms.Label()
        Me.chkUtilizaTEF = New System.Windows.Forms.CheckBox()
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog()
        Me.btnCancelar = New System.Windows.Forms.Button()
        Me.btnOK = New System.Windows.Forms.Button()
        Me.tlpDTR = New System.Windows.Forms.ToolTip(Me.components)
        Me.tlpASCII = New System.Windows.Forms.ToolTip(Me.components)
        Me.tlpInformacoesSubAdquirenciaTEF = New System.Windows.Forms.ToolTip(Me.components)
        Me.tbcConfiguracoes.SuspendLayout()
        Me.tabGeral.SuspendLayout()
        Me.GroupBox8.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox15.SuspendLayout()
        Me.GroupBox7.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.tabAdicionais.SuspendLayout()
        Me.GroupBox11.SuspendLayout()
        Me.tabConexao.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        CType(Me.dgwNumeracoes, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox5.SuspendLayout()
        Me.tabLayout.SuspendLayout()
        CType(Me.picCor2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picCor3, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picCor4, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picCor5, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picCor1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tabBalanca.SuspendLayout()
        Me.GroupBox6.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.GroupBox10.SuspendLayout()
        Me.GroupBox9.SuspendLayout()
        Me.tabCarne.SuspendLayout()
        Me.tabTef.SuspendLayout()
        Me.grbTipoTEF.SuspendLayout()
        Me.grbTipoAmbiente.SuspendLayout()
        Me.SuspendLayout()
        '
        'tbcConfiguracoes
        '
        Me.tbcConfiguracoes.Controls.Add(Me.tabGeral)
        Me.tbcConfiguracoes.Controls.Add(Me.tabAdicionais)
        Me.tbcConfiguracoes.Controls.Add(Me.tabConexao)
        Me.tbcConfiguracoes.Controls.Add(Me.tabLayout)
        Me.tbcConfiguracoes.Controls.Add(Me.tabBalanca)
        Me.tbcConfiguracoes.Controls.Add(Me.tabCarne)
        Me.tbcConfiguracoes.Controls.Add(Me.tabTef)
        Me.tbcConfiguracoes.Location = New System.Drawing.Point(12, 12)
        Me.tbcConfiguracoes.Name = "tbcConfiguracoes"
        Me.tbcConfiguracoes.SelectedIndex = 0
        Me.tbcConfiguracoes.Size = New System.Drawing.Size(870, 497)
        Me.tbcConfiguracoes.TabIndex = 0
        '
        'tabGeral
        '
        Me.tabGeral.Controls.Add(Me.Label39)
        Me.tabGeral.Controls.Add(Me.chkCalcularImpostos)
        Me.tabGeral.Controls.Add(Me.GroupBox8)
        Me.tabGeral.Controls.Add(Me.GroupBox1)
        Me.tabGeral.Controls.Add(Me.GroupBox15)
        Me.tabGeral.Controls.Add(Me.Label16)
        Me.tabGeral.Controls.Add(Me.txtMensagemPDV)
        Me.tabGeral.Controls.Add(Me.Label15)
        Me.tabGeral.Controls.Add(Me.txtMensagemCupom)
        Me.tabGeral.Controls.Add(Me.GroupBox7)
        Me.tabGeral.Controls.Add(Me.Label43)
        Me.tabGeral.Controls.Add(Me.GroupBox2)
        Me.tabGeral.Controls.Add(Me.Label18)
        Me.tabGeral.Controls.Add(Me.chkAtualizarBanco)
        Me.tabGeral.Controls.Add(Me.txtVersao)
        Me.tabGeral.Controls.Add(Me.Label88)
        Me.tabGeral.Controls.Add(Me.Label26)
        Me.tabGeral.Controls.Add(Me.txtSenha)
        Me.tabGeral.Controls.Add(Me.Label3)
        Me.tabGeral.Controls.Add(Me.txtCodTerminal)
        Me.tabGeral.Controls.Add(Me.Label1)
        Me.tabGeral.Controls.Add(Me.txtCodEmpresas)
        Me.tabGeral.Location = New System.Drawing.Point(4, 22)
        Me.tabGeral.Name = "tabGeral"
        Me.tabGeral.Padding = New System.Windows.Forms.Padding(3, 0, 3, 0)
        Me.tabGeral.Size = New System.Drawing.Size(862, 471)
        Me.tabGeral.TabIndex = 0
        Me.tabGeral.Text = "Geral"
        Me.tabGeral.UseVisualStyleBackColor = True
        '
        'Label39
        '
        Me.Label39.AutoSize = True
        Me.Label39.Location = New System.Drawing.Point(6, 150)
        Me.Label39.Name = "Label39"
        Me.Label39.Size = New System.Drawing.Size(93, 13)
        Me.Label39.TabIndex = 136
        Me.Label39.Text = "Calcular Impostos:"
        '
        'chkCalcularImpostos
        '
        Me.chkCalcularImpostos.AutoSize = True
        Me.chkCalcularImpostos.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.chkCalcularImpostos.Location = New System.Drawing.Point(133, 150)
        Me.chkCalcularImpostos.Name = "chkCalcularImpostos"
        Me.chkCalcularImpostos.Size = New System.Drawing.Size(15, 14)
        Me.chkCalcularImpostos.TabIndex = 13
        Me.chkCalcularImpostos.UseVisualStyleBackColor = True
        '
        'GroupBox8
        '
        Me.GroupBox8.Controls.Add(Me.btnAssociarAssinaturaAC)
        Me.GroupBox8.Controls.Add(Me.btnGerarAssinaturaAC)
        Me.GroupBox8.Controls.Add(Me.txtVersaoLeiauteSAT)
        Me.GroupBox8.Controls.Add(Me.lblVersaoLeiauteSat)
        Me.GroupBox8.Controls.Add(Me.txtAssinaturaAc)
        Me.GroupBox8.Controls.Add(Me.txtCodigoAtivacaoSat)
        Me.GroupBox8.Controls.Add(Me.Label35)
        Me.GroupBox8.Controls.Add(Me.Label33)
        Me.GroupBox8.Controls.Add(Me.Label13)
        Me.GroupBox8.Controls.Add(Me.cmbModeloSat)
        Me.GroupBox8.Location = New System.Drawing.Point(9, 290)
        Me.GroupBox8.Name = "GroupBox8"
        Me.GroupBox8.Size = New System.Drawing.Size(404, 147)
        Me.GroupBox8.TabIndex = 133
        Me.GroupBox8.TabStop = False
        Me.GroupBox8.Text = "SAT "
        '
        'btnAssociarAssinaturaAC
        '
        Me.btnAssociarAssinaturaAC.Location = New System.Drawing.Point(248, 89)
        Me.btnAssociarAssinaturaAC.Name = "btnAssociarAssinaturaAC"
        Me.btnAssociarAssinaturaAC.Size = New System.Drawing.Size(148, 23)
        Me.btnAssociarAssinaturaAC.TabIndex = 142
        Me.btnAssociarAssinaturaAC.Text = "Associar Assinatura AC"
        Me.btnAssociarAssinaturaAC.UseVisualStyleBackColor = True
        '
        'btnGerarAssinaturaAC
        '
        Me.btnGerarAssinaturaAC.Location = New System.Drawing.Point(94, 89)
        Me.btnGerarAssinaturaAC.Name = "btnGerarAssinaturaAC"
        Me.btnGerarAssinaturaAC.Size = New System.Drawing.Size(148, 23)
        Me.btnGerarAssinaturaAC.TabIndex = 141
        Me.btnGerarAssinaturaAC.Text = "Gerar Assinatura AC"
        Me.btnGerarAssinaturaAC.UseVisualStyleBackColor = True
        '
        'txtVersaoLeiauteSAT
        '
        Me.txtVersaoLeiauteSAT.Location = New System.Drawing.Point(96, 114)
        Me.txtVersaoLeiauteSAT.Name = "txtVersaoLeiauteSAT"
        Me.txtVersaoLeiauteSAT.Size = New System.Drawing.Size(87, 20)
        Me.txtVersaoLeiauteSAT.TabIndex = 21
        '
        'lblVersaoLeiauteSat
        '
        Me.lblVersaoLeiauteSat.AutoSize = True
        Me.lblVersaoLeiauteSat.Location = New System.Drawing.Point(6, 115)
        Me.lblVersaoLeiauteSat.Name = "lblVersaoLeiauteSat"
        Me.lblVersaoLeiauteSat.Size = New System.Drawing.Size(81, 13)
        Me.lblVersaoLeiauteSat.TabIndex = 140
        Me.lblVersaoLeiauteSat.Text = "Versão Leiaute:"
        '
        'txtAssinaturaAc
        '
        Me.txtAssinaturaAc.Location = New System.Drawing.Point(95, 67)
        Me.txtAssinaturaAc.Name = "txtAssinaturaAc"
        Me.txtAssinaturaAc.Size = New System.Drawing.Size(301, 20)
        Me.txtAssinaturaAc.TabIndex = 20
        '
        'txtCodigoAtivacaoSat
        '
        Me.txtCodigoAtivacaoSat.Location = New System.Drawing.Point(95, 44)
        Me.txtCodigoAtivacaoSat.Name = "txtCodigoAtivacaoSat"
        Me.txtCodigoAtivacaoSat.Size = New System.Drawing.Size(206, 20)
        Me.txtCodigoAtivacaoSat.TabIndex = 19
        '
        'Label35
        '
        Me.Label35.AutoSize = True
        Me.Label35.Location = New System.Drawing.Point(6, 69)
        Me.Label35.Name = "Label35"
        Me.Label35.Size = New System.Drawing.Size(76, 13)
        Me.Label35.TabIndex = 137
        Me.Label35.Text = "Assinatura AC:"
        '
        'Label33
        '
        Me.Label33.AutoSize = True
        Me.Label33.Location = New System.Drawing.Point(6, 47)
        Me.Label33.Name = "Label33"
        Me.Label33.Size = New System.Drawing.Size(88, 13)
        Me.Label33.TabIndex = 136
        Me.Label33.Text = "Código Ativação:"
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Location = New System.Drawing.Point(6, 23)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(45, 13)
        Me.Label13.TabIndex = 135
        Me.Label13.Text = "Modelo:"
        '
        'cmbModeloSat
        '
        Me.cmbModeloSat.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmbModeloSat.FormattingEnabled = True
        Me.cmbModeloSat.Location = New System.Drawing.Point(95, 21)
        Me.cmbModeloSat.Name = "cmbModeloSat"
        Me.cmbModeloSat.Size = New System.Drawing.Size(206, 21)
        Me.cmbModeloSat.TabIndex = 18
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.rbtImpressoraWindows)
        Me.GroupBox1.Controls.Add(Me.cmbImpressoraNFCe)
        Me.GroupBox1.Controls.Add(Me.rbtEmPDF)
        Me.GroupBox1.Controls.Add(Me.rbtSemImpressora)
        Me.GroupBox1.Location = New System.Drawing.Point(9, 166)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(404, 122)
        Me.GroupBox1.TabIndex = 132
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Impressora"
        '
        'rbtImpressoraWindows
        '
        Me.rbtImpressoraWindows.AutoSize = True
        Me.rbtImpressoraWindows.Location = New System.Drawing.Point(6, 58)
        Me.rbtImpressoraWindows.Name = "rbtImpressoraWindows"
        Me.rbtImpressoraWindows.Size = New System.Drawing.Size(76, 17)
        Me.rbtImpressoraWindows.TabIndex = 16
        Me.rbtImpressoraWindows.TabStop = True
        Me.rbtImpressoraWindows.Text = "Impressora"
        Me.rbtImpressoraWindows.UseVisualStyleBackColor = True
        '
        'cmbImpressoraNFCe
        '
        Me.cmbImpressoraNFCe.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmbImpressoraNFCe.FormattingEnabled = True
        Me.cmbImpressoraNFCe.Location = New System.Drawing.Point(83, 57)
        Me.cmbImpressoraNFCe.Name = "cmbImpressoraNFCe"
        Me.cmbImpressoraNFCe.Size = New System.Drawing.Size(200, 21)
        Me.cmbImpressoraNFCe.TabIndex = 17
        '
        'rbtEmPDF
        '
        Me.rbtEmPDF.AutoSize = True
        Me.rbtEmPDF.Location = New System.Drawing.Point(6, 39)
        Me.rbtEmPDF.Name = "rbtEmPDF"
        Me.rbtEmPDF.Size = New System.Drawing.Size(114, 17)
        Me.rbtEmPDF.TabIndex = 15
        Me.rbtEmPDF.TabStop = True
        Me.rbtEmPDF.Text = "Impressão em PDF"
        Me.rbtEmPDF.UseVisualStyleBackColor = True
        '
        'rbtSemImpressora
        '
        Me.rbtSemImpressora.AutoSize = True
        Me.rbtSemImpressora.Location = New System.Drawing.Point(6, 19)
        Me.rbtSemImpressora.Name = "rbtSemImpressora"
        Me.rbtSemImpressora.Size = New System.Drawing.Size(100, 17)
        Me.rbtSemImpressora.TabIndex = 14
        Me.rbtSemImpressora.TabStop = True
        Me.rbtSemImpressora.Text = "Sem Impressora"
        Me.rbtSemImpressora.UseVisualStyleBackColor = True
        '
        'GroupBox15
        '
        Me.GroupBox15.Controls.Add(Me.chkValidarDescontoMaximoPrecoMinimoAdicionarProdutoVenda)
        Me.GroupBox15.Controls.Add(Me.chkSolicitarCpfCnpjConsumidorFinalVenda)
        Me.GroupBox15.Controls.Add(Me.chkSolicitarVendedorAuxiliar)
        Me.GroupBox15.Controls.Add(Me.chkSolicitarEnvioCpfSefaz)
        Me.GroupBox15.Controls.Add(Me.chkMostrarDescontoPromocaoItem)
        Me.GroupBox15.Controls.Add(Me.chkAgruparProdutosIguais)
        Me.GroupBox15.Controls.Add(Me.chkImprimirListagemConferencia)
        Me.GroupBox15.Controls.Add(Me.chkMostrarMarca)
        Me.GroupBox15.Controls.Add(Me.chkBloquearExclusaoItensVenda)
        Me.GroupBox15.Controls.Add(Me.chkLerProdutoCodigoGeradoBalanca)
        Me.GroupBox15.Controls.Add(Me.chkSolicitarTabelaPreco)
        Me.GroupBox15.Controls.Add(Me.chkSolicitarValorFrete)
        Me.GroupBox15.Controls.Add(Me.chkAbrirEntregaMercFinalizarVenda)
        Me.GroupBox15.Controls.Add(Me.chkAbrirGavetaFinalizaVenda)
        Me.GroupBox15.Controls.Add(Me.chkImprimirOrdemEntrega)
        Me.GroupBox15.Controls.Add(Me.chkOcultarEstoque)
        Me.GroupBox15.Controls.Add(Me.chkObrigarPreVendaFaturamento)
        Me.GroupBox15.Controls.Add(Me.chkSolicitarLoginCancelarPreVenda)
        Me.GroupBox15.Controls.Add(Me.chkMostrarImagensProdutos)
        Me.GroupBox15.Controls.Add(Me.chkSolicitarLoginCancelarItemVenda)
        Me.GroupBox15.Controls.Add(Me.chkUsarControleConferencia)
        Me.GroupBox15.Controls.Add(Me.chkSolicitarObservacaoProduto)
        Me.GroupBox15.Controls.Add(Me.chkTelaInteira)
        Me.GroupBox15.Controls.Add(Me.chkImprimirComprovanteVenda)
        Me.GroupBox15.Controls.Add(Me.chkUsarPesquisaReferencia)
        Me.GroupBox15.Controls.Add(Me.chkBloquearCancelamentoCupom)
        Me.GroupBox15.Controls.Add(Me.chkMostrarReferencia)
        Me.GroupBox15.Controls.Add(Me.chkBloquearExclusaoPreVenda)
        Me.GroupBox15.Controls.Add(Me.chkUsarControleEntrega)
        Me.GroupBox15.Controls.Add(Me.chkUsarNumeroAtendimento)
        Me.GroupBox15.Controls.Add(Me.chkSolicitarBancoFinalizarVenda)
        Me.GroupBox15.Controls.Add(Me.chkImprimePreVenda)
        Me.GroupBox15.Controls.Add(Me.chkBloquearVendaEstoqueNegativo)
        Me.GroupBox15.Controls.Add(Me.chkSolicitarDescontoAcrescimo)
        Me.GroupBox15.Controls.Add(Me.chkMostrarEstoqueDisponivel)
        Me.GroupBox15.Controls.Add(Me.chkMostrarProdutosSemEstoque)
        Me.GroupBox15.Controls.Add(Me.chkPermiteAlterarPreco)
        Me.GroupBox15.Location = New System.Drawing.Point(419, 37)
        Me.GroupBox15.Name = "GroupBox15"
        Me.GroupBox15.Size = New System.Drawing.Size(434, 431)
        Me.GroupBox15.TabIndex = 131
        Me.GroupBox15.TabStop = False
        Me.GroupBox15.Text = "Opções"
        '
        'chkValidarDescontoMaximoPrecoMinimoAdicionarProdutoVenda
        '
        Me.chkValidarDescontoMaximoPrecoMinimoAdicionarProdutoVenda.Location = New System.Drawing.Point(8, 199)
        Me.chkValidarDescontoMaximoPrecoMinimoAdicionarProdutoVenda.Margin = New System.Windows.Forms.Padding(2)
        Me.chkValidarDescontoMaximoPrecoMinimoAdicionarProdutoVenda.Name = "chkValidarDescontoMaximoPrecoMinimoAdicionarProdutoVenda"
        Me.chkValidarDescontoMaximoPrecoMinimoAdicionarProdutoVenda.Size = New System.Drawing.Size(212, 37)
        Me.chkValidarDescontoMaximoPrecoMinimoAdicionarProdutoVenda.TabIndex = 128
        Me.chkValidarDescontoMaximoPrecoMinimoAdicionarProdutoVenda.Text = "Validar desconto máximo/preço mínimo ao adicionar produto na venda"
        Me.chkValidarDescontoMaximoPrecoMinimoAdicionarProdutoVenda.UseVisualStyleBackColor = True
        '
        'chkSolicitarCpfCnpjConsumidorFinalVenda
        '
        Me.chkSolicitarCpfCnpjConsumidorFinalVenda.Location = New System.Drawing.Point(226, 386)
        Me.chkSolicitarCpfCnpjConsumidorFinalVenda.Margin = New System.Windows.Forms.Padding(2)
        Me.chkSolicitarCpfCnpjConsumidorFinalVenda.Name = "chkSolicitarCpfCnpjConsumidorFinalVenda"
        Me.chkSolicitarCpfCnpjConsumidorFinalVenda.Size = New System.Drawing.Size(212, 37)
        Me.chkSolicitarCpfCnpjConsumidorFinalVenda.TabIndex = 128
        Me.chkSolicitarCpfCnpjConsumidorFinalVenda.Text = "Solicitar CPF/CNPJ consumidor final na venda"
        Me.chkSolicitarCpfCnpjConsumidorFinalVenda.UseVisualStyleBackColor = True
        '
        'chkSolicitarVendedorAuxiliar
        '
        Me.chkSolicitarVendedorAuxiliar.AutoSize = True
        Me.chkSolicitarVendedorAuxiliar.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.chkSolicitarVendedorAuxiliar.Location = New System.Drawing.Point(226, 37)
        Me.chkSolicitarVendedorAuxiliar.Name = "chkSolicitarVendedorAuxiliar"
        Me.chkSolicitarVendedorAuxiliar.Size = New System.Drawing.Size(148, 17)
        Me.chkSolicitarVendedorAuxiliar.TabIndex = 127
        Me.chkSolicitarVendedorAuxiliar.Text = "Solicitar Vendedor Auxiliar"
        Me.chkSolicitarVendedorAuxiliar.UseVisualStyleBackColor = True
        '
        'chkSolicitarEnvioCpfSefaz
        '
        Me.chkSolicitarEnvioCpfSefaz.AutoSize = True
        Me.chkSolicitarEnvioCpfSefaz.Location = New System.Drawing.Point(226, 368)
        Me.chkSolicitarEnvioCpfSefaz.Name = "chkSolicitarEnvioCpfSefaz"
        Me.chkSolicitarEnvioCpfSefaz.Size = New System.Drawing.Size(170, 17)
        Me.chkSolicitarEnvioCpfSefaz.TabIndex = 55
        Me.chkSolicitarEnvioCpfSefaz.Text = "Solicitar Envio de CPF a Sefaz"
        Me.chkSolicitarEnvioCpfSefaz.UseVisualStyleBackColor = True
        '
        'chkMostrarDescontoPromocaoItem
        '
        Me.chkMostrarDescontoPromocaoItem.Location = New System.Drawing.Point(8, 394)
        Me.chkMostrarDescontoPromocaoItem.Margin = New System.Windows.Forms.Padding(2)
        Me.chkMostrarDescontoPromocaoItem.Name = "chkMostrarDescontoPromocaoItem"
        Me.chkMostrarDescontoPromocaoItem.Size = New System.Drawing.Size(212, 37)
        Me.chkMostrarDescontoPromocaoItem.TabIndex = 38
        Me.chkMostrarDescontoPromocaoItem.Text = "Mostrar Desconto Promoção por Item Venda"
        Me.chkMostrarDescontoPromocaoItem.UseVisualStyleBackColor = True
        '
        'chkAgruparProdutosIguais
        '
        Me.chkAgruparProdutosIguais.AutoSize = True
        Me.chkAgruparProdutosIguais.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!)
        Me.chkAgruparProdutosIguais.Location = New System.Drawing.Point(8, 373)
        Me.chkAgruparProdutosIguais.Name = "chkAgruparProdutosIguais"
        Me.chkAgruparProdutosIguais.Size = New System.Drawing.Size(139, 17)
        Me.chkAgruparProdutosIguais.TabIndex = 37
        Me.chkAgruparProdutosIguais.Text = "Agrupar Produtos Iguais"
        Me.chkAgruparProdutosIguais.UseVisualStyleBackColor = True
        '
        'chkImprimirListagemConferencia
        '
        Me.chkImprimirListagemConferencia.AutoSize = True
        Me.chkImprimirListagemConferencia.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.chkImprimirListagemConferencia.Location = New System.Drawing.Point(226, 280)
        Me.chkImprimirListagemConferencia.Name = "chkImprimirListagemConferencia"
        Me.chkImprimirListagemConferencia.Size = New System.Drawing.Size(181, 17)
        Me.chkImprimirListagemConferencia.TabIndex = 51
        Me.chkImprimirListagemConferencia.Text = "Imprimir Listagem de Conferência"
        Me.chkImprimirListagemConferencia.UseVisualStyleBackColor = True
        '
        'chkMostrarMarca
        '
        Me.chkMostrarMarca.AutoSize = True
        Me.chkMostrarMarca.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.chkMostrarMarca.Location = New System.Drawing.Point(226, 93)
        Me.chkMostrarMarca.Name = "chkMostrarMarca"
        Me.chkMostrarMarca.Size = New System.Drawing.Size(94, 17)
        Me.chkMostrarMarca.TabIndex = 42
        Me.chkMostrarMarca.Text = "Mostrar Marca"
        Me.chkMostrarMarca.UseVisualStyleBackColor = True
        '
        'chkBloquearExclusaoItensVenda
        '
        Me.chkBloquearExclusaoItensVenda.AutoSize = True
        Me.chkBloquearExclusaoItensVenda.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.chkBloquearExclusaoItensVenda.Location = New System.Drawing.Point(8, 74)
        Me.chkBloquearExclusaoItensVenda.Name = "chkBloquearExclusaoItensVenda"
        Me.chkBloquearExclusaoItensVenda.Size = New System.Drawing.Size(204, 17)
        Me.chkBloquearExclusaoItensVenda.TabIndex = 25
        Me.chkBloquearExclusaoItensVenda.Text = "Bloquear Exclusão de Itens da Venda"
        Me.chkBloquearExclusaoItensVenda.UseVisualStyleBackColor = True
        '
        'chkLerProdutoCodigoGeradoBalanca
        '
        Me.chkLerProdutoCodigoGeradoBalanca.AutoSize = True
        Me.chkLerProdutoCodigoGeradoBalanca.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.chkLerProdutoCodigoGeradoBalanca.Location = New System.Drawing.Point(226, 346)
        Me.chkLerProdutoCodigoGeradoBalanca.Name = "chkLerProdutoCodigoGeradoBalanca"
        Me.chkLerProdutoCodigoGeradoBalanca.Size = New System.Drawing.Size(208, 17)
        Me.chkLerProdutoCodigoGeradoBalanca.TabIndex = 54
        Me.chkLerProdutoCodigoGeradoBalanca.Text = "Ler Código Barras Gerado por Balança"
        Me.chkLerProdutoCodigoGeradoBalanca.UseVisualStyleBackColor = True
        '
        'chkSolicitarTabelaPreco
        '
        Me.chkSolicitarTabelaPreco.AutoSize = True
        Me.chkSolicitarTabelaPreco.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.chkSolicitarTabelaPreco.Location = New System.Drawing.Point(8, 350)
        Me.chkSolicitarTabelaPreco.Name = "chkSolicitarTabelaPreco"
        Me.chkSolicitarTabelaPreco.Size = New System.Drawing.Size(145, 17)
        Me.chkSolicitarTabelaPreco.TabIndex = 36
        Me.chkSolicitarTabelaPreco.Text = "Solicitar Tabela de Preço"
        Me.chkSolicitarTabelaPreco.UseVisualStyleBackColor = True
        '
        'chkSolicitarValorFrete
        '
        Me.chkSolicitarValorFrete.AutoSize = True
        Me.chkSolicitarValorFrete.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.chkSolicitarValorFrete.Location = New System.Drawing.Point(8, 238)
        Me.chkSolicitarValorFrete.Name = "chkSolicitarValorFrete"
        Me.chkSolicitarValorFrete.Size = New System.Drawing.Size(117, 17)
        Me.chkSolicitarValorFrete.TabIndex = 31
        Me.chkSolicitarValorFrete.Text = "Solicitar Valor Frete"
        Me.chkSolicitarValorFrete.UseVisualStyleBackColor = True
        '
        'chkAbrirEntregaMercFinalizarVenda
        '
        Me.chkAbrirEntregaMercFinalizarVenda.AutoSize = True
        Me.chkAbrirEntregaMercFinalizarVenda.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.chkAbrirEntregaMercFinalizarVenda.Location = New System.Drawing.Point(8, 327)
        Me.chkAbrirEntregaMercFinalizarVenda.Name = "chkAbrirEntregaMercFinalizarVenda"
        Me.chkAbrirEntregaMercFinalizarVenda.Size = New System.Drawing.Size(192, 17)
        Me.chkAbrirEntregaMercFinalizarVenda.TabIndex = 35
        Me.chkAbrirEntregaMercFinalizarVenda.Text = "Abrir Entrega Merc. Finalizar Venda"
        Me.chkAbrirEntregaMercFinalizarVenda.UseVisualStyleBackColor = True
        '
        'chkAbrirGavetaFinalizaVenda
        '
        Me.chkAbrirGavetaFinalizaVenda.AutoSize = True
        Me.chkAbrirGavetaFinalizaVenda.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.chkAbrirGavetaFinalizaVenda.Location = New System.Drawing.Point(8, 304)
        Me.chkAbrirGavetaFinalizaVenda.Name = "chkAbrirGavetaFinalizaVenda"
        Me.chkAbrirGavetaFinalizaVenda.Size = New System.Drawing.Size(157, 17)
        Me.chkAbrirGavetaFinalizaVenda.TabIndex = 34
        Me.chkAbrirGavetaFinalizaVenda.Text = "Abrir Gaveta Finaliza Venda"
        Me.chkAbrirGavetaFinalizaVenda.UseVisualStyleBackColor = True
        '
        'chkImprimirOrdemEntrega
        '
        Me.chkImprimirOrdemEntrega.AutoSize = True
        Me.chkImprimirOrdemEntrega.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.chkImprimirOrdemEntrega.Location = New System.Drawing.Point(226, 259)
        Me.chkImprimirOrdemEntrega.Name = "chkImprimirOrdemEntrega"
        Me.chkImprimirOrdemEntrega.Size = New System.Drawing.Size(135, 17)
        Me.chkImprimirOrdemEntrega.TabIndex = 50
        Me.chkImprimirOrdemEntrega.Text = "Imprimir Ordem Entrega"
        Me.chkImprimirOrdemEntrega.UseVisualStyleBackColor = True
        '
        'chkOcultarEstoque
        '
        Me.chkOcultarEstoque.AutoSize = True
        Me.chkOcultarEstoque.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.chkOcultarEstoque.Location = New System.Drawing.Point(226, 325)
        Me.chkOcultarEstoque.Name = "chkOcultarEstoque"
        Me.chkOcultarEstoque.Size = New System.Drawing.Size(102, 17)
        Me.chkOcultarEstoque.TabIndex = 53
        Me.chkOcultarEstoque.Text = "Ocultar Estoque"
        Me.chkOcultarEstoque.UseVisualStyleBackColor = True
        '
        'chkObrigarPreVendaFaturamento
        '
        Me.chkObrigarPreVendaFaturamento.AutoSize = True
        Me.chkObrigarPreVendaFaturamento.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.chkObrigarPreVendaFaturamento.Location = New System.Drawing.Point(226, 304)
        Me.chkObrigarPreVendaFaturamento.Name = "chkObrigarPreVendaFaturamento"
        Me.chkObrigarPreVendaFaturamento.Size = New System.Drawing.Size(175, 17)
        Me.chkObrigarPreVendaFaturamento.TabIndex = 52
        Me.chkObrigarPreVendaFaturamento.Text = "Obrigar Pré-Venda Faturamento"
        Me.chkObrigarPreVendaFaturamento.UseVisualStyleBackColor = True
        '
        'chkSolicitarLoginCancelarPreVenda
        '
        Me.chkSolicitarLoginCancelarPreVenda.AutoSize = True
        Me.chkSolicitarLoginCancelarPreVenda.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.chkSolicitarLoginCancelarPreVenda.Location = New System.Drawing.Point(8, 37)
        Me.chkSolicitarLoginCancelarPreVenda.Name = "chkSolicitarLoginCancelarPreVenda"
        Me.chkSolicitarLoginCancelarPreVenda.Size = New System.Drawing.Size(211, 17)
        Me.chkSolicitarLoginCancelarPreVenda.TabIndex = 23
        Me.chkSolicitarLoginCancelarPreVenda.Text = "Solicitar Senha Func. Canc. Pré-Venda"
        Me.chkSolicitarLoginCancelarPreVenda.UseVisualStyleBackColor = True
        '
        'chkMostrarImagensProdutos
        '
        Me.chkMostrarImagensProdutos.AutoSize = True
        Me.chkMostrarImagensProdutos.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.chkMostrarImagensProdutos.Location = New System.Drawing.Point(226, 56)
        Me.chkMostrarImagensProdutos.Name = "chkMostrarImagensProdutos"
        Me.chkMostrarImagensProdutos.Size = New System.Drawing.Size(169, 17)
        Me.chkMostrarImagensProdutos.TabIndex = 40
        Me.chkMostrarImagensProdutos.Text = "Mostrar Imagens dos Produtos"
        Me.chkMostrarImagensProdutos.UseVisualStyleBackColor = True
        '
        'chkSolicitarLoginCancelarItemVenda
        '
        Me.chkSolicitarLoginCancelarItemVenda.AutoSize = True
        Me.chkSolicitarLoginCancelarItemVenda.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.chkSolicitarLoginCancelarItemVenda.Location = New System.Drawing.Point(8, 56)
        Me.chkSolicitarLoginCancelarItemVenda.Name = "chkSolicitarLoginCancelarItemVenda"
        Me.chkSolicitarLoginCancelarItemVenda.Size = New System.Drawing.Size(215, 17)
        Me.chkSolicitarLoginCancelarItemVenda.TabIndex = 24
        Me.chkSolicitarLoginCancelarItemVenda.Text = "Solicitar Senha Func. Canc. Item Venda"
        Me.chkSolicitarLoginCancelarItemVenda.UseVisualStyleBackColor = True
        '
        'chkUsarControleConferencia
        '
        Me.chkUsarControleConferencia.AutoSize = True
        Me.chkUsarControleConferencia.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.chkUsarControleConferencia.Location = New System.Drawing.Point(8, 135)
        Me.chkUsarControleConferencia.Name = "chkUsarControleConferencia"
        Me.chkUsarControleConferencia.Size = New System.Drawing.Size(150, 17)
        Me.chkUsarControleConferencia.TabIndex = 28
        Me.chkUsarControleConferencia.Text = "Usar Controle Conferência"
        Me.chkUsarControleConferencia.UseVisualStyleBackColor = True
        '
        'chkSolicitarObservacaoProduto
        '
        Me.chkSolicitarObservacaoProduto.AutoSize = True
        Me.chkSolicitarObservacaoProduto.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.chkSolicitarObservacaoProduto.Location = New System.Drawing.Point(8, 282)
        Me.chkSolicitarObservacaoProduto.Name = "chkSolicitarObservacaoProduto"
        Me.chkSolicitarObservacaoProduto.Size = New System.Drawing.Size(164, 17)
        Me.chkSolicitarObservacaoProduto.TabIndex = 33
        Me.chkSolicitarObservacaoProduto.Text = "Solicitar Observação Produto"
        Me.chkSolicitarObservacaoProduto.UseVisualStyleBackColor = True
        '
        'chkTelaInteira
        '
        Me.chkTelaInteira.AutoSize = True
        Me.chkTelaInteira.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.chkTelaInteira.Location = New System.Drawing.Point(8, 19)
        Me.chkTelaInteira.Name = "chkTelaInteira"
        Me.chkTelaInteira.Size = New System.Drawing.Size(79, 17)
        Me.chkTelaInteira.TabIndex = 22
        Me.chkTelaInteira.Text = "Tela Inteira"
        Me.chkTelaInteira.UseVisualStyleBackColor = True
        '
        'chkImprimirComprovanteVenda
        '
        Me.chkImprimirComprovanteVenda.AutoSize = True
        Me.chkImprimirComprovanteVenda.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.chkImprimirComprovanteVenda.Location = New System.Drawing.Point(226, 238)
        Me.chkImprimirComprovanteVenda.Name = "chkImprimirComprovanteVenda"
        Me.chkImprimirComprovanteVenda.Size = New System.Drawing.Size(161, 17)
        Me.chkImprimirComprovanteVenda.TabIndex = 49
        Me.chkImprimirComprovanteVenda.Text = "Imprimir Comprovante Venda"
        Me.chkImprimirComprovanteVenda.UseVisualStyleBackColor = True
        '
        'chkUsarPesquisaReferencia
        '
        Me.chkUsarPesquisaReferencia.AutoSize = True
        Me.chkUsarPesquisaReferencia.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.chkUsarPesquisaReferencia.Location = New System.Drawing.Point(8, 93)
        Me.chkUsarPesquisaReferencia.Name = "chkUsarPesquisaReferencia"
        Me.chkUsarPesquisaReferencia.Size = New System.Drawing.Size(167, 17)
        Me.chkUsarPesquisaReferencia.TabIndex = 26
        Me.chkUsarPesquisaReferencia.Text = "Usar Pesquisa por Referência"
        Me.chkUsarPesquisaReferencia.UseVisualStyleBackColor = True
        '
        'chkBloquearCancelamentoCupom
        '
        Me.chkBloquearCancelamentoCupom.AutoSize = True
        Me.chkBloquearCancelamentoCupom.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.chkBloquearCancelamentoCupom.Location = New System.Drawing.Point(226, 197)
        Me.chkBloquearCancelamentoCupom.Name = "chkBloquearCancelamentoCupom"
        Me.chkBloquearCancelamentoCupom.Size = New System.Drawing.Size(190, 17)
        Me.chkBloquearCancelamentoCupom.TabIndex = 47
        Me.chkBloquearCancelamentoCupom.Text = "Bloquear Cancelamento de Cupom"
        Me.chkBloquearCancelamentoCupom.UseVisualStyleBackColor = True
        '
        'chkMostrarReferencia
        '
        Me.chkMostrarReferencia.AutoSize = True
        Me.chkMostrarReferencia.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.chkMostrarReferencia.Location = New System.Drawing.Point(226, 75)
        Me.chkMostrarReferencia.Name = "chkMostrarReferencia"
        Me.chkMostrarReferencia.Size = New System.Drawing.Size(116, 17)
        Me.chkMostrarReferencia.TabIndex = 41
        Me.chkMostrarReferencia.Text = "Mostrar Referência"
        Me.chkMostrarReferencia.UseVisualStyleBackColor = True
        '
        'chkBloquearExclusaoPreVenda
        '
        Me.chkBloquearExclusaoPreVenda.AutoSize = True
        Me.chkBloquearExclusaoPreVenda.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.chkBloquearExclusaoPreVenda.Location = New System.Drawing.Point(226, 176)
        Me.chkBloquearExclusaoPreVenda.Name = "chkBloquearExclusaoPreVenda"
        Me.chkBloquearExclusaoPreVenda.Size = New System.Drawing.Size(184, 17)
        Me.chkBloquearExclusaoPreVenda.TabIndex = 46
        Me.chkBloquearExclusaoPreVenda.Text = "Bloquear Exclusão de PréVendas"
        Me.chkBloquearExclusaoPreVenda.UseVisualStyleBackColor = True
        '
        'chkUsarControleEntrega
        '
        Me.chkUsarControleEntrega.AutoSize = True
        Me.chkUsarControleEntrega.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.chkUsarControleEntrega.Location = New System.Drawing.Point(8, 113)
        Me.chkUsarControleEntrega.Name = "chkUsarControleEntrega"
        Me.chkUsarControleEntrega.Size = New System.Drawing.Size(130, 17)
        Me.chkUsarControleEntrega.TabIndex = 27
        Me.chkUsarControleEntrega.Text = "Usar Controle Entrega"
        Me.chkUsarControleEntrega.UseVisualStyleBackColor = True
        '
        'chkUsarNumeroAtendimento
        '
        Me.chkUsarNumeroAtendimento.AutoSize = True
        Me.chkUsarNumeroAtendimento.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.chkUsarNumeroAtendimento.Location = New System.Drawing.Point(8, 158)
        Me.chkUsarNumeroAtendimento.Name = "chkUsarNumeroAtendimento"
        Me.chkUsarNumeroAtendimento.Size = New System.Drawing.Size(165, 17)
        Me.chkUsarNumeroAtendimento.TabIndex = 29
        Me.chkUsarNumeroAtendimento.Text = "Usar Número de Atendimento"
        Me.chkUsarNumeroAtendimento.UseVisualStyleBackColor = True
        '
        'chkSolicitarBancoFinalizarVenda
        '
        Me.chkSolicitarBancoFinalizarVenda.AutoSize = True
        Me.chkSolicitarBancoFinalizarVenda.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.chkSolicitarBancoFinalizarVenda.Location = New System.Drawing.Point(8, 261)
        Me.chkSolicitarBancoFinalizarVenda.Name = "chkSolicitarBancoFinalizarVenda"
        Me.chkSolicitarBancoFinalizarVenda.Size = New System.Drawing.Size(187, 17)
        Me.chkSolicitarBancoFinalizarVenda.TabIndex = 32
        Me.chkSolicitarBancoFinalizarVenda.Text = "Solicitar Banco ao Finalizar Venda"
        Me.chkSolicitarBancoFinalizarVenda.UseVisualStyleBackColor = True
        '
        'chkImprimePreVenda
        '
        Me.chkImprimePreVenda.AutoSize = True
        Me.chkImprimePreVenda.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.chkImprimePreVenda.Location = New System.Drawing.Point(226, 217)
        Me.chkImprimePreVenda.Name = "chkImprimePreVenda"
        Me.chkImprimePreVenda.Size = New System.Drawing.Size(112, 17)
        Me.chkImprimePreVenda.TabIndex = 48
        Me.chkImprimePreVenda.Text = "Imprime PreVenda"
        Me.chkImprimePreVenda.UseVisualStyleBackColor = True
        '
        'chkBloquearVendaEstoqueNegativo
        '
        Me.chkBloquearVendaEstoqueNegativo.AutoSize = True
        Me.chkBloquearVendaEstoqueNegativo.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.chkBloquearVendaEstoqueNegativo.Location = New System.Drawing.Point(226, 154)
        Me.chkBloquearVendaEstoqueNegativo.Name = "chkBloquearVendaEstoqueNegativo"
        Me.chkBloquearVendaEstoqueNegativo.Size = New System.Drawing.Size(213, 17)
        Me.chkBloquearVendaEstoqueNegativo.TabIndex = 45
        Me.chkBloquearVendaEstoqueNegativo.Text = "Bloquear Venda com Estoque Negativo"
        Me.chkBloquearVendaEstoqueNegativo.UseVisualStyleBackColor = True
        '
        'chkSolicitarDescontoAcrescimo
        '
        Me.chkSolicitarDescontoAcrescimo.AutoSize = True
        Me.chkSolicitarDescontoAcrescimo.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.chkSolicitarDescontoAcrescimo.Location = New System.Drawing.Point(8, 180)
        Me.chkSolicitarDescontoAcrescimo.Name = "chkSolicitarDescontoAcrescimo"
        Me.chkSolicitarDescontoAcrescimo.Size = New System.Drawing.Size(183, 17)
        Me.chkSolicitarDescontoAcrescimo.TabIndex = 30
        Me.chkSolicitarDescontoAcrescimo.Text = "Solicitar Desc/Acrescimo no Item"
        Me.chkSolicitarDescontoAcrescimo.UseVisualStyleBackColor = True
        '
        'chkMostrarEstoqueDisponivel
        '
        Me.chkMostrarEstoqueDisponivel.AutoSize = True
        Me.chkMostrarEstoqueDisponivel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.chkMostrarEstoqueDisponivel.Location = New System.Drawing.Point(226, 111)
        Me.chkMostrarEstoqueDisponivel.Name = "chkMostrarEstoqueDisponivel"
        Me.chkMostrarEstoqueDisponivel.Size = New System.Drawing.Size(157, 17)
        Me.chkMostrarEstoqueDisponivel.TabIndex = 43
        Me.chkMostrarEstoqueDisponivel.Text = "Mostrar Estoque Disponível"
        Me.chkMostrarEstoqueDisponivel.UseVisualStyleBackColor = True
        '
        'chkMostrarProdutosSemEstoque
        '
        Me.chkMostrarProdutosSemEstoque.AutoSize = True
        Me.chkMostrarProdutosSemEstoque.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.chkMostrarProdutosSemEstoque.Location = New System.Drawing.Point(226, 132)
        Me.chkMostrarProdutosSemEstoque.Name = "chkMostrarProdutosSemEstoque"
        Me.chkMostrarProdutosSemEstoque.Size = New System.Drawing.Size(172, 17)
        Me.chkMostrarProdutosSemEstoque.TabIndex = 44
        Me.chkMostrarProdutosSemEstoque.Text = "Mostrar Produtos Sem Estoque"
        Me.chkMostrarProdutosSemEstoque.UseVisualStyleBackColor = True
        '
        'chkPermiteAlterarPreco
        '
        Me.chkPermiteAlterarPreco.AutoSize = True
        Me.chkPermiteAlterarPreco.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.chkPermiteAlterarPreco.Location = New System.Drawing.Point(226, 19)
        Me.chkPermiteAlterarPreco.Name = "chkPermiteAlterarPreco"
        Me.chkPermiteAlterarPreco.Size = New System.Drawing.Size(160, 17)
        Me.chkPermiteAlterarPreco.TabIndex = 39
        Me.chkPermiteAlterarPreco.Text = "Permite Alteração de Preços"
        Me.chkPermiteAlterarPreco.UseVisualStyleBackColor = True
        '
        'Label16
        '
        Me.Label16.AutoSize = True
        Me.Label16.Location = New System.Drawing.Point(6, 67)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(87, 13)
        Me.Label16.TabIndex = 123
        Me.Label16.Text = "Mensagem PDV:"
        '
        'txtMensagemPDV
        '
        Me.txtMensagemPDV.Location = New System.Drawing.Point(133, 64)
        Me.txtMensagemPDV.Name = "txtMensagemPDV"
        Me.txtMensagemPDV.Size = New System.Drawing.Size(280, 20)
        Me.txtMensagemPDV.TabIndex = 7
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.Location = New System.Drawing.Point(6, 41)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(98, 13)
        Me.Label15.TabIndex = 121
        Me.Label15.Text = "Mensagem Cupom:"
        '
        'txtMensagemCupom
        '
        Me.txtMensagemCupom.Location = New System.Drawing.Point(133, 38)
        Me.txtMensagemCupom.Name = "txtMensagemCupom"
        Me.txtMensagemCupom.Size = New System.Drawing.Size(280, 20)
        Me.txtMensagemCupom.TabIndex = 6
        '
        'GroupBox7
        '
        Me.GroupBox7.Controls.Add(Me.rbtinclusaoProdutoAutomatico)
        Me.GroupBox7.Controls.Add(Me.rbtInclusaoProdutoManual)
        Me.GroupBox7.Location = New System.Drawing.Point(133, 116)
        Me.GroupBox7.Name = "GroupBox7"
        Me.GroupBox7.Padding = New System.Windows.Forms.Padding(3, 0, 3, 0)
        Me.GroupBox7.Size = New System.Drawing.Size(149, 30)
        Me.GroupBox7.TabIndex = 119
        Me.GroupBox7.TabStop = False
        '
        'rbtinclusaoProdutoAutomatico
        '
        Me.rbtinclusaoProdutoAutomatico.AutoSize = True
        Me.rbtinclusaoProdutoAutomatico.Checked = True
        Me.rbtinclusaoProdutoAutomatico.Location = New System.Drawing.Point(4, 9)
        Me.rbtinclusaoProdutoAutomatico.Name = "rbtinclusaoProdutoAutomatico"
        Me.rbtinclusaoProdutoAutomatico.Size = New System.Drawing.Size(78, 17)
        Me.rbtinclusaoProdutoAutomatico.TabIndex = 11
        Me.rbtinclusaoProdutoAutomatico.TabStop = True
        Me.rbtinclusaoProdutoAutomatico.Text = "Automático"
        Me.rbtinclusaoProdutoAutomatico.UseVisualStyleBackColor = True
        '
        'rbtInclusaoProdutoManual
        '
        Me.rbtInclusaoProdutoManual.AutoSize = True
        Me.rbtInclusaoProdutoManual.Location = New System.Drawing.Point(82, 9)
        Me.rbtInclusaoProdutoManual.Name = "rbtInclusaoProdutoManual"
        Me.rbtInclusaoProdutoManual.Size = New System.Drawing.Size(60, 17)
        Me.rbtInclusaoProdutoManual.TabIndex = 12
        Me.rbtInclusaoProdutoManual.Text = "Manual"
        Me.rbtInclusaoProdutoManual.UseVisualStyleBackColor = True
        '
        'Label43
        '
        Me.Label43.AutoSize = True
        Me.Label43.Location = New System.Drawing.Point(6, 128)
        Me.Label43.Name = "Label43"
        Me.Label43.Size = New System.Drawing.Size(124, 13)
        Me.Label43.TabIndex = 118
        Me.Label43.Text = "Inclusão Produto Venda:"
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.rbtPreVendaNunca)
        Me.GroupBox2.Controls.Add(Me.rbtPreVendaSempre)
        Me.GroupBox2.Controls.Add(Me.rbtPreVendaPerguntar)
        Me.GroupBox2.Location = New System.Drawing.Point(133, 85)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Padding = New System.Windows.Forms.Padding(3, 0, 3, 0)
        Me.GroupBox2.Size = New System.Drawing.Size(200, 30)
        Me.GroupBox2.TabIndex = 115
        Me.GroupBox2.TabStop = False
        '
        'rbtPreVendaNunca
        '
        Me.rbtPreVendaNunca.AutoSize = True
        Me.rbtPreVendaNunca.Checked = True
        Me.rbtPreVendaNunca.Location = New System.Drawing.Point(6, 9)
        Me.rbtPreVendaNunca.Name = "rbtPreVendaNunca"
        Me.rbtPreVendaNunca.Size = New System.Drawing.Size(57, 17)
        Me.rbtPreVendaNunca.TabIndex = 8
        Me.rbtPreVendaNunca.TabStop = True
        Me.rbtPreVendaNunca.Text = "Nunca"
        Me.rbtPreVendaNunca.UseVisualStyleBackColor = True
        '
        'rbtPreVendaSempre
        '
        Me.rbtPreVendaSempre.AutoSize = True
        Me.rbtPreVendaSempre.Location = New System.Drawing.Point(64, 9)
        Me.rbtPreVendaSempre.Name = "rbtPreVendaSempre"
        Me.rbtPreVendaSempre.Size = New System.Drawing.Size(61, 17)
        Me.rbtPreVendaSempre.TabIndex = 9
        Me.rbtPreVendaSempre.Text = "Sempre"
        Me.rbtPreVendaSempre.UseVisualStyleBackColor = True
        '
        'rbtPreVendaPerguntar
        '
        Me.rbtPreVendaPerguntar.AutoSize = True
        Me.rbtPreVendaPerguntar.Location = New System.Drawing.Point(125, 9)
        Me.rbtPreVendaPerguntar.Name = "rbtPreVendaPerguntar"
        Me.rbtPreVendaPerguntar.Size = New System.Drawing.Size(71, 17)
        Me.rbtPreVendaPerguntar.TabIndex = 10
        Me.rbtPreVendaPerguntar.Text = "Perguntar"
        Me.rbtPreVendaPerguntar.UseVisualStyleBackColor = True
        '
        'Label18
        '
        Me.Label18.AutoSize = True
        Me.Label18.Location = New System.Drawing.Point(6, 97)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(57, 13)
        Me.Label18.TabIndex = 112
        Me.Label18.Text = "PréVenda:"
        '
        'chkAtualizarBanco
        '
        Me.chkAtualizarBanco.AutoSize = True
        Me.chkAtualizarBanco.Location = New System.Drawing.Point(747, 14)
        Me.chkAtualizarBanco.Name = "chkAtualizarBanco"
        Me.chkAtualizarBanco.Size = New System.Drawing.Size(100, 17)
        Me.chkAtualizarBanco.TabIndex = 5
        Me.chkAtualizarBanco.Text = "Atualizar Banco"
        Me.chkAtualizarBanco.UseVisualStyleBackColor = True
        '
        'txtVersao
        '
        Me.txtVersao.Location = New System.Drawing.Point(631, 12)
        Me.txtVersao.Name = "txtVersao"
        Me.txtVersao.Size = New System.Drawing.Size(110, 20)
        Me.txtVersao.TabIndex = 4
        '
        'Label88
        '
        Me.Label88.AutoSize = True
        Me.Label88.Location = New System.Drawing.Point(582, 15)
        Me.Label88.Name = "Label88"
        Me.Label88.Size = New System.Drawing.Size(43, 13)
        Me.Label88.TabIndex = 109
        Me.Label88.Text = "Versão:"
        '
        'Label26
        '
        Me.Label26.AutoSize = True
        Me.Label26.Location = New System.Drawing.Point(383, 15)
        Me.Label26.Name = "Label26"
        Me.Label26.Size = New System.Drawing.Size(41, 13)
        Me.Label26.TabIndex = 37
        Me.Label26.Text = "Senha:"
        '
        'txtSenha
        '
        Me.txtSenha.Location = New System.Drawing.Point(438, 12)
        Me.txtSenha.Name = "txtSenha"
        Me.txtSenha.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtSenha.Size = New System.Drawing.Size(71, 20)
        Me.txtSenha.TabIndex = 3
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(220, 15)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(50, 13)
        Me.Label3.TabIndex = 35
        Me.Label3.Text = "Terminal:"
        '
        'txtCodTerminal
        '
        Me.txtCodTerminal.Location = New System.Drawing.Point(285, 12)
        Me.txtCodTerminal.Name = "txtCodTerminal"
        Me.txtCodTerminal.Size = New System.Drawing.Size(71, 20)
        Me.txtCodTerminal.TabIndex = 2
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(6, 15)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(102, 13)
        Me.Label1.TabIndex = 33
        Me.Label1.Text = "Código da Empresa:"
        '
        'txtCodEmpresas
        '
        Me.txtCodEmpresas.Location = New System.Drawing.Point(133, 12)
        Me.txtCodEmpresas.Name = "txtCodEmpresas"
        Me.txtCodEmpresas.Size = New System.Drawing.Size(60, 20)
        Me.txtCodEmpresas.TabIndex = 1
        '
        'tabAdicionais
        '
        Me.tabAdicionais.Controls.Add(Me.txtPercentualDescontoFormaPagamentoCheque)
        Me.tabAdicionais.Controls.Add(Me.lblPercentualDescontoFormaPagamentoCheque)
        Me.tabAdicionais.Controls.Add(Me.txtPercentualDescontoFormaPagamentoDinheiro)
        Me.tabAdicionais.Controls.Add(Me.lblPercentualDescontoFormaPagamentoDinheiro)
        Me.tabAdicionais.Controls.Add(Me.chkSolicitarSenhaLiberacaoPreco)
        Me.tabAdicionais.Controls.Add(Me.cmbCodCondicoes)
        Me.tabAdicionais.Controls.Add(Me.chkNaoBloquearVendaClienteTitulosAtrasados)
        Me.tabAdicionais.Controls.Add(Me.txtNumeroViasCompVenda)
        Me.tabAdicionais.Controls.Add(Me.Label37)
        Me.tabAdicionais.Controls.Add(Me.txtPercentualDescontoMaximoDinheiro)
        Me.tabAdicionais.Controls.Add(Me.Label30)
        Me.tabAdicionais.Controls.Add(Me.txtNumeroViasNFCe)
        Me.tabAdicionais.Controls.Add(Me.Label29)
        Me.tabAdicionais.Controls.Add(Me.GroupBox11)
        Me.tabAdicionais.Controls.Add(Me.Label32)
        Me.tabAdicionais.Controls.Add(Me.txtCodOrdensServicosStatus)
        Me.tabAdicionais.Controls.Add(Me.lblCodOrdensServicosStatus)
        Me.tabAdicionais.Controls.Add(Me.Label82)
        Me.tabAdicionais.Controls.Add(Me.txtDescontoPadraoGeral)
        Me.tabAdicionais.Controls.Add(Me.Label8)
        Me.tabAdicionais.Controls.Add(Me.Label7)
        Me.tabAdicionais.Controls.Add(Me.Label85)
        Me.tabAdicionais.Controls.Add(Me.txtCasasDecimaisTotalItem)
        Me.tabAdicionais.Controls.Add(Me.Label84)
        Me.tabAdicionais.Controls.Add(Me.txtCodVendedorPadrao)
        Me.tabAdicionais.Controls.Add(Me.Label6)
        Me.tabAdicionais.Controls.Add(Me.Label4)
        Me.tabAdicionais.Controls.Add(Me.Label45)
        Me.tabAdicionais.Controls.Add(Me.txtCodNaturezaOperacaoPadrao2)
        Me.tabAdicionais.Controls.Add(Me.txtCodBancosPadrao)
        Me.tabAdicionais.Controls.Add(Me.Label34)
        Me.tabAdicionais.Controls.Add(Me.txtCodtabelaPreco3)
        Me.tabAdicionais.Controls.Add(Me.txtCodtabelaPreco2)
        Me.tabAdicionais.Controls.Add(Me.txtCodNaturezaOperacaoPadrao)
        Me.tabAdicionais.Controls.Add(Me.Label19)
        Me.tabAdicionais.Controls.Add(Me.Label17)
        Me.tabAdicionais.Controls.Add(Me.txtSerie2)
        Me.tabAdicionais.Controls.Add(Me.txtCodClientesConsumidorFinal)
        Me.tabAdicionais.Controls.Add(Me.Label5)
        Me.tabAdicionais.Controls.Add(Me.txtCodtabelaPreco)
        Me.tabAdicionais.Controls.Add(Me.txtQuantidadePadrao)
        Me.tabAdicionais.Controls.Add(Me.Label2)
        Me.tabAdicionais.Controls.Add(Me.txtSerie)
        Me.tabAdicionais.Location = New System.Drawing.Point(4, 22)
        Me.tabAdicionais.Name = "tabAdicionais"
        Me.tabAdicionais.Padding = New System.Windows.Forms.Padding(3)
        Me.tabAdicionais.Size = New System.Drawing.Size(862, 471)
        Me.tabAdicionais.TabIndex = 1
        Me.tabAdicionais.Text = "Adicionais"
        Me.tabAdicionais.UseVisualStyleBackColor = True
        '
        'txtPercentualDescontoFormaPagamentoCheque
        '
        Me.txtPercentualDescontoFormaPagamentoCheque.Location = New System.Drawing.Point(456, 61)
        Me.txtPercentualDescontoFormaPagamentoCheque.Name = "txtPercentualDescontoFormaPagamentoCheque"
        Me.txtPercentualDescontoFormaPagamentoCheque.Size = New System.Drawing.Size(71, 20)
        Me.txtPercentualDescontoFormaPagamentoCheque.TabIndex = 169
        '
        'lblPercentualDescontoFormaPagamentoCheque
        '
        Me.lblPercentualDescontoFormaPagamentoCheque.AutoSize = True
        Me.lblPercentualDescontoFormaPagamentoCheque.Location = New System.Drawing.Point(262, 64)
        Me.lblPercentualDescontoFormaPagamentoCheque.Name = "lblPercentualDescontoFormaPagamentoCheque"
        Me.lblPercentualDescontoFormaPagamentoCheque.Size = New System.Drawing.Size(179, 13)
        Me.lblPercentualDescontoFormaPagamentoCheque.TabIndex = 170
        Me.lblPercentualDescontoFormaPagamentoCheque.Text = "% Desconto Forma de Pgto Cheque:"
        '
        'txtPercentualDescontoFormaPagamentoDinheiro
        '
        Me.txtPercentualDescontoFormaPagamentoDinheiro.Location = New System.Drawing.Point(456, 36)
        Me.txtPercentualDescontoFormaPagamentoDinheiro.Name = "txtPercentualDescontoFormaPagamentoDinheiro"
        Me.txtPercentualDescontoFormaPagamentoDinheiro.Size = New System.Drawing.Size(71, 20)
        Me.txtPercentualDescontoFormaPagamentoDinheiro.TabIndex = 167
        '
        'lblPercentualDescontoFormaPagamentoDinheiro
        '
        Me.lblPercentualDescontoFormaPagamentoDinheiro.AutoSize = True
        Me.lblPercentualDescontoFormaPagamentoDinheiro.Location = New System.Drawing.Point(262, 39)
        Me.lblPercentualDescontoFormaPagamentoDinheiro.Name = "lblPercentualDescontoFormaPagamentoDinheiro"
        Me.lblPercentualDescontoFormaPagamentoDinheiro.Size = New System.Drawing.Size(181, 13)
        Me.lblPercentualDescontoFormaPagamentoDinheiro.TabIndex = 168
        Me.lblPercentualDescontoFormaPagamentoDinheiro.Text = "% Desconto Forma de Pgto Dinheiro:"
        '
        'chkSolicitarSenhaLiberacaoPreco
        '
        Me.chkSolicitarSenhaLiberacaoPreco.AutoSize = True
        Me.chkSolicitarSenhaLiberacaoPreco.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.chkSolicitarSenhaLiberacaoPreco.Location = New System.Drawing.Point(542, 156)
        Me.chkSolicitarSenhaLiberacaoPreco.Name = "chkSolicitarSenhaLiberacaoPreco"
        Me.chkSolicitarSenhaLiberacaoPreco.Size = New System.Drawing.Size(306, 17)
        Me.chkSolicitarSenhaLiberacaoPreco.TabIndex = 24
        Me.chkSolicitarSenhaLiberacaoPreco.Text = "Solicitar Senha Liberação Produto Abaixo do Preço Mínimo"
        Me.chkSolicitarSenhaLiberacaoPreco.UseVisualStyleBackColor = True
        '
        'cmbCodCondicoes
        '
        Me.cmbCodCondicoes.FormattingEnabled = True
        Me.cmbCodCondicoes.Location = New System.Drawing.Point(709, 11)
        Me.cmbCodCondicoes.Name = "cmbCodCondicoes"
        Me.cmbCodCondicoes.Size = New System.Drawing.Size(140, 21)
        Me.cmbCodCondicoes.TabIndex = 18
        '
        'chkNaoBloquearVendaClienteTitulosAtrasados
        '
        Me.chkNaoBloquearVendaClienteTitulosAtrasados.AutoSize = True
        Me.chkNaoBloquearVendaClienteTitulosAtrasados.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.chkNaoBloquearVendaClienteTitulosAtrasados.Location = New System.Drawing.Point(542, 133)
        Me.chkNaoBloquearVendaClienteTitulosAtrasados.Name = "chkNaoBloquearVendaClienteTitulosAtrasados"
        Me.chkNaoBloquearVendaClienteTitulosAtrasados.Size = New System.Drawing.Size(293, 17)
        Me.chkNaoBloquearVendaClienteTitulosAtrasados.TabIndex = 23
        Me.chkNaoBloquearVendaClienteTitulosAtrasados.Text = "Não Bloquear Venda para Cliente com Títulos Atrasados"
        Me.chkNaoBloquearVendaClienteTitulosAtrasados.UseVisualStyleBackColor = True
        '
        'txtNumeroViasCompVenda
        '
        Me.txtNumeroViasCompVenda.Location = New System.Drawing.Point(177, 391)
        Me.txtNumeroViasCompVenda.Name = "txtNumeroViasCompVenda"
        Me.txtNumeroViasCompVenda.Size = New System.Drawing.Size(71, 20)
        Me.txtNumeroViasCompVenda.TabIndex = 16
        '
        'Label37
        '
        Me.Label37.AutoSize = True
        Me.Label37.Location = New System.Drawing.Point(6, 394)
        Me.Label37.Name = "Label37"
        Me.Label37.Size = New System.Drawing.Size(152, 13)
        Me.Label37.TabIndex = 166
        Me.Label37.Text = "Número de Vias Comp. Venda:"
        '
        'txtPercentualDescontoMaximoDinheiro
        '
        Me.txtPercentualDescontoMaximoDinheiro.Location = New System.Drawing.Point(456, 12)
        Me.txtPercentualDescontoMaximoDinheiro.Name = "txtPercentualDescontoMaximoDinheiro"
        Me.txtPercentualDescontoMaximoDinheiro.Size = New System.Drawing.Size(71, 20)
        Me.txtPercentualDescontoMaximoDinheiro.TabIndex = 17
        '
        'Label30
        '
        Me.Label30.AutoSize = True
        Me.Label30.Location = New System.Drawing.Point(262, 15)
        Me.Label30.Name = "Label30"
        Me.Label30.Size = New System.Drawing.Size(191, 13)
        Me.Label30.TabIndex = 164
        Me.Label30.Text = "Percentual Desconto Máximo Dinheiro:"
        '
        'txtNumeroViasNFCe
        '
        Me.txtNumeroViasNFCe.Location = New System.Drawing.Point(177, 366)
        Me.txtNumeroViasNFCe.Name = "txtNumeroViasNFCe"
        Me.txtNumeroViasNFCe.Size = New System.Drawing.Size(71, 20)
        Me.txtNumeroViasNFCe.TabIndex = 15
        '
        'Label29
        '
        Me.Label29.AutoSize = True
        Me.Label29.Location = New System.Drawing.Point(6, 369)
        Me.Label29.Name = "Label29"
        Me.Label29.Size = New System.Drawing.Size(115, 13)
        Me.Label29.TabIndex = 160
        Me.Label29.Text = "Número de Vias NFCe:"
        '
        'GroupBox11
        '
        Me.GroupBox11.Controls.Add(Me.rbtLimiteCreditoBloquearLiberarSenha)
        Me.GroupBox11.Controls.Add(Me.rbtLimiteCreditoNaoControlar)
        Me.GroupBox11.Controls.Add(Me.rbtLimiteCreditoAvisar)
        Me.GroupBox11.Controls.Add(Me.rbtLimiteCreditoBloquear)
        Me.GroupBox11.Location = New System.Drawing.Point(544, 41)
        Me.GroupBox11.Name = "GroupBox11"
        Me.GroupBox11.Size = New System.Drawing.Size(209, 86)
        Me.GroupBox11.TabIndex = 153
        Me.GroupBox11.TabStop = False
        Me.GroupBox11.Text = "Limite de Crédito"
        '
        'rbtLimiteCreditoBloquearLiberarSenha
        '
        Me.rbtLimiteCreditoBloquearLiberarSenha.AutoSize = True
        Me.rbtLimiteCreditoBloquearLiberarSenha.Location = New System.Drawing.Point(6, 62)
        Me.rbtLimiteCreditoBloquearLiberarSenha.Name = "rbtLimiteCreditoBloquearLiberarSenha"
        Me.rbtLimiteCreditoBloquearLiberarSenha.Size = New System.Drawing.Size(168, 17)
        Me.rbtLimiteCreditoBloquearLiberarSenha.TabIndex = 22
        Me.rbtLimiteCreditoBloquearLiberarSenha.Text = "Bloquear e Liberar com Senha"
        Me.rbtLimiteCreditoBloquearLiberarSenha.UseVisualStyleBackColor = True
        '
        'rbtLimiteCreditoNaoControlar
        '
        Me.rbtLimiteCreditoNaoControlar.AutoSize = True
        Me.rbtLimiteCreditoNaoControlar.Checked = True
        Me.rbtLimiteCreditoNaoControlar.Location = New System.Drawing.Point(6, 16)
        Me.rbtLimiteCreditoNaoControlar.Name = "rbtLimiteCreditoNaoControlar"
        Me.rbtLimiteCreditoNaoControlar.Size = New System.Drawing.Size(90, 17)
        Me.rbtLimiteCreditoNaoControlar.TabIndex = 19
        Me.rbtLimiteCreditoNaoControlar.TabStop = True
        Me.rbtLimiteCreditoNaoControlar.Text = "Não Controlar"
        Me.rbtLimiteCreditoNaoControlar.UseVisualStyleBackColor = True
        '
        'rbtLimiteCreditoAvisar
        '
        Me.rbtLimiteCreditoAvisar.AutoSize = True
        Me.rbtLimiteCreditoAvisar.Location = New System.Drawing.Point(6, 31)
        Me.rbtLimiteCreditoAvisar.Name = "rbtLimiteCreditoAvisar"
        Me.rbtLimiteCreditoAvisar.Size = New System.Drawing.Size(54, 17)
        Me.rbtLimiteCreditoAvisar.TabIndex = 20
        Me.rbtLimiteCreditoAvisar.Text = "Avisar"
        Me.rbtLimiteCreditoAvisar.UseVisualStyleBackColor = True
        '
        'rbtLimiteCreditoBloquear
        '
        Me.rbtLimiteCreditoBloquear.AutoSize = True
        Me.rbtLimiteCreditoBloquear.Location = New System.Drawing.Point(6, 46)
        Me.rbtLimiteCreditoBloquear.Name = "rbtLimiteCreditoBloquear"
        Me.rbtLimiteCreditoBloquear.Size = New System.Drawing.Size(67, 17)
        Me.rbtLimiteCreditoBloquear.TabIndex = 21
        Me.rbtLimiteCreditoBloquear.Text = "Bloquear"
        Me.rbtLimiteCreditoBloquear.UseVisualStyleBackColor = True
        '
        'Label32
        '
        Me.Label32.AutoSize = True
        Me.Label32.Location = New System.Drawing.Point(539, 15)
        Me.Label32.Name = "Label32"
        Me.Label32.Size = New System.Drawing.Size(164, 13)
        Me.Label32.TabIndex = 158
        Me.Label32.Text = "Condição de Pagamento Padrão:"
        '
        'txtCodOrdensServicosStatus
        '
        Me.txtCodOrdensServicosStatus.Location = New System.Drawing.Point(177, 317)
        Me.txtCodOrdensServicosStatus.Name = "txtCodOrdensServicosStatus"
        Me.txtCodOrdensServicosStatus.Size = New System.Drawing.Size(71, 20)
        Me.txtCodOrdensServicosStatus.TabIndex = 13
        '
        'lblCodOrdensServicosStatus
        '
        Me.lblCodOrdensServicosStatus.AutoSize = True
        Me.lblCodOrdensServicosStatus.Location = New System.Drawing.Point(6, 320)
        Me.lblCodOrdensServicosStatus.Name = "lblCodOrdensServicosStatus"
        Me.lblCodOrdensServicosStatus.Size = New System.Drawing.Size(113, 13)
        Me.lblCodOrdensServicosStatus.TabIndex = 157
        Me.lblCodOrdensServicosStatus.Text = "Ordem Servico Status:"
        '
        'Label82
        '
        Me.Label82.AutoSize = True
        Me.Label82.Location = New System.Drawing.Point(6, 193)
        Me.Label82.Name = "Label82"
        Me.Label82.Size = New System.Drawing.Size(127, 13)
        Me.Label82.TabIndex = 156
        Me.Label82.Text = "Desconto Padrão (Geral):"
        '
        'txtDescontoPadraoGeral
        '
        Me.txtDescontoPadraoGeral.Location = New System.Drawing.Point(177, 190)
        Me.txtDescontoPadraoGeral.Name = "txtDescontoPadraoGeral"
        Me.txtDescontoPadraoGeral.Size = New System.Drawing.Size(71, 20)
        Me.txtDescontoPadraoGeral.TabIndex = 8
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(6, 296)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(98, 13)
        Me.Label8.TabIndex = 152
        Me.Label8.Text = "Tabela de Preço 3:"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(6, 271)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(98, 13)
        Me.Label7.TabIndex = 151
        Me.Label7.Text = "Tabela de Preço 2:"
        '
        'Label85
        '
        Me.Label85.AutoSize = True
        Me.Label85.Location = New System.Drawing.Point(6, 344)
        Me.Label85.Name = "Label85"
        Me.Label85.Size = New System.Drawing.Size(169, 13)
        Me.Label85.TabIndex = 150
        Me.Label85.Text = "Casas Decimais (Qtd e Vlr unitário)"
        '
        'txtCasasDecimaisTotalItem
        '
        Me.txtCasasDecimaisTotalItem.Location = New System.Drawing.Point(177, 341)
        Me.txtCasasDecimaisTotalItem.Name = "txtCasasDecimaisTotalItem"
        Me.txtCasasDecimaisTotalItem.Size = New System.Drawing.Size(71, 20)
        Me.txtCasasDecimaisTotalItem.TabIndex = 14
        '
        'Label84
        '
        Me.Label84.AutoSize = True
        Me.Label84.Location = New System.Drawing.Point(6, 39)
        Me.Label84.Name = "Label84"
        Me.Label84.Size = New System.Drawing.Size(93, 13)
        Me.Label84.TabIndex = 148
        Me.Label84.Text = "Vendedor Padrão:"
        '
        'txtCodVendedorPadrao
        '
        Me.txtCodVendedorPadrao.Location = New System.Drawing.Point(177, 36)
        Me.txtCodVendedorPadrao.Name = "txtCodVendedorPadrao"
        Me.txtCodVendedorPadrao.Size = New System.Drawing.Size(71, 20)
        Me.txtCodVendedorPadrao.TabIndex = 2
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(6, 15)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(125, 13)
        Me.Label6.TabIndex = 130
        Me.Label6.Text = "Cliente Consumidor Final:"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(6, 219)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(102, 13)
        Me.Label4.TabIndex = 129
        Me.Label4.Text = "Quantidade Padrão:"
        '
        'Label45
        '
        Me.Label45.AutoSize = True
        Me.Label45.Location = New System.Drawing.Point(6, 89)
        Me.Label45.Name = "Label45"
        Me.Label45.Size = New System.Drawing.Size(99, 13)
        Me.Label45.TabIndex = 128
        Me.Label45.Text = "Natureza Padrão 2:"
        '
        'txtCodNaturezaOperacaoPadrao2
        '
        Me.txtCodNaturezaOperacaoPadrao2.Location = New System.Drawing.Point(177, 86)
        Me.txtCodNaturezaOperacaoPadrao2.Name = "txtCodNaturezaOperacaoPadrao2"
        Me.txtCodNaturezaOperacaoPadrao2.Size = New System.Drawing.Size(71, 20)
        Me.txtCodNaturezaOperacaoPadrao2.TabIndex = 4
        '
        'txtCodBancosPadrao
        '
        Me.txtCodBancosPadrao.Location = New System.Drawing.Point(177, 164)
        Me.txtCodBancosPadrao.Name = "txtCodBancosPadrao"
        Me.txtCodBancosPadrao.Size = New System.Drawing.Size(71, 20)
        Me.txtCodBancosPadrao.TabIndex = 7
        '
        'Label34
        '
        Me.Label34.AutoSize = True
        Me.Label34.Location = New System.Drawing.Point(6, 167)
        Me.Label34.Name = "Label34"
        Me.Label34.Size = New System.Drawing.Size(73, 13)
        Me.Label34.TabIndex = 119
        Me.Label34.Text = "Caixa Padrão:"
        '
        'txtCodtabelaPreco3
        '
        Me.txtCodtabelaPreco3.Location = New System.Drawing.Point(177, 293)
        Me.txtCodtabelaPreco3.Name = "txtCodtabelaPreco3"
        Me.txtCodtabelaPreco3.Size = New System.Drawing.Size(71, 20)
        Me.txtCodtabelaPreco3.TabIndex = 12
        '
        'txtCodtabelaPreco2
        '
        Me.txtCodtabelaPreco2.Location = New System.Drawing.Point(177, 268)
        Me.txtCodtabelaPreco2.Name = "txtCodtabelaPreco2"
        Me.txtCodtabelaPreco2.Size = New System.Drawing.Size(71, 20)
        Me.txtCodtabelaPreco2.TabIndex = 11
        '
        'txtCodNaturezaOperacaoPadrao
        '
        Me.txtCodNaturezaOperacaoPadrao.Location = New System.Drawing.Point(177, 61)
        Me.txtCodNaturezaOperacaoPadrao.Name = "txtCodNaturezaOperacaoPadrao"
        Me.txtCodNaturezaOperacaoPadrao.Size = New System.Drawing.Size(71, 20)
        Me.txtCodNaturezaOperacaoPadrao.TabIndex = 3
        '
        'Label19
        '
        Me.Label19.AutoSize = True
        Me.Label19.Location = New System.Drawing.Point(6, 64)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(90, 13)
        Me.Label19.TabIndex = 115
        Me.Label19.Text = "Natureza Padrão:"
        '
        'Label17
        '
        Me.Label17.AutoSize = True
        Me.Label17.Location = New System.Drawing.Point(6, 141)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(43, 13)
        Me.Label17.TabIndex = 114
        Me.Label17.Text = "Série 2:"
        '
        'txtSerie2
        '
        Me.txtSerie2.Location = New System.Drawing.Point(177, 138)
        Me.txtSerie2.Name = "txtSerie2"
        Me.txtSerie2.Size = New System.Drawing.Size(71, 20)
        Me.txtSerie2.TabIndex = 6
        '
        'txtCodClientesConsumidorFinal
        '
        Me.txtCodClientesConsumidorFinal.Location = New System.Drawing.Point(177, 12)
        Me.txtCodClientesConsumidorFinal.Name = "txtCodClientesConsumidorFinal"
        Me.txtCodClientesConsumidorFinal.Size = New System.Drawing.Size(71, 20)
        Me.txtCodClientesConsumidorFinal.TabIndex = 1
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(6, 245)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(98, 13)
        Me.Label5.TabIndex = 111
        Me.Label5.Text = "Tabela de Preço 1:"
        '
        'txtCodtabelaPreco
        '
        Me.txtCodtabelaPreco.Location = New System.Drawing.Point(177, 242)
        Me.txtCodtabelaPreco.Name = "txtCodtabelaPreco"
        Me.txtCodtabelaPreco.Size = New System.Drawing.Size(71, 20)
        Me.txtCodtabelaPreco.TabIndex = 10
        '
        'txtQuantidadePadrao
        '
        Me.txtQuantidadePadrao.Location = New System.Drawing.Point(177, 216)
        Me.txtQuantidadePadrao.Name = "txtQuantidadePadrao"
        Me.txtQuantidadePadrao.Size = New System.Drawing.Size(71, 20)
        Me.txtQuantidadePadrao.TabIndex = 9
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(6, 115)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(34, 13)
        Me.Label2.TabIndex = 108
        Me.Label2.Text = "Série:"
        '
        'txtSerie
        '
        Me.txtSerie.Location = New System.Drawing.Point(177, 112)
        Me.txtSerie.Name = "txtSerie"
        Me.txtSerie.Size = New System.Drawing.Size(71, 20)
        Me.txtSerie.TabIndex = 5
        '
        'tabConexao
        '
        Me.tabConexao.Controls.Add(Me.GroupBox4)
        Me.tabConexao.Controls.Add(Me.Label46)
        Me.tabConexao.Controls.Add(Me.txtLinkCadastroClientes)
        Me.tabConexao.Controls.Add(Me.btnNavegadorHTML)
        Me.tabConexao.Controls.Add(Me.Label36)
        Me.tabConexao.Controls.Add(Me.txtNavegadorHTML)
        Me.tabConexao.Controls.Add(Me.Label12)
        Me.tabConexao.Controls.Add(Me.txtURLWEBService)
        Me.tabConexao.Controls.Add(Me.Label11)
        Me.tabConexao.Controls.Add(Me.Label10)
        Me.tabConexao.Controls.Add(Me.Label9)
        Me.tabConexao.Controls.Add(Me.txtSenhaSQL)
        Me.tabConexao.Controls.Add(Me.txtUsuarioSQL)
        Me.tabConexao.Controls.Add(Me.txtBaseDados)
        Me.tabConexao.Controls.Add(Me.Label83)
        Me.tabConexao.Controls.Add(Me.txtServidorSQL)
        Me.tabConexao.Controls.Add(Me.Label52)
        Me.tabConexao.Controls.Add(Me.txtTempoSincronizacaoEnv)
        Me.tabConexao.Controls.Add(Me.Label51)
        Me.tabConexao.Controls.Add(Me.txtTempoSincronizacaoRec)
        Me.tabConexao.Controls.Add(Me.GroupBox5)
        Me.tabConexao.Controls.Add(Me.Label38)
        Me.tabConexao.Location = New System.Drawing.Point(4, 22)
        Me.tabConexao.Name = "tabConexao"
        Me.tabConexao.Padding = New System.Windows.Forms.Padding(3)
        Me.tabConexao.Size = New System.Drawing.Size(862, 471)
        Me.tabConexao.TabIndex = 2
        Me.tabConexao.Text = "Conexão"
        Me.tabConexao.UseVisualStyleBackColor = True
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.lblCodNumeracoes)
        Me.GroupBox4.Controls.Add(Me.dgwNumeracoes)
        Me.GroupBox4.Controls.Add(Me.btnAdicionarNumeracoes)
        Me.GroupBox4.Controls.Add(Me.Label28)
        Me.GroupBox4.Controls.Add(Me.Label27)
        Me.GroupBox4.Controls.Add(Me.Label14)
        Me.GroupBox4.Controls.Add(Me.txtNumeracoesSerie)
        Me.GroupBox4.Controls.Add(Me.txtNumeracoesModelo)
        Me.GroupBox4.Controls.Add(Me.txtNumeracoesCodEmpresas)
        Me.GroupBox4.Location = New System.Drawing.Point(505, 6)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(351, 199)
        Me.GroupBox4.TabIndex = 84
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = "Conf. Numerações"
        '
        'lblCodNumeracoes
        '
        Me.lblCodNumeracoes.AutoSize = True
        Me.lblCodNumeracoes.Location = New System.Drawing.Point(235, 10)
        Me.lblCodNumeracoes.Name = "lblCodNumeracoes"
        Me.lblCodNumeracoes.Size = New System.Drawing.Size(96, 13)
        Me.lblCodNumeracoes.TabIndex = 87
        Me.lblCodNumeracoes.Text = "lblCodNumeracoes"
        Me.lblCodNumeracoes.Visible = False
        '
        'dgwNumeracoes
        '
        Me.dgwNumeracoes.AllowUserToAddRows = False
        Me.dgwNumeracoes.BackgroundColor = System.Drawing.SystemColors.ButtonFace
        Me.dgwNumeracoes.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.dgwNumeracoes.ColumnHeadersBorderStyle = System.Windows.Forms.DataGridViewHeaderBorderStyle.None
        DataGridViewCellStyle49.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle49.BackColor = System.Drawing.Color.SteelBlue
        DataGridViewCellStyle49.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle49.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle49.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle49.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle49.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.dgwNumeracoes.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle49
        Me.dgwNumeracoes.ColumnHeadersHeight = 29
        Me.dgwNumeracoes.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.Cod, Me.CodEmpresas, Me.Serie, Me.Modelo, Me.Numero, Me.AtualizaNumero, Me.Editar, Me.Excluir})
        Me.dgwNumeracoes.Location = New System.Drawing.Point(9, 68)
        Me.dgwNumeracoes.Name = "dgwNumeracoes"
        Me.dgwNumeracoes.RowHeadersVisible = False
        Me.dgwNumeracoes.RowHeadersWidth = 51
        Me.dgwNumeracoes.Size = New System.Drawing.Size(335, 125)
        Me.dgwNumeracoes.TabIndex = 86
        '
        'Cod
        '
        Me.Cod.DataPropertyName = "Cod"
        Me.Cod.HeaderText = "Cod"
        Me.Cod.MinimumWidth = 6
        Me.Cod.Name = "Cod"
        Me.Cod.Visible = False
        Me.Cod.Width = 10
        '
        'CodEmpresas
        '
        Me.CodEmpresas.DataPropertyName = "CodEmpresas"
        Me.CodEmpresas.FillWeight = 50.0!
        Me.CodEmpresas.HeaderText = "Empresa"
        Me.CodEmpresas.MinimumWidth = 6
        Me.CodEmpresas.Name = "CodEmpresas"
        Me.CodEmpresas.Width = 70
        '
        'Serie
        '
        Me.Serie.DataPropertyName = "Serie"
        Me.Serie.FillWeight = 50.0!
        Me.Serie.HeaderText = "Serie"
        Me.Serie.MinimumWidth = 6
        Me.Serie.Name = "Serie"
        Me.Serie.Width = 65
        '
        'Modelo
        '
        Me.Modelo.DataPropertyName = "Modelo"
        Me.Modelo.FillWeight = 50.0!
        Me.Modelo.HeaderText = "Modelo"
        Me.Modelo.MinimumWidth = 6
        Me.Modelo.Name = "Modelo"
        Me.Modelo.Width = 65
        '
        'Numero
        '
        Me.Numero.DataPropertyName = "Numero"
        Me.Numero.FillWeight = 50.0!
        Me.Numero.HeaderText = "Número"
        Me.Numero.MinimumWidth = 6
        Me.Numero.Name = "Numero"
        Me.Numero.Width = 85
        '
        'AtualizaNumero
        '
        Me.AtualizaNumero.HeaderText = ""
        Me.AtualizaNumero.Image = My.Resources.Resources.redo
        Me.AtualizaNumero.MinimumWidth = 6
        Me.AtualizaNumero.Name = "AtualizaNumero"
        Me.AtualizaNumero.ToolTipText = "Atualizar"
        Me.AtualizaNumero.Width = 16
        '
        'Editar
        '
        Me.Editar.HeaderText = ""
        Me.Editar.Image = My.Resources.Resources.lapis
        Me.Editar.MinimumWidth = 6
        Me.Editar.Name = "Editar"
        Me.Editar.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic
        Me.Editar.ToolTipText = "Editar"
        Me.Editar.Width = 16
        '
        'Excluir
        '
        Me.Excluir.HeaderText = ""
        Me.Excluir.Image = My.Resources.Resources.delete16
        Me.Excluir.MinimumWidth = 6
        Me.Excluir.Name = "Excluir"
        Me.Excluir.ToolTipText = "Excluir"
        Me.Excluir.Width = 16
        '
        'btnAdicionarNumeracoes
        '
        Me.btnAdicionarNumeracoes.BackColor = System.Drawing.Color.Transparent
        Me.btnAdicionarNumeracoes.Location = New System.Drawing.Point(202, 35)
        Me.btnAdicionarNumeracoes.Margin = New System.Windows.Forms.Padding(0)
        Me.btnAdicionarNumeracoes.Name = "btnAdicionarNumeracoes"
        Me.btnAdicionarNumeracoes.Size = New System.Drawing.Size(38, 23)
        Me.btnAdicionarNumeracoes.TabIndex = 16
        Me.btnAdicionarNumeracoes.Text = "Add"
        Me.btnAdicionarNumeracoes.UseVisualStyleBackColor = False
        '
        'Label28
        '
        Me.Label28.AutoSize = True
        Me.Label28.Location = New System.Drawing.Point(6, 21)
        Me.Label28.Name = "Label28"
        Me.Label28.Size = New System.Drawing.Size(51, 13)
        Me.Label28.TabIndex = 80
        Me.Label28.Text = "Empresa:"
        '
        'Label27
        '
        Me.Label27.AutoSize = True
        Me.Label27.Location = New System.Drawing.Point(72, 21)
        Me.Label27.Name = "Label27"
        Me.Label27.Size = New System.Drawing.Size(34, 13)
        Me.Label27.TabIndex = 79
        Me.Label27.Text = "Série:"
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.Location = New System.Drawing.Point(137, 21)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(45, 13)
        Me.Label14.TabIndex = 78
        Me.Label14.Text = "Modelo:"
        '
        'txtNumeracoesSerie
        '
        Me.txtNumeracoesSerie.Location = New System.Drawing.Point(75, 37)
        Me.txtNumeracoesSerie.Name = "txtNumeracoesSerie"
        Me.txtNumeracoesSerie.Size = New System.Drawing.Size(59, 20)
        Me.txtNumeracoesSerie.TabIndex = 14
        '
        'txtNumeracoesModelo
        '
        Me.txtNumeracoesModelo.Location = New System.Drawing.Point(140, 37)
        Me.txtNumeracoesModelo.Name = "txtNumeracoesModelo"
        Me.txtNumeracoesModelo.Size = New System.Drawing.Size(59, 20)
        Me.txtNumeracoesModelo.TabIndex = 15
        '
        'txtNumeracoesCodEmpresas
        '
        Me.txtNumeracoesCodEmpresas.Location = New System.Drawing.Point(9, 37)
        Me.txtNumeracoesCodEmpresas.Name = "txtNumeracoesCodEmpresas"
        Me.txtNumeracoesCodEmpresas.Size = New System.Drawing.Size(59, 20)
        Me.txtNumeracoesCodEmpresas.TabIndex = 13
        '
        'Label46
        '
        Me.Label46.AutoSize = True
        Me.Label46.Location = New System.Drawing.Point(7, 84)
        Me.Label46.Name = "Label46"
        Me.Label46.Size = New System.Drawing.Size(115, 13)
        Me.Label46.TabIndex = 83
        Me.Label46.Text = "Link Cadastro Clientes:"
        '
        'txtLinkCadastroClientes
        '
        Me.txtLinkCadastroClientes.Location = New System.Drawing.Point(128, 81)
        Me.txtLinkCadastroClientes.Name = "txtLinkCadastroClientes"
        Me.txtLinkCadastroClientes.Size = New System.Drawing.Size(231, 20)
        Me.txtLinkCadastroClientes.TabIndex = 6
        '
        'btnNavegadorHTML
        '
        Me.btnNavegadorHTML.Location = New System.Drawing.Point(332, 55)
        Me.btnNavegadorHTML.Name = "btnNavegadorHTML"
        Me.btnNavegadorHTML.Size = New System.Drawing.Size(30, 20)
        Me.btnNavegadorHTML.TabIndex = 5
        Me.btnNavegadorHTML.Text = "..."
        Me.btnNavegadorHTML.UseVisualStyleBackColor = True
        '
        'Label36
        '
        Me.Label36.AutoSize = True
        Me.Label36.Location = New System.Drawing.Point(7, 59)
        Me.Label36.Name = "Label36"
        Me.Label36.Size = New System.Drawing.Size(96, 13)
        Me.Label36.TabIndex = 80
        Me.Label36.Text = "Navegador HTML:"
        '
        'txtNavegadorHTML
        '
        Me.txtNavegadorHTML.Location = New System.Drawing.Point(128, 55)
        Me.txtNavegadorHTML.Name = "txtNavegadorHTML"
        Me.txtNavegadorHTML.Size = New System.Drawing.Size(198, 20)
        Me.txtNavegadorHTML.TabIndex = 4
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Location = New System.Drawing.Point(7, 35)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(97, 13)
        Me.Label12.TabIndex = 78
        Me.Label12.Text = "URL Web Service:"
        '
        'txtURLWEBService
        '
        Me.txtURLWEBService.Location = New System.Drawing.Point(128, 32)
        Me.txtURLWEBService.Name = "txtURLWEBService"
        Me.txtURLWEBService.Size = New System.Drawing.Size(231, 20)
        Me.txtURLWEBService.TabIndex = 3
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(7, 188)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(65, 13)
        Me.Label11.TabIndex = 76
        Me.Label11.Text = "Senha SQL:"
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(7, 162)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(70, 13)
        Me.Label10.TabIndex = 75
        Me.Label10.Text = "Usuario SQL:"
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(7, 136)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(83, 13)
        Me.Label9.TabIndex = 74
        Me.Label9.Text = "Base de Dados:"
        '
        'txtSenhaSQL
        '
        Me.txtSenhaSQL.Location = New System.Drawing.Point(128, 185)
        Me.txtSenhaSQL.Name = "txtSenhaSQL"
        Me.txtSenhaSQL.Size = New System.Drawing.Size(200, 20)
        Me.txtSenhaSQL.TabIndex = 10
        '
        'txtUsuarioSQL
        '
        Me.txtUsuarioSQL.Location = New System.Drawing.Point(128, 159)
        Me.txtUsuarioSQL.Name = "txtUsuarioSQL"
        Me.txtUsuarioSQL.Size = New System.Drawing.Size(200, 20)
        Me.txtUsuarioSQL.TabIndex = 9
        '
        'txtBaseDados
        '
        Me.txtBaseDados.Location = New System.Drawing.Point(128, 133)
        Me.txtBaseDados.Name = "txtBaseDados"
        Me.txtBaseDados.Size = New System.Drawing.Size(200, 20)
        Me.txtBaseDados.TabIndex = 8
        '
        'Label83
        '
        Me.Label83.AutoSize = True
        Me.Label83.Location = New System.Drawing.Point(7, 110)
        Me.Label83.Name = "Label83"
        Me.Label83.Size = New System.Drawing.Size(73, 13)
        Me.Label83.TabIndex = 70
        Me.Label83.Text = "Servidor SQL:"
        '
        'txtServidorSQL
        '
        Me.txtServidorSQL.Location = New System.Drawing.Point(128, 107)
        Me.txtServidorSQL.Name = "txtServidorSQL"
        Me.txtServidorSQL.Size = New System.Drawing.Size(200, 20)
        Me.txtServidorSQL.TabIndex = 7
        '
        'Label52
        '
        Me.Label52.AutoSize = True
        Me.Label52.Location = New System.Drawing.Point(7, 240)
        Me.Label52.Name = "Label52"
        Me.Label52.Size = New System.Drawing.Size(181, 13)
        Me.Label52.TabIndex = 68
        Me.Label52.Text = "Tempo Sincronização-Env (Minutos):"
        '
        'txtTempoSincronizacaoEnv
        '
        Me.txtTempoSincronizacaoEnv.Location = New System.Drawing.Point(206, 237)
        Me.txtTempoSincronizacaoEnv.Name = "txtTempoSincronizacaoEnv"
        Me.txtTempoSincronizacaoEnv.Size = New System.Drawing.Size(59, 20)
        Me.txtTempoSincronizacaoEnv.TabIndex = 12
        '
        'Label51
        '
        Me.Label51.AutoSize = True
        Me.Label51.Location = New System.Drawing.Point(6, 214)
        Me.Label51.Name = "Label51"
        Me.Label51.Size = New System.Drawing.Size(182, 13)
        Me.Label51.TabIndex = 66
        Me.Label51.Text = "Tempo Sincronização-Rec (Minutos):"
        '
        'txtTempoSincronizacaoRec
        '
        Me.txtTempoSincronizacaoRec.Location = New System.Drawing.Point(206, 211)
        Me.txtTempoSincronizacaoRec.Name = "txtTempoSincronizacaoRec"
        Me.txtTempoSincronizacaoRec.Size = New System.Drawing.Size(59, 20)
        Me.txtTempoSincronizacaoRec.TabIndex = 11
        '
        'GroupBox5
        '
        Me.GroupBox5.Controls.Add(Me.rbtRedeOnLine)
        Me.GroupBox5.Controls.Add(Me.rbtRedeOffLine)
        Me.GroupBox5.Location = New System.Drawing.Point(128, -1)
        Me.GroupBox5.Margin = New System.Windows.Forms.Padding(3, 0, 3, 0)
        Me.GroupBox5.Name = "GroupBox5"
        Me.GroupBox5.Size = New System.Drawing.Size(153, 30)
        Me.GroupBox5.TabIndex = 62
        Me.GroupBox5.TabStop = False
        '
        'rbtRedeOnLine
        '
        Me.rbtRedeOnLine.AutoSize = True
        Me.rbtRedeOnLine.Checked = True
        Me.rbtRedeOnLine.Location = New System.Drawing.Point(4, 9)
        Me.rbtRedeOnLine.Name = "rbtRedeOnLine"
        Me.rbtRedeOnLine.Size = New System.Drawing.Size(68, 17)
        Me.rbtRedeOnLine.TabIndex = 1
        Me.rbtRedeOnLine.TabStop = True
        Me.rbtRedeOnLine.Text = "ON-LINE"
        Me.rbtRedeOnLine.UseVisualStyleBackColor = True
        '
        'rbtRedeOffLine
        '
        Me.rbtRedeOffLine.AutoSize = True
        Me.rbtRedeOffLine.Location = New System.Drawing.Point(78, 9)
        Me.rbtRedeOffLine.Name = "rbtRedeOffLine"
        Me.rbtRedeOffLine.Size = New System.Drawing.Size(72, 17)
        Me.rbtRedeOffLine.TabIndex = 2
        Me.rbtRedeOffLine.Text = "OFF-LINE"
        Me.rbtRedeOffLine.UseVisualStyleBackColor = True
        '
        'Label38
        '
        Me.Label38.AutoSize = True
        Me.Label38.Location = New System.Drawing.Point(7, 16)
        Me.Label38.Name = "Label38"
        Me.Label38.Size = New System.Drawing.Size(36, 13)
        Me.Label38.TabIndex = 61
        Me.Label38.Text = "Rede:"
        '
        'tabLayout
        '
        Me.tabLayout.Controls.Add(Me.btnProcurarFundo)
        Me.tabLayout.Controls.Add(Me.txtFundo)
        Me.tabLayout.Controls.Add(Me.Label50)
        Me.tabLayout.Controls.Add(Me.btnProcurarLogomarca)
        Me.tabLayout.Controls.Add(Me.txtLogomarca)
        Me.tabLayout.Controls.Add(Me.Label25)
        Me.tabLayout.Controls.Add(Me.cmbCor2)
        Me.tabLayout.Controls.Add(Me.cmbCor3)
        Me.tabLayout.Controls.Add(Me.cmbCor4)
        Me.tabLayout.Controls.Add(Me.cmbCor5)
        Me.tabLayout.Controls.Add(Me.cmbCor1)
        Me.tabLayout.Controls.Add(Me.Label24)
        Me.tabLayout.Controls.Add(Me.Label23)
        Me.tabLayout.Controls.Add(Me.Label22)
        Me.tabLayout.Controls.Add(Me.Label21)
        Me.tabLayout.Controls.Add(Me.Label20)
        Me.tabLayout.Controls.Add(Me.picCor2)
        Me.tabLayout.Controls.Add(Me.picCor3)
        Me.tabLayout.Controls.Add(Me.picCor4)
        Me.tabLayout.Controls.Add(Me.picCor5)
        Me.tabLayout.Controls.Add(Me.picCor1)
        Me.tabLayout.Location = New System.Drawing.Point(4, 22)
        Me.tabLayout.Name = "tabLayout"
        Me.tabLayout.Padding = New System.Windows.Forms.Padding(3)
        Me.tabLayout.Size = New System.Drawing.Size(862, 471)
        Me.tabLayout.TabIndex = 3
        Me.tabLayout.Text = "Layout"
        Me.tabLayout.UseVisualStyleBackColor = True
        '
        'btnProcurarFundo
        '
        Me.btnProcurarFundo.Location = New System.Drawing.Point(364, 172)
        Me.btnProcurarFundo.Name = "btnProcurarFundo"
        Me.btnProcurarFundo.Size = New System.Drawing.Size(30, 20)
        Me.btnProcurarFundo.TabIndex = 85
        Me.btnProcurarFundo.Text = "..."
        Me.btnProcurarFundo.UseVisualStyleBackColor = True
        '
        'txtFundo
        '
        Me.txtFundo.Location = New System.Drawing.Point(72, 172)
        Me.txtFundo.Name = "txtFundo"
        Me.txtFundo.Size = New System.Drawing.Size(286, 20)
        Me.txtFundo.TabIndex = 84
        '
        'Label50
        '
        Me.Label50.AutoSize = True
        Me.Label50.Location = New System.Drawing.Point(3, 176)
        Me.Label50.Name = "Label50"
        Me.Label50.Size = New System.Drawing.Size(40, 13)
        Me.Label50.TabIndex = 83
        Me.Label50.Text = "Fundo:"
        '
        'btnProcurarLogomarca
        '
        Me.btnProcurarLogomarca.Location = New System.Drawing.Point(364, 146)
        Me.btnProcurarLogomarca.Name = "btnProcurarLogomarca"
        Me.btnProcurarLogomarca.Size = New System.Drawing.Size(30, 20)
        Me.btnProcurarLogomarca.TabIndex = 82
        Me.btnProcurarLogomarca.Text = "..."
        Me.btnProcurarLogomarca.UseVisualStyleBackColor = True
        '
        'txtLogomarca
        '
        Me.txtLogomarca.Location = New System.Drawing.Point(72, 146)
        Me.txtLogomarca.Name = "txtLogomarca"
        Me.txtLogomarca.Size = New System.Drawing.Size(286, 20)
        Me.txtLogomarca.TabIndex = 81
        '
        'Label25
        '
        Me.Label25.AutoSize = True
        Me.Label25.Location = New System.Drawing.Point(3, 153)
        Me.Label25.Name = "Label25"
        Me.Label25.Size = New System.Drawing.Size(63, 13)
        Me.Label25.TabIndex = 80
        Me.Label25.Text = "Logomarca:"
        '
        'cmbCor2
        '
        Me.cmbCor2.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.cmbCor2.FormattingEnabled = True
        Me.cmbCor2.Location = New System.Drawing.Point(144, 38)
        Me.cmbCor2.Name = "cmbCor2"
        Me.cmbCor2.Size = New System.Drawing.Size(121, 21)
        Me.cmbCor2.TabIndex = 74
        '
        'cmbCor3
        '
        Me.cmbCor3.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.cmbCor3.FormattingEnabled = True
        Me.cmbCor3.Location = New System.Drawing.Point(144, 65)
        Me.cmbCor3.Name = "cmbCor3"
        Me.cmbCor3.Size = New System.Drawing.Size(121, 21)
        Me.cmbCor3.TabIndex = 73
        '
        'cmbCor4
        '
        Me.cmbCor4.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.cmbCor4.FormattingEnabled = True
        Me.cmbCor4.Location = New System.Drawing.Point(144, 92)
        Me.cmbCor4.Name = "cmbCor4"
        Me.cmbCor4.Size = New System.Drawing.Size(121, 21)
        Me.cmbCor4.TabIndex = 72
        '
        'cmbCor5
        '
        Me.cmbCor5.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.cmbCor5.FormattingEnabled = True
        Me.cmbCor5.Location = New System.Drawing.Point(144, 119)
        Me.cmbCor5.Name = "cmbCor5"
        Me.cmbCor5.Size = New System.Drawing.Size(121, 21)
        Me.cmbCor5.TabIndex = 71
        '
        'cmbCor1
        '
        Me.cmbCor1.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.cmbCor1.FormattingEnabled = True
        Me.cmbCor1.Location = New System.Drawing.Point(144, 11)
        Me.cmbCor1.Name = "cmbCor1"
        Me.cmbCor1.Size = New System.Drawing.Size(121, 21)
        Me.cmbCor1.TabIndex = 70
        '
        'Label24
        '
        Me.Label24.AutoSize = True
        Me.Label24.Location = New System.Drawing.Point(6, 122)
        Me.Label24.Name = "Label24"
        Me.Label24.Size = New System.Drawing.Size(35, 13)
        Me.Label24.TabIndex = 69
        Me.Label24.Text = "Cor 5:"
        '
        'Label23
        '
        Me.Label23.AutoSize = True
        Me.Label23.Location = New System.Drawing.Point(6, 95)
        Me.Label23.Name = "Label23"
        Me.Label23.Size = New System.Drawing.Size(35, 13)
        Me.Label23.TabIndex = 68
        Me.Label23.Text = "Cor 4:"
        '
        'Label22
        '
        Me.Label22.AutoSize = True
        Me.Label22.Location = New System.Drawing.Point(6, 68)
        Me.Label22.Name = "Label22"
        Me.Label22.Size = New System.Drawing.Size(35, 13)
        Me.Label22.TabIndex = 67
        Me.Label22.Text = "Cor 3:"
        '
        'Label21
        '
        Me.Label21.AutoSize = True
        Me.Label21.Location = New System.Drawing.Point(6, 41)
        Me.Label21.Name = "Label21"
        Me.Label21.Size = New System.Drawing.Size(35, 13)
        Me.Label21.TabIndex = 66
        Me.Label21.Text = "Cor 2:"
        '
        'Label20
        '
        Me.Label20.AutoSize = True
        Me.Label20.Location = New System.Drawing.Point(6, 14)
        Me.Label20.Name = "Label20"
        Me.Label20.Size = New System.Drawing.Size(35, 13)
        Me.Label20.TabIndex = 65
        Me.Label20.Text = "Cor 1:"
        '
        'picCor2
        '
        Me.picCor2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.picCor2.Location = New System.Drawing.Point(72, 38)
        Me.picCor2.Name = "picCor2"
        Me.picCor2.Size = New System.Drawing.Size(66, 21)
        Me.picCor2.TabIndex = 79
        Me.picCor2.TabStop = False
        '
        'picCor3
        '
        Me.picCor3.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.picCor3.Location = New System.Drawing.Point(72, 65)
        Me.picCor3.Name = "picCor3"
        Me.picCor3.Size = New System.Drawing.Size(66, 21)
        Me.picCor3.TabIndex = 78
        Me.picCor3.TabStop = False
        '
        'picCor4
        '
        Me.picCor4.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.picCor4.Location = New System.Drawing.Point(72, 92)
        Me.picCor4.Name = "picCor4"
        Me.picCor4.Size = New System.Drawing.Size(66, 21)
        Me.picCor4.TabIndex = 77
        Me.picCor4.TabStop = False
        '
        'picCor5
        '
        Me.picCor5.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.picCor5.Location = New System.Drawing.Point(72, 119)
        Me.picCor5.Name = "picCor5"
        Me.picCor5.Size = New System.Drawing.Size(66, 21)
        Me.picCor5.TabIndex = 76
        Me.picCor5.TabStop = False
        '
        'picCor1
        '
        Me.picCor1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.picCor1.Location = New System.Drawing.Point(72, 11)
        Me.picCor1.Name = "picCor1"
        Me.picCor1.Size = New System.Drawing.Size(66, 21)
        Me.picCor1.TabIndex = 75
        Me.picCor1.TabStop = False
        '
        'tabBalanca
        '
        Me.tabBalanca.Controls.Add(Me.GroupBox6)
        Me.tabBalanca.Controls.Add(Me.GroupBox3)
        Me.tabBalanca.Controls.Add(Me.GroupBox10)
        Me.tabBalanca.Controls.Add(Me.GroupBox9)
        Me.tabBalanca.Location = New System.Drawing.Point(4, 22)
        Me.tabBalanca.Name = "tabBalanca"
        Me.tabBalanca.Padding = New System.Windows.Forms.Padding(3)
        Me.tabBalanca.Size = New System.Drawing.Size(862, 471)
        Me.tabBalanca.TabIndex = 4
        Me.tabBalanca.Text = "Balança"
        Me.tabBalanca.UseVisualStyleBackColor = True
        '
        'GroupBox6
        '
        Me.GroupBox6.Controls.Add(Me.txtTempoLimiteEscrita)
        Me.GroupBox6.Controls.Add(Me.txtTempoLimiteLeitura)
        Me.GroupBox6.Controls.Add(Me.lblASCII)
        Me.GroupBox6.Controls.Add(Me.lblDTR)
        Me.GroupBox6.Controls.Add(Me.lblParidade)
        Me.GroupBox6.Controls.Add(Me.cmbParidade)
        Me.GroupBox6.Controls.Add(Me.chkCodificacaoASCII)
        Me.GroupBox6.Controls.Add(Me.chkHabilitarDTR)
        Me.GroupBox6.Controls.Add(Me.lblTempoEscrita)
        Me.GroupBox6.Controls.Add(Me.lblTempoLeitura)
        Me.GroupBox6.Controls.Add(Me.lblFluxo)
        Me.GroupBox6.Controls.Add(Me.cmbFluxo)
        Me.GroupBox6.Controls.Add(Me.lblBitsParada)
        Me.GroupBox6.Controls.Add(Me.cmbBitsParada)
        Me.GroupBox6.Controls.Add(Me.lblBitsDados)
        Me.GroupBox6.Controls.Add(Me.cmbBitsDados)
        Me.GroupBox6.Controls.Add(Me.lblTaxaTransmissao)
        Me.GroupBox6.Controls.Add(Me.cmbTaxaTransmissao)
        Me.GroupBox6.Location = New System.Drawing.Point(453, 7)
        Me.GroupBox6.Name = "GroupBox6"
        Me.GroupBox6.Size = New System.Drawing.Size(403, 259)
        Me.GroupBox6.TabIndex = 72
        Me.GroupBox6.TabStop = False
        Me.GroupBox6.Text = "Configuração da Balança"
        '
        'txtTempoLimiteEscrita
        '
        Me.txtTempoLimiteEscrita.Location = New System.Drawing.Point(135, 185)
        Me.txtTempoLimiteEscrita.Name = "txtTempoLimiteEscrita"
        Me.txtTempoLimiteEscrita.Size = New System.Drawing.Size(58, 20)
        Me.txtTempoLimiteEscrita.TabIndex = 24
        '
        'txtTempoLimiteLeitura
        '
        Me.txtTempoLimiteLeitura.Location = New System.Drawing.Point(135, 159)
        Me.txtTempoLimiteLeitura.Name = "txtTempoLimiteLeitura"
        Me.txtTempoLimiteLeitura.Size = New System.Drawing.Size(58, 20)
        Me.txtTempoLimiteLeitura.TabIndex = 23
        '
        'lblASCII
        '
        Me.lblASCII.AutoSize = True
        Me.lblASCII.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblASCII.Location = New System.Drawing.Point(117, 234)
        Me.lblASCII.Name = "lblASCII"
        Me.lblASCII.Size = New System.Drawing.Size(17, 17)
        Me.lblASCII.TabIndex = 72
        Me.lblASCII.Text = "?"
        '
        'lblDTR
        '
        Me.lblDTR.AutoSize = True
        Me.lblDTR.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblDTR.Location = New System.Drawing.Point(96, 211)
        Me.lblDTR.Name = "lblDTR"
        Me.lblDTR.Size = New System.Drawing.Size(17, 17)
        Me.lblDTR.TabIndex = 71
        Me.lblDTR.Text = "?"
        '
        'lblParidade
        '
        Me.lblParidade.AutoSize = True
        Me.lblParidade.Location = New System.Drawing.Point(6, 109)
        Me.lblParidade.Name = "lblParidade"
        Me.lblParidade.Size = New System.Drawing.Size(52, 13)
        Me.lblParidade.TabIndex = 70
        Me.lblParidade.Text = "Paridade:"
        '
        'cmbParidade
        '
        Me.cmbParidade.FormattingEnabled = True
        Me.cmbParidade.Location = New System.Drawing.Point(135, 106)
        Me.cmbParidade.Name = "cmbParidade"
        Me.cmbParidade.Size = New System.Drawing.Size(94, 21)
        Me.cmbParidade.TabIndex = 21
        '
        'chkCodificacaoASCII
        '
        Me.chkCodificacaoASCII.AutoSize = True
        Me.chkCodificacaoASCII.Location = New System.Drawing.Point(9, 236)
        Me.chkCodificacaoASCII.Name = "chkCodificacaoASCII"
        Me.chkCodificacaoASCII.Size = New System.Drawing.Size(112, 17)
        Me.chkCodificacaoASCII.TabIndex = 26
        Me.chkCodificacaoASCII.Text = "Codificação ASCII"
        Me.chkCodificacaoASCII.UseVisualStyleBackColor = True
        '
        'chkHabilitarDTR
        '
        Me.chkHabilitarDTR.AutoSize = True
        Me.chkHabilitarDTR.Location = New System.Drawing.Point(9, 213)
        Me.chkHabilitarDTR.Name = "chkHabilitarDTR"
        Me.chkHabilitarDTR.Size = New System.Drawing.Size(90, 17)
        Me.chkHabilitarDTR.TabIndex = 25
        Me.chkHabilitarDTR.Text = "Habilitar DTR"
        Me.chkHabilitarDTR.UseVisualStyleBackColor = True
        '
        'lblTempoEscrita
        '
        Me.lblTempoEscrita.AutoSize = True
        Me.lblTempoEscrita.Location = New System.Drawing.Point(6, 188)
        Me.lblTempoEscrita.Name = "lblTempoEscrita"
        Me.lblTempoEscrita.Size = New System.Drawing.Size(123, 13)
        Me.lblTempoEscrita.TabIndex = 65
        Me.lblTempoEscrita.Text = "Tempo Limite de Escrita:"
        '
        'lblTempoLeitura
        '
        Me.lblTempoLeitura.AutoSize = True
        Me.lblTempoLeitura.Location = New System.Drawing.Point(6, 162)
        Me.lblTempoLeitura.Name = "lblTempoLeitura"
        Me.lblTempoLeitura.Size = New System.Drawing.Size(123, 13)
        Me.lblTempoLeitura.TabIndex = 63
        Me.lblTempoLeitura.Text = "Tempo Limite de Leitura:"
        '
        'lblFluxo
        '
        Me.lblFluxo.AutoSize = True
        Me.lblFluxo.Location = New System.Drawing.Point(6, 136)
        Me.lblFluxo.Name = "lblFluxo"
        Me.lblFluxo.Size = New System.Drawing.Size(35, 13)
        Me.lblFluxo.TabIndex = 61
        Me.lblFluxo.Text = "Fluxo:"
        '
        'cmbFluxo
        '
        Me.cmbFluxo.FormattingEnabled = True
        Me.cmbFluxo.Location = New System.Drawing.Point(135, 133)
        Me.cmbFluxo.Name = "cmbFluxo"
        Me.cmbFluxo.Size = New System.Drawing.Size(160, 21)
        Me.cmbFluxo.TabIndex = 22
        '
        'lblBitsParada
        '
        Me.lblBitsParada.AutoSize = True
        Me.lblBitsParada.Location = New System.Drawing.Point(6, 83)
        Me.lblBitsParada.Name = "lblBitsParada"
        Me.lblBitsParada.Size = New System.Drawing.Size(79, 13)
        Me.lblBitsParada.TabIndex = 55
        Me.lblBitsParada.Text = "Bits de Parada:"
        '
        'cmbBitsParada
        '
        Me.cmbBitsParada.FormattingEnabled = True
        Me.cmbBitsParada.Location = New System.Drawing.Point(135, 80)
        Me.cmbBitsParada.Name = "cmbBitsParada"
        Me.cmbBitsParada.Size = New System.Drawing.Size(94, 21)
        Me.cmbBitsParada.TabIndex = 20
        '
        'lblBitsDados
        '
        Me.lblBitsDados.AutoSize = True
        Me.lblBitsDados.Location = New System.Drawing.Point(6, 57)
        Me.lblBitsDados.Name = "lblBitsDados"
        Me.lblBitsDados.Size = New System.Drawing.Size(76, 13)
        Me.lblBitsDados.TabIndex = 53
        Me.lblBitsDados.Text = "Bits de Dados:"
        '
        'cmbBitsDados
        '
        Me.cmbBitsDados.FormattingEnabled = True
        Me.cmbBitsDados.Location = New System.Drawing.Point(135, 54)
        Me.cmbBitsDados.Name = "cmbBitsDados"
        Me.cmbBitsDados.Size = New System.Drawing.Size(94, 21)
        Me.cmbBitsDados.TabIndex = 19
        '
        'lblTaxaTransmissao
        '
        Me.lblTaxaTransmissao.AutoSize = True
        Me.lblTaxaTransmissao.Location = New System.Drawing.Point(6, 31)
        Me.lblTaxaTransmissao.Name = "lblTaxaTransmissao"
        Me.lblTaxaTransmissao.Size = New System.Drawing.Size(111, 13)
        Me.lblTaxaTransmissao.TabIndex = 51
        Me.lblTaxaTransmissao.Text = "Taxa de Transmissão:"
        '
        'cmbTaxaTransmissao
        '
        Me.cmbTaxaTransmissao.FormattingEnabled = True
        Me.cmbTaxaTransmissao.Location = New System.Drawing.Point(135, 28)
        Me.cmbTaxaTransmissao.Name = "cmbTaxaTransmissao"
        Me.cmbTaxaTransmissao.Size = New System.Drawing.Size(94, 21)
        Me.cmbTaxaTransmissao.TabIndex = 18
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.rbtOpcaoBalancaElginDP30CK)
        Me.GroupBox3.Controls.Add(Me.rbtOpcaoBalancaUranoUDC)
        Me.GroupBox3.Controls.Add(Me.lblPortaBalanca)
        Me.GroupBox3.Controls.Add(Me.cmbPortaBalanca)
        Me.GroupBox3.Controls.Add(Me.rbtOpcaoBalancaToledoPrix3Plus)
        Me.GroupBox3.Controls.Add(Me.rbtOpcaoBalancaToledo8217)
        Me.GroupBox3.Controls.Add(Me.rbtOpcaoBalancaSemBalanca)
        Me.GroupBox3.Location = New System.Drawing.Point(7, 229)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(434, 164)
        Me.GroupBox3.TabIndex = 71
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Modelo"
        '
        'rbtOpcaoBalancaElginDP30CK
        '
        Me.rbtOpcaoBalancaElginDP30CK.AutoSize = True
        Me.rbtOpcaoBalancaElginDP30CK.Location = New System.Drawing.Point(8, 112)
        Me.rbtOpcaoBalancaElginDP30CK.Name = "rbtOpcaoBalancaElginDP30CK"
        Me.rbtOpcaoBalancaElginDP30CK.Size = New System.Drawing.Size(92, 17)
        Me.rbtOpcaoBalancaElginDP30CK.TabIndex = 50
        Me.rbtOpcaoBalancaElginDP30CK.TabStop = True
        Me.rbtOpcaoBalancaElginDP30CK.Text = "Elgin DP30CK"
        Me.rbtOpcaoBalancaElginDP30CK.UseVisualStyleBackColor = True
        '
        'rbtOpcaoBalancaUranoUDC
        '
        Me.rbtOpcaoBalancaUranoUDC.AutoSize = True
        Me.rbtOpcaoBalancaUranoUDC.Location = New System.Drawing.Point(8, 89)
        Me.rbtOpcaoBalancaUranoUDC.Name = "rbtOpcaoBalancaUranoUDC"
        Me.rbtOpcaoBalancaUranoUDC.Size = New System.Drawing.Size(80, 17)
        Me.rbtOpcaoBalancaUranoUDC.TabIndex = 16
        Me.rbtOpcaoBalancaUranoUDC.TabStop = True
        Me.rbtOpcaoBalancaUranoUDC.Text = "Urano UDC"
        Me.rbtOpcaoBalancaUranoUDC.UseVisualStyleBackColor = True
        '
        'lblPortaBalanca
        '
        Me.lblPortaBalanca.AutoSize = True
        Me.lblPortaBalanca.Location = New System.Drawing.Point(5, 140)
        Me.lblPortaBalanca.Name = "lblPortaBalanca"
        Me.lblPortaBalanca.Size = New System.Drawing.Size(35, 13)
        Me.lblPortaBalanca.TabIndex = 49
        Me.lblPortaBalanca.Text = "Porta:"
        '
        'cmbPortaBalanca
        '
        Me.cmbPortaBalanca.FormattingEnabled = True
        Me.cmbPortaBalanca.Location = New System.Drawing.Point(45, 137)
        Me.cmbPortaBalanca.Name = "cmbPortaBalanca"
        Me.cmbPortaBalanca.Size = New System.Drawing.Size(62, 21)
        Me.cmbPortaBalanca.TabIndex = 17
        '
        'rbtOpcaoBalancaToledoPrix3Plus
        '
        Me.rbtOpcaoBalancaToledoPrix3Plus.AutoSize = True
        Me.rbtOpcaoBalancaToledoPrix3Plus.Location = New System.Drawing.Point(8, 66)
        Me.rbtOpcaoBalancaToledoPrix3Plus.Name = "rbtOpcaoBalancaToledoPrix3Plus"
        Me.rbtOpcaoBalancaToledoPrix3Plus.Size = New System.Drawing.Size(110, 17)
        Me.rbtOpcaoBalancaToledoPrix3Plus.TabIndex = 15
        Me.rbtOpcaoBalancaToledoPrix3Plus.TabStop = True
        Me.rbtOpcaoBalancaToledoPrix3Plus.Text = "Toledo Prix 3 Plus"
        Me.rbtOpcaoBalancaToledoPrix3Plus.UseVisualStyleBackColor = True
        '
        'rbtOpcaoBalancaToledo8217
        '
        Me.rbtOpcaoBalancaToledo8217.AutoSize = True
        Me.rbtOpcaoBalancaToledo8217.Location = New System.Drawing.Point(8, 43)
        Me.rbtOpcaoBalancaToledo8217.Name = "rbtOpcaoBalancaToledo8217"
        Me.rbtOpcaoBalancaToledo8217.Size = New System.Drawing.Size(85, 17)
        Me.rbtOpcaoBalancaToledo8217.TabIndex = 14
        Me.rbtOpcaoBalancaToledo8217.TabStop = True
        Me.rbtOpcaoBalancaToledo8217.Text = "Toledo 8217"
        Me.rbtOpcaoBalancaToledo8217.UseVisualStyleBackColor = True
        '
        'rbtOpcaoBalancaSemBalanca
        '
        Me.rbtOpcaoBalancaSemBalanca.AutoSize = True
        Me.rbtOpcaoBalancaSemBalanca.Location = New System.Drawing.Point(8, 20)
        Me.rbtOpcaoBalancaSemBalanca.Name = "rbtOpcaoBalancaSemBalanca"
        Me.rbtOpcaoBalancaSemBalanca.Size = New System.Drawing.Size(88, 17)
        Me.rbtOpcaoBalancaSemBalanca.TabIndex = 13
        Me.rbtOpcaoBalancaSemBalanca.TabStop = True
        Me.rbtOpcaoBalancaSemBalanca.Text = "Sem Balança"
        Me.rbtOpcaoBalancaSemBalanca.UseVisualStyleBackColor = True
        '
        'GroupBox10
        '
        Me.GroupBox10.Controls.Add(Me.btnGeraArquivoBalanca)
        Me.GroupBox10.Controls.Add(Me.btnCaminhoArquivoBalanca)
        Me.GroupBox10.Controls.Add(Me.txtBalancaCaminhoArquivo)
        Me.GroupBox10.Controls.Add(Me.Label67)
        Me.GroupBox10.Location = New System.Drawing.Point(6, 129)
        Me.GroupBox10.Name = "GroupBox10"
        Me.GroupBox10.Size = New System.Drawing.Size(435, 93)
        Me.GroupBox10.TabIndex = 70
        Me.GroupBox10.TabStop = False
        Me.GroupBox10.Text = "Exportação de Arquivo para Balança"
        '
        'btnGeraArquivoBalanca
        '
        Me.btnGeraArquivoBalanca.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnGeraArquivoBalanca.Location = New System.Drawing.Point(150, 55)
        Me.btnGeraArquivoBalanca.Name = "btnGeraArquivoBalanca"
        Me.btnGeraArquivoBalanca.Size = New System.Drawing.Size(115, 23)
        Me.btnGeraArquivoBalanca.TabIndex = 12
        Me.btnGeraArquivoBalanca.Text = "Gerar Arquivo"
        Me.btnGeraArquivoBalanca.UseVisualStyleBackColor = True
        '
        'btnCaminhoArquivoBalanca
        '
        Me.btnCaminhoArquivoBalanca.Location = New System.Drawing.Point(392, 19)
        Me.btnCaminhoArquivoBalanca.Name = "btnCaminhoArquivoBalanca"
        Me.btnCaminhoArquivoBalanca.Size = New System.Drawing.Size(30, 20)
        Me.btnCaminhoArquivoBalanca.TabIndex = 11
        Me.btnCaminhoArquivoBalanca.Text = "..."
        Me.btnCaminhoArquivoBalanca.UseVisualStyleBackColor = True
        '
        'txtBalancaCaminhoArquivo
        '
        Me.txtBalancaCaminhoArquivo.Location = New System.Drawing.Point(80, 19)
        Me.txtBalancaCaminhoArquivo.Name = "txtBalancaCaminhoArquivo"
        Me.txtBalancaCaminhoArquivo.Size = New System.Drawing.Size(303, 20)
        Me.txtBalancaCaminhoArquivo.TabIndex = 10
        '
        'Label67
        '
        Me.Label67.AutoSize = True
        Me.Label67.Location = New System.Drawing.Point(6, 22)
        Me.Label67.Name = "Label67"
        Me.Label67.Size = New System.Drawing.Size(51, 13)
        Me.Label67.TabIndex = 48
        Me.Label67.Text = "Caminho:"
        '
        'GroupBox9
        '
        Me.GroupBox9.Controls.Add(Me.txtBalancaPreco3)
        Me.GroupBox9.Controls.Add(Me.Label66)
        Me.GroupBox9.Controls.Add(Me.txtBalancaCodigoProduto3)
        Me.GroupBox9.Controls.Add(Me.txtBalancaPrefixo3)
        Me.GroupBox9.Controls.Add(Me.txtBalancaPreco2)
        Me.GroupBox9.Controls.Add(Me.Label65)
        Me.GroupBox9.Controls.Add(Me.txtBalancaCodigoProduto2)
        Me.GroupBox9.Controls.Add(Me.txtBalancaPrefixo2)
        Me.GroupBox9.Controls.Add(Me.txtBalancaPreco1)
        Me.GroupBox9.Controls.Add(Me.Label64)
        Me.GroupBox9.Controls.Add(Me.Label61)
        Me.GroupBox9.Controls.Add(Me.txtBalancaCodigoProduto1)
        Me.GroupBox9.Controls.Add(Me.txtBalancaPrefixo1)
        Me.GroupBox9.Controls.Add(Me.Label62)
        Me.GroupBox9.Controls.Add(Me.Label63)
        Me.GroupBox9.Location = New System.Drawing.Point(6, 6)
        Me.GroupBox9.Name = "GroupBox9"
        Me.GroupBox9.Size = New System.Drawing.Size(312, 117)
        Me.GroupBox9.TabIndex = 69
        Me.GroupBox9.TabStop = False
        Me.GroupBox9.Text = "Leitura"
        '
        'txtBalancaPreco3
        '
        Me.txtBalancaPreco3.Location = New System.Drawing.Point(219, 84)
        Me.txtBalancaPreco3.Name = "txtBalancaPreco3"
        Me.txtBalancaPreco3.Size = New System.Drawing.Size(80, 20)
        Me.txtBalancaPreco3.TabIndex = 9
        '
        'Label66
        '
        Me.Label66.AutoSize = True
        Me.Label66.Location = New System.Drawing.Point(6, 87)
        Me.Label66.Name = "Label66"
        Me.Label66.Size = New System.Drawing.Size(57, 13)
        Me.Label66.TabIndex = 61
        Me.Label66.Text = "Formato 3:"
        '
        'txtBalancaCodigoProduto3
        '
        Me.txtBalancaCodigoProduto3.Location = New System.Drawing.Point(131, 84)
        Me.txtBalancaCodigoProduto3.Name = "txtBalancaCodigoProduto3"
        Me.txtBalancaCodigoProduto3.Size = New System.Drawing.Size(80, 20)
        Me.txtBalancaCodigoProduto3.TabIndex = 8
        '
        'txtBalancaPrefixo3
        '
        Me.txtBalancaPrefixo3.Location = New System.Drawing.Point(80, 84)
        Me.txtBalancaPrefixo3.Name = "txtBalancaPrefixo3"
        Me.txtBalancaPrefixo3.Size = New System.Drawing.Size(42, 20)
        Me.txtBalancaPrefixo3.TabIndex = 7
        '
        'txtBalancaPreco2
        '
        Me.txtBalancaPreco2.Location = New System.Drawing.Point(219, 58)
        Me.txtBalancaPreco2.Name = "txtBalancaPreco2"
        Me.txtBalancaPreco2.Size = New System.Drawing.Size(80, 20)
        Me.txtBalancaPreco2.TabIndex = 6
        '
        'Label65
        '
        Me.Label65.AutoSize = True
        Me.Label65.Location = New System.Drawing.Point(6, 61)
        Me.Label65.Name = "Label65"
        Me.Label65.Size = New System.Drawing.Size(57, 13)
        Me.Label65.TabIndex = 57
        Me.Label65.Text = "Formato 2:"
        '
        'txtBalancaCodigoProduto2
        '
        Me.txtBalancaCodigoProduto2.Location = New System.Drawing.Point(131, 58)
        Me.txtBalancaCodigoProduto2.Name = "txtBalancaCodigoProduto2"
        Me.txtBalancaCodigoProduto2.Size = New System.Drawing.Size(80, 20)
        Me.txtBalancaCodigoProduto2.TabIndex = 5
        '
        'txtBalancaPrefixo2
        '
        Me.txtBalancaPrefixo2.Location = New System.Drawing.Point(80, 58)
        Me.txtBalancaPrefixo2.Name = "txtBalancaPrefixo2"
        Me.txtBalancaPrefixo2.Size = New System.Drawing.Size(42, 20)
        Me.txtBalancaPrefixo2.TabIndex = 4
        '
        'txtBalancaPreco1
        '
        Me.txtBalancaPreco1.Location = New System.Drawing.Point(219, 32)
        Me.txtBalancaPreco1.Name = "txtBalancaPreco1"
        Me.txtBalancaPreco1.Size = New System.Drawing.Size(80, 20)
        Me.txtBalancaPreco1.TabIndex = 3
        '
        'Label64
        '
        Me.Label64.AutoSize = True
        Me.Label64.Location = New System.Drawing.Point(216, 16)
        Me.Label64.Name = "Label64"
        Me.Label64.Size = New System.Drawing.Size(38, 13)
        Me.Label64.TabIndex = 56
        Me.Label64.Text = "Preço:"
        '
        'Label61
        '
        Me.Label61.AutoSize = True
        Me.Label61.Location = New System.Drawing.Point(6, 35)
        Me.Label61.Name = "Label61"
        Me.Label61.Size = New System.Drawing.Size(57, 13)
        Me.Label61.TabIndex = 50
        Me.Label61.Text = "Formato 1:"
        '
        'txtBalancaCodigoProduto1
        '
        Me.txtBalancaCodigoProduto1.Location = New System.Drawing.Point(131, 32)
        Me.txtBalancaCodigoProduto1.Name = "txtBalancaCodigoProduto1"
        Me.txtBalancaCodigoProduto1.Size = New System.Drawing.Size(80, 20)
        Me.txtBalancaCodigoProduto1.TabIndex = 2
        '
        'txtBalancaPrefixo1
        '
        Me.txtBalancaPrefixo1.Location = New System.Drawing.Point(80, 32)
        Me.txtBalancaPrefixo1.Name = "txtBalancaPrefixo1"
        Me.txtBalancaPrefixo1.Size = New System.Drawing.Size(42, 20)
        Me.txtBalancaPrefixo1.TabIndex = 1
        '
        'Label62
        '
        Me.Label62.AutoSize = True
        Me.Label62.Location = New System.Drawing.Point(80, 16)
        Me.Label62.Name = "Label62"
        Me.Label62.Size = New System.Drawing.Size(42, 13)
        Me.Label62.TabIndex = 53
        Me.Label62.Text = "Prefixo:"
        '
        'Label63
        '
        Me.Label63.AutoSize = True
        Me.Label63.Location = New System.Drawing.Point(128, 16)
        Me.Label63.Name = "Label63"
        Me.Label63.Size = New System.Drawing.Size(83, 13)
        Me.Label63.TabIndex = 54
        Me.Label63.Text = "Código Produto:"
        '
        'tabCarne
        '
        Me.tabCarne.Controls.Add(Me.cmbLayout)
        Me.tabCarne.Controls.Add(Me.Label31)
        Me.tabCarne.Controls.Add(Me.chkGeraCarne)
        Me.tabCarne.Controls.Add(Me.Label81)
        Me.tabCarne.Controls.Add(Me.txtCarneTaxaJuros)
        Me.tabCarne.Controls.Add(Me.Label80)
        Me.tabCarne.Controls.Add(Me.txtCarneMensagem)
        Me.tabCarne.Controls.Add(Me.Label79)
        Me.tabCarne.Controls.Add(Me.txtDescricaoEmpresa)
        Me.tabCarne.Location = New System.Drawing.Point(4, 22)
        Me.tabCarne.Name = "tabCarne"
        Me.tabCarne.Padding = New System.Windows.Forms.Padding(3)
        Me.tabCarne.Size = New System.Drawing.Size(862, 471)
        Me.tabCarne.TabIndex = 5
        Me.tabCarne.Text = "Carnê"
        Me.tabCarne.UseVisualStyleBackColor = True
        '
        'cmbLayout
        '
        Me.cmbLayout.FormattingEnabled = True
        Me.cmbLayout.Location = New System.Drawing.Point(129, 212)
        Me.cmbLayout.Name = "cmbLayout"
        Me.cmbLayout.Size = New System.Drawing.Size(62, 21)
        Me.cmbLayout.TabIndex = 5
        '
        'Label31
        '
        Me.Label31.AutoSize = True
        Me.Label31.Location = New System.Drawing.Point(6, 215)
        Me.Label31.Name = "Label31"
        Me.Label31.Size = New System.Drawing.Size(42, 13)
        Me.Label31.TabIndex = 46
        Me.Label31.Text = "Layout:"
        '
        'chkGeraCarne
        '
        Me.chkGeraCarne.AutoSize = True
        Me.chkGeraCarne.Location = New System.Drawing.Point(129, 11)
        Me.chkGeraCarne.Name = "chkGeraCarne"
        Me.chkGeraCarne.Size = New System.Drawing.Size(80, 17)
        Me.chkGeraCarne.TabIndex = 1
        Me.chkGeraCarne.Text = "Gera Carnê"
        Me.chkGeraCarne.UseVisualStyleBackColor = True
        '
        'Label81
        '
        Me.Label81.AutoSize = True
        Me.Label81.Location = New System.Drawing.Point(6, 189)
        Me.Label81.Name = "Label81"
        Me.Label81.Size = New System.Drawing.Size(117, 13)
        Me.Label81.TabIndex = 43
        Me.Label81.Text = "Taxa de Juros a.m. (%):"
        '
        'txtCarneTaxaJuros
        '
        Me.txtCarneTaxaJuros.Location = New System.Drawing.Point(129, 186)
        Me.txtCarneTaxaJuros.Name = "txtCarneTaxaJuros"
        Me.txtCarneTaxaJuros.Size = New System.Drawing.Size(55, 20)
        Me.txtCarneTaxaJuros.TabIndex = 4
        '
        'Label80
        '
        Me.Label80.AutoSize = True
        Me.Label80.Location = New System.Drawing.Point(6, 63)
        Me.Label80.Name = "Label80"
        Me.Label80.Size = New System.Drawing.Size(62, 13)
        Me.Label80.TabIndex = 42
        Me.Label80.Text = "Mensagem:"
        '
        'txtCarneMensagem
        '
        Me.txtCarneMensagem.Location = New System.Drawing.Point(129, 60)
        Me.txtCarneMensagem.Multiline = True
        Me.txtCarneMensagem.Name = "txtCarneMensagem"
        Me.txtCarneMensagem.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtCarneMensagem.Size = New System.Drawing.Size(371, 120)
        Me.txtCarneMensagem.TabIndex = 3
        '
        'Label79
        '
        Me.Label79.AutoSize = True
        Me.Label79.Location = New System.Drawing.Point(6, 37)
        Me.Label79.Name = "Label79"
        Me.Label79.Size = New System.Drawing.Size(102, 13)
        Me.Label79.TabIndex = 36
        Me.Label79.Text = "Descrição Empresa:"
        '
        'txtDescricaoEmpresa
        '
        Me.txtDescricaoEmpresa.Location = New System.Drawing.Point(129, 34)
        Me.txtDescricaoEmpresa.Name = "txtDescricaoEmpresa"
        Me.txtDescricaoEmpresa.Size = New System.Drawing.Size(371, 20)
        Me.txtDescricaoEmpresa.TabIndex = 2
        '
        'tabTef
        '
        Me.tabTef.Controls.Add(Me.lblTlpInformacoesSubAdquirenciaTEF)
        Me.tabTef.Controls.Add(Me.txtInformacoesSubAdquirenciaTEF)
        Me.tabTef.Controls.Add(Me.lblInformacoesSubAdquirenciaTEF)
        Me.tabTef.Controls.Add(Me.txtDiretorioTEF)
        Me.tabTef.Controls.Add(Me.lblDiretorioTEF)
        Me.tabTef.Controls.Add(Me.grbTipoTEF)
        Me.tabTef.Controls.Add(Me.lblTipoTEF)
        Me.tabTef.Controls.Add(Me.lblTipoAmbienteTEF)
        Me.tabTef.Controls.Add(Me.grbTipoAmbiente)
        Me.tabTef.Controls.Add(Me.txtIPServidorTEF)
        Me.tabTef.Controls.Add(Me.lblIPServidorTEF)
        Me.tabTef.Controls.Add(Me.chkUtilizaTEF)
        Me.tabTef.Location = New System.Drawing.Point(4, 22)
        Me.tabTef.Name = "tabTef"
        Me.tabTef.Padding = New System.Windows.Forms.Padding(3)
        Me.tabTef.Size = New System.Drawing.Size(862, 471)
        Me.tabTef.TabIndex = 6
        Me.tabTef.Text = "Tef"
        Me.tabTef.UseVisualStyleBackColor = True
        '
        'lblTlpInformacoesSubAdquirenciaTEF
        '
        Me.lblTlpInformacoesSubAdquirenciaTEF.AutoSize = True
        Me.lblTlpInformacoesSubAdquirenciaTEF.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTlpInformacoesSubAdquirenciaTEF.Location = New System.Drawing.Point(730, 84)
        Me.lblTlpInformacoesSubAdquirenciaTEF.Name = "lblTlpInformacoesSubAdquirenciaTEF"
        Me.lblTlpInformacoesSubAdquirenciaTEF.Size = New System.Drawing.Size(17, 17)
        Me.lblTlpInformacoesSubAdquirenciaTEF.TabIndex = 79
        Me.lblTlpInformacoesSubAdquirenciaTEF.Text = "?"
        '
        'txtInformacoesSubAdquirenciaTEF
        '
        Me.txtInformacoesSubAdquirenciaTEF.Location = New System.Drawing.Point(251, 82)
        Me.txtInformacoesSubAdquirenciaTEF.Name = "txtInformacoesSubAdquirenciaTEF"
        Me.txtInformacoesSubAdquirenciaTEF.Size = New System.Drawing.Size(478, 20)
        Me.txtInformacoesSubAdquirenciaTEF.TabIndex = 7
        '
        'lblInformacoesSubAdquirenciaTEF
        '
        Me.lblInformacoesSubAdquirenciaTEF.AutoSize = True
        Me.lblInformacoesSubAdquirenciaTEF.Location = New System.Drawing.Point(19, 84)
        Me.lblInformacoesSubAdquirenciaTEF.Name = "lblInformacoesSubAdquirenciaTEF"
        Me.lblInformacoesSubAdquirenciaTEF.Size = New System.Drawing.Size(187, 13)
        Me.lblInformacoesSubAdquirenciaTEF.TabIndex = 77
        Me.lblInformacoesSubAdquirenciaTEF.Text = "Informações de Sub-Adquirência TEF:"
        '
        'txtDiretorioTEF
        '
        Me.txtDiretorioTEF.Location = New System.Drawing.Point(143, 58)
        Me.txtDiretorioTEF.Name = "txtDiretorioTEF"
        Me.txtDiretorioTEF.Size = New System.Drawing.Size(179, 20)
        Me.txtDiretorioTEF.TabIndex = 6
        '
        'lblDiretorioTEF
        '
        Me.lblDiretorioTEF.AutoSize = True
        Me.lblDiretorioTEF.Location = New System.Drawing.Point(19, 60)
        Me.lblDiretorioTEF.Name = "lblDiretorioTEF"
        Me.lblDiretorioTEF.Size = New System.Drawing.Size(72, 13)
        Me.lblDiretorioTEF.TabIndex = 75
        Me.lblDiretorioTEF.Text = "Diretório TEF:"
        '
        'grbTipoTEF
        '
        Me.grbTipoTEF.Controls.Add(Me.rbtTipoTEFLinx)
        Me.grbTipoTEF.Controls.Add(Me.rbtTipoTEFAuttarGetnet)
        Me.grbTipoTEF.Controls.Add(Me.rbtTipoTEFSitef)
        Me.grbTipoTEF.Controls.Add(Me.rbtTipoTEFAccipiens)
        Me.grbTipoTEF.Controls.Add(Me.rbtTipoTEFGeral)
        Me.grbTipoTEF.Location = New System.Drawing.Point(143, 24)
        Me.grbTipoTEF.Margin = New System.Windows.Forms.Padding(3, 0, 3, 0)
        Me.grbTipoTEF.Name = "grbTipoTEF"
        Me.grbTipoTEF.Size = New System.Drawing.Size(369, 30)
        Me.grbTipoTEF.TabIndex = 74
        Me.grbTipoTEF.TabStop = False
        '
        'rbtTipoTEFLinx
        '
        Me.rbtTipoTEFLinx.AutoSize = True
        Me.rbtTipoTEFLinx.Location = New System.Drawing.Point(256, 9)
        Me.rbtTipoTEFLinx.Name = "rbtTipoTEFLinx"
        Me.rbtTipoTEFLinx.Size = New System.Drawing.Size(44, 17)
        Me.rbtTipoTEFLinx.TabIndex = 37
        Me.rbtTipoTEFLinx.Text = "Linx"
        Me.rbtTipoTEFLinx.UseVisualStyleBackColor = True
        '
        'rbtTipoTEFAuttarGetnet
        '
        Me.rbtTipoTEFAuttarGetnet.AutoSize = True
        Me.rbtTipoTEFAuttarGetnet.Location = New System.Drawing.Point(159, 9)
        Me.rbtTipoTEFAuttarGetnet.Name = "rbtTipoTEFAuttarGetnet"
        Me.rbtTipoTEFAuttarGetnet.Size = New System.Drawing.Size(90, 17)
        Me.rbtTipoTEFAuttarGetnet.TabIndex = 4
        Me.rbtTipoTEFAuttarGetnet.Text = "Auttar/Getnet"
        Me.rbtTipoTEFAuttarGetnet.UseVisualStyleBackColor = True
        '
        'rbtTipoTEFSitef
        '
        Me.rbtTipoTEFSitef.AutoSize = True
        Me.rbtTipoTEFSitef.Location = New System.Drawing.Point(101, 9)
        Me.rbtTipoTEFSitef.Name = "rbtTipoTEFSitef"
        Me.rbtTipoTEFSitef.Size = New System.Drawing.Size(46, 17)
        Me.rbtTipoTEFSitef.TabIndex = 3
        Me.rbtTipoTEFSitef.Text = "Sitef"
        Me.rbtTipoTEFSitef.UseVisualStyleBackColor = True
        '
        'rbtTipoTEFAccipiens
        '
        Me.rbtTipoTEFAccipiens.AutoSize = True
        Me.rbtTipoTEFAccipiens.Location = New System.Drawing.Point(4, 9)
        Me.rbtTipoTEFAccipiens.Name = "rbtTipoTEFAccipiens"
        Me.rbtTipoTEFAccipiens.Size = New System.Drawing.Size(71, 17)
        Me.rbtTipoTEFAccipiens.TabIndex = 2
        Me.rbtTipoTEFAccipiens.Text = "Accipiens"
        Me.rbtTipoTEFAccipiens.UseVisualStyleBackColor = True
        '
        'rbtTipoTEFGeral
        '
        Me.rbtTipoTEFGeral.AutoSize = True
        Me.rbtTipoTEFGeral.Location = New System.Drawing.Point(307, 9)
        Me.rbtTipoTEFGeral.Name = "rbtTipoTEFGeral"
        Me.rbtTipoTEFGeral.Size = New System.Drawing.Size(59, 17)
        Me.rbtTipoTEFGeral.TabIndex = 5
        Me.rbtTipoTEFGeral.Text = "Padrão"
        Me.rbtTipoTEFGeral.UseVisualStyleBackColor = True
        '
        'lblTipoTEF
        '
        Me.lblTipoTEF.AutoSize = True
        Me.lblTipoTEF.Location = New System.Drawing.Point(19, 37)
        Me.lblTipoTEF.Name = "lblTipoTEF"
        Me.lblTipoTEF.Size = New System.Drawing.Size(54, 13)
        Me.lblTipoTEF.TabIndex = 73
        Me.lblTipoTEF.Text = "Tipo TEF:"
        '
        'lblTipoAmbienteTEF
        '
        Me.lblTipoAmbienteTEF.AutoSize = True
        Me.lblTipoAmbienteTEF.Location = New System.Drawing.Point(19, 114)
        Me.lblTipoAmbienteTEF.Name = "lblTipoAmbienteTEF"
        Me.lblTipoAmbienteTEF.Size = New System.Drawing.Size(78, 13)
        Me.lblTipoAmbienteTEF.TabIndex = 72
        Me.lblTipoAmbienteTEF.Text = "Tipo Ambiente:"
        '
        'grbTipoAmbiente
        '
        Me.grbTipoAmbiente.Controls.Add(Me.rbtTipoAmbienteTEFHomologacao)
        Me.grbTipoAmbiente.Controls.Add(Me.rbtTipoAmbienteTEFProducao)
        Me.grbTipoAmbiente.Location = New System.Drawing.Point(143, 103)
        Me.grbTipoAmbiente.Margin = New System.Windows.Forms.Padding(3, 0, 3, 0)
        Me.grbTipoAmbiente.Name = "grbTipoAmbiente"
        Me.grbTipoAmbiente.Size = New System.Drawing.Size(173, 30)
        Me.grbTipoAmbiente.TabIndex = 71
        Me.grbTipoAmbiente.TabStop = False
        '
        'rbtTipoAmbienteTEFHomologacao
        '
        Me.rbtTipoAmbienteTEFHomologacao.AutoSize = True
        Me.rbtTipoAmbienteTEFHomologacao.Location = New System.Drawing.Point(4, 9)
        Me.rbtTipoAmbienteTEFHomologacao.Name = "rbtTipoAmbienteTEFHomologacao"
        Me.rbtTipoAmbienteTEFHomologacao.Size = New System.Drawing.Size(91, 17)
        Me.rbtTipoAmbienteTEFHomologacao.TabIndex = 8
        Me.rbtTipoAmbienteTEFHomologacao.Text = "Homologação"
        Me.rbtTipoAmbienteTEFHomologacao.UseVisualStyleBackColor = True
        '
        'rbtTipoAmbienteTEFProducao
        '
        Me.rbtTipoAmbienteTEFProducao.AutoSize = True
        Me.rbtTipoAmbienteTEFProducao.Location = New System.Drawing.Point(101, 9)
        Me.rbtTipoAmbienteTEFProducao.Name = "rbtTipoAmbienteTEFProducao"
        Me.rbtTipoAmbienteTEFProducao.Size = New System.Drawing.Size(71, 17)
        Me.rbtTipoAmbienteTEFProducao.TabIndex = 9
        Me.rbtTipoAmbienteTEFProducao.Text = "Produção"
        Me.rbtTipoAmbienteTEFProducao.UseVisualStyleBackColor = True
        '
        'txtIPServidorTEF
        '
        Me.txtIPServidorTEF.Location = New System.Drawing.Point(143, 136)
        Me.txtIPServidorTEF.Name = "txtIPServidorTEF"
        Me.txtIPServidorTEF.Size = New System.Drawing.Size(150, 20)
        Me.txtIPServidorTEF.TabIndex = 10
        '
        'lblIPServidorTEF
        '
        Me.lblIPServidorTEF.AutoSize = True
        Me.lblIPServidorTEF.Location = New System.Drawing.Point(19, 139)
        Me.lblIPServidorTEF.Name = "lblIPServidorTEF"
        Me.lblIPServidorTEF.Size = New System.Drawing.Size(62, 13)
        Me.lblIPServidorTEF.TabIndex = 47
        Me.lblIPServidorTEF.Text = "IP Servidor:"
        '
        'chkUtilizaTEF
        '
        Me.chkUtilizaTEF.AutoSize = True
        Me.chkUtilizaTEF.Location = New System.Drawing.Point(143, 5)
        Me.chkUtilizaTEF.Name = "chkUtilizaTEF"
        Me.chkUtilizaTEF.Size = New System.Drawing.Size(77, 17)
        Me.chkUtilizaTEF.TabIndex = 1
        Me.chkUtilizaTEF.Text = "Utiliza TEF"
        Me.chkUtilizaTEF.UseVisualStyleBackColor = True
        '
        'OpenFileDialog1
        '
        Me.OpenFileDialog1.FileName = "OpenFileDialog1"
        '
        'btnCancelar
        '
        Me.btnCancelar.BackColor = System.Drawing.Color.LawnGreen
        Me.btnCancelar.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnCancelar.Location = New System.Drawing.Point(453, 515)
        Me.btnCancelar.Name = "btnCancelar"
        Me.btnCancelar.Size = New System.Drawing.Size(75, 23)
        Me.btnCancelar.TabIndex = 4
        Me.btnCancelar.Text = "Cancelar"
        Me.btnCancelar.UseVisualStyleBackColor = False
        '
        'btnOK
        '
        Me.btnOK.BackColor = System.Drawing.Color.LawnGreen
        Me.btnOK.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnOK.Location = New System.Drawing.Point(369, 515)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(75, 23)
        Me.btnOK.TabIndex = 3
        Me.btnOK.Text = "OK"
        Me.btnOK.UseVisualStyleBackColor = False
        '
        'tlpDTR
        '
        Me.tlpDTR.IsBalloon = True
        Me.tlpDTR.ToolTipTitle = "Habilitar DTR"
        '
        'tlpASCII
        '
        Me.tlpASCII.IsBalloon = True
        Me.tlpASCII.ToolTipTitle = "Codificação ASCII"
        '
        'tlpInformacoesSubAdquirenciaTEF
        '
        Me.tlpInformacoesSubAdquirenciaTEF.IsBalloon = True
        Me.tlpInformacoesSubAdquirenciaTEF.ToolTipTitle = "Informações de Sub-Adquirência TEF"
        '
        'frmConfiguracoes
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(894, 542)
        Me.Controls.Add(Me.btnCancelar)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.tbcConfiguracoes)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Name = "frmConfiguracoes"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Configurações"
        Me.tbcConfiguracoes.ResumeLayout(False)
        Me.tabGeral.ResumeLayout(False)
        Me.tabGeral.PerformLayout()
        Me.GroupBox8.ResumeLayout(False)
        Me.GroupBox8.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox15.ResumeLayout(False)
        Me.GroupBox15.PerformLayout()
        Me.GroupBox7.ResumeLayout(False)
        Me.GroupBox7.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.tabAdicionais.ResumeLayout(False)
        Me.tabAdicionais.PerformLayout()
        Me.GroupBox11.ResumeLayout(False)
        Me.GroupBox11.PerformLayout()
        Me.tabConexao.ResumeLayout(False)
        Me.tabConexao.PerformLayout()
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox4.PerformLayout()
        CType(Me.dgwNumeracoes, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox5.ResumeLayout(False)
        Me.GroupBox5.PerformLayout()
        Me.tabLayout.ResumeLayout(False)
        Me.tabLayout.PerformLayout()
        CType(Me.picCor2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picCor3, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picCor4, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picCor5, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picCor1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tabBalanca.ResumeLayout(False)
        Me.GroupBox6.ResumeLayout(False)
        Me.GroupBox6.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.GroupBox10.ResumeLayout(False)
        Me.GroupBox10.PerformLayout()
        Me.GroupBox9.ResumeLayout(False)
        Me.GroupBox9.PerformLayout()
        Me.tabCarne.ResumeLayout(False)
        Me.tabCarne.PerformLayout()
        Me.tabTef.ResumeLayout(False)
        Me.tabTef.PerformLayout()
        Me.grbTipoTEF.ResumeLayout(False)
        Me.grbTipoTEF.PerformLayout()
        Me.grbTipoAmbiente.ResumeLayout(False)
        Me.grbTipoAmbiente.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

End Class
