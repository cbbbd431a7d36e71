Partial Class frmVendaFechamento
    Inherits System.Windows.Forms.Form

    'The designer requires the following procedure
    'It can be modified using the Designer.  Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.gpbCliente = New System.Windows.Forms.GroupBox()
        Me.lblErrosVenda = New System.Windows.Forms.Label()
        Me.picPosicaoFinanceira = New System.Windows.Forms.PictureBox()
        Me.lnkNovoCliente = New System.Windows.Forms.LinkLabel()
        Me.picStatusCliente = New System.Windows.Forms.PictureBox()
        Me.lblStatusCliente = New System.Windows.Forms.Label()
        Me.txtDescricaoClientes = New System.Windows.Forms.TextBox()
        Me.txtCodClientes = New System.Windows.Forms.TextBox()
        Me.btnProcuraClientes = New System.Windows.Forms.Button()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.txtCPFCNPJ = New System.Windows.Forms.TextBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.lblClienteCadastrado = New System.Windows.Forms.Label()
        Me.txtNome = New System.Windows.Forms.TextBox()
        Me.txtNatureza = New System.Windows.Forms.TextBox()
        Me.lblNaturezaOperacao = New System.Windows.Forms.Label()
        Me.cmbNatureza = New System.Windows.Forms.ComboBox()
        Me.txtAcrescimoPercentual = New System.Windows.Forms.TextBox()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.txtAcrescimo = New System.Windows.Forms.TextBox()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.txtDescontoPercentual = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.txtDesconto = New System.Windows.Forms.TextBox()
        Me.cmbCodBancos = New System.Windows.Forms.ComboBox()
        Me.lblBancos = New System.Windows.Forms.Label()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.lblValorTotalVenda = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.lblTotalAcrescimo = New System.Windows.Forms.Label()
        Me.lblTotalDescontos = New System.Windows.Forms.Label()
        Me.lblValorLiquido = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.lblValorTroco = New System.Windows.Forms.Label()
        Me.chkImprimirCarne = New System.Windows.Forms.CheckBox()
        Me.txtVendedores = New System.Windows.Forms.TextBox()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.cmbVendedores = New System.Windows.Forms.ComboBox()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.txtObservacoes = New System.Windows.Forms.TextBox()
        Me.btnFinalizaVenda = New System.Windows.Forms.Button()
        Me.btnFormaPagamentoDinheiro = New System.Windows.Forms.Button()
        Me.btnFormaPagamentoAPrazo = New System.Windows.Forms.Button()
        Me.btnFormaPagamentoCartao = New System.Windows.Forms.Button()
        Me.dgwParcelas = New System.Windows.Forms.DataGridView()
        Me.txtNumeroAtendimento = New System.Windows.Forms.TextBox()
        Me.lblNumeroAtendimento = New System.Windows.Forms.Label()
        Me.pnlDescontoAcrescimo = New System.Windows.Forms.Panel()
        Me.btnFormaPagamentoCheque = New System.Windows.Forms.Button()
        Me.lblTotalDescPromocoes = New System.Windows.Forms.Label()
        Me.lblDescontoPromocoes = New System.Windows.Forms.Label()
        Me.btnFormaPagamentoCreditoAdiantamento = New System.Windows.Forms.Button()
        Me.lblValorFreteResumo = New System.Windows.Forms.Label()
        Me.lblTotalFrete = New System.Windows.Forms.Label()
        Me.pnlTotais = New System.Windows.Forms.Panel()
        Me.chkImprimirTicketTroca = New System.Windows.Forms.CheckBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.lblFalta = New System.Windows.Forms.Label()
        Me.chkEnviarEmail = New System.Windows.Forms.CheckBox()
        Me.pnlSolicitarVendedorAuxiliar = New System.Windows.Forms.Panel()
        Me.txtVendedorAuxiliar = New System.Windows.Forms.TextBox()
        Me.lblVendedorAuxiliar = New System.Windows.Forms.Label()
        Me.cmbVendedoresAuxiliar = New System.Windows.Forms.ComboBox()
        Me.pnlFormasPagamentos = New System.Windows.Forms.Panel()
        Me.btnFormaPagamentoValePresente = New System.Windows.Forms.Button()
        Me.pnlFrete = New System.Windows.Forms.Panel()
        Me.txtTransportador = New System.Windows.Forms.TextBox()
        Me.lblTransportador = New System.Windows.Forms.Label()
        Me.txtValorFrete = New System.Windows.Forms.TextBox()
        Me.lblValorFrete = New System.Windows.Forms.Label()
        Me.pnlNumeroAtendimento = New System.Windows.Forms.Panel()
        Me.pnlNatureza = New System.Windows.Forms.Panel()
        Me.flpFormasPagamento = New System.Windows.Forms.FlowLayoutPanel()
        Me.pnlIDValePresente = New System.Windows.Forms.Panel()
        Me.lblIDValePresente = New System.Windows.Forms.Label()
        Me.txtIDValePresente = New System.Windows.Forms.TextBox()
        Me.pnlBanco = New System.Windows.Forms.Panel()
        Me.pnlCondicaoPagamento = New System.Windows.Forms.Panel()
        Me.lblCondicaoPagamento = New System.Windows.Forms.Label()
        Me.cmbCodCondicaoPagamento = New System.Windows.Forms.ComboBox()
        Me.lblTotalImpostos = New System.Windows.Forms.Label()
        Me.lblImpostos = New System.Windows.Forms.Label()
        Me.gpbCliente.SuspendLayout()
        CType(Me.picPosicaoFinanceira, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picStatusCliente, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dgwParcelas, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlDescontoAcrescimo.SuspendLayout()
        Me.pnlTotais.SuspendLayout()
        Me.pnlSolicitarVendedorAuxiliar.SuspendLayout()
        Me.pnlFormasPagamentos.SuspendLayout()
        Me.pnlFrete.SuspendLayout()
        Me.pnlNumeroAtendimento.SuspendLayout()
        Me.pnlNatureza.SuspendLayout()
        Me.flpFormasPagamento.SuspendLayout()
        Me.pnlIDValePresente.SuspendLayout()
        Me.pnlBanco.SuspendLayout()
        Me.pnlCondicaoPagamento.SuspendLayout()
        Me.SuspendLayout()
        '
        'gpbCliente
        '
        Me.gpbCliente.Controls.Add(Me.lblErrosVenda)
        Me.gpbCliente.Controls.Add(Me.picPosicaoFinanceira)
        Me.gpbCliente.Controls.Add(Me.lnkNovoCliente)
        Me.gpbCliente.Controls.Add(Me.picStatusCliente)
        Me.gpbCliente.Controls.Add(Me.lblStatusCliente)
        Me.gpbCliente.Controls.Add(Me.txtDescricaoClientes)
        Me.gpbCliente.Controls.Add(Me.txtCodClientes)
        Me.gpbCliente.Controls.Add(Me.btnProcuraClientes)
        Me.gpbCliente.Controls.Add(Me.Label9)
        Me.gpbCliente.Controls.Add(Me.txtCPFCNPJ)
        Me.gpbCliente.Controls.Add(Me.Label6)
        Me.gpbCliente.Controls.Add(Me.lblClienteCadastrado)
        Me.gpbCliente.Controls.Add(Me.txtNome)
        Me.gpbCliente.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.gpbCliente.Location = New System.Drawing.Point(6, -1)
        Me.gpbCliente.Name = "gpbCliente"
        Me.gpbCliente.Size = New System.Drawing.Size(779, 72)
        Me.gpbCliente.TabIndex = 3
        Me.gpbCliente.TabStop = False
        Me.gpbCliente.Text = "Cliente"
        '
        'lblErrosVenda
        '
        Me.lblErrosVenda.AutoSize = True
        Me.lblErrosVenda.Location = New System.Drawing.Point(772, 10)
        Me.lblErrosVenda.Name = "lblErrosVenda"
        Me.lblErrosVenda.Size = New System.Drawing.Size(0, 13)
        Me.lblErrosVenda.TabIndex = 23
        Me.lblErrosVenda.Visible = False
        '
        'picPosicaoFinanceira
        '
        Me.picPosicaoFinanceira.Cursor = System.Windows.Forms.Cursors.Hand
        Me.picPosicaoFinanceira.Location = New System.Drawing.Point(467, 15)
        Me.picPosicaoFinanceira.Name = "picPosicaoFinanceira"
        Me.picPosicaoFinanceira.Size = New System.Drawing.Size(16, 16)
        Me.picPosicaoFinanceira.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.picPosicaoFinanceira.TabIndex = 22
        Me.picPosicaoFinanceira.TabStop = False
        '
        'lnkNovoCliente
        '
        Me.lnkNovoCliente.AutoSize = True
        Me.lnkNovoCliente.Location = New System.Drawing.Point(601, 18)
        Me.lnkNovoCliente.Name = "lnkNovoCliente"
        Me.lnkNovoCliente.Size = New System.Drawing.Size(116, 13)
        Me.lnkNovoCliente.TabIndex = 20
        Me.lnkNovoCliente.TabStop = True
        Me.lnkNovoCliente.Text = "Cadastrar Novo Cliente"
        Me.lnkNovoCliente.VisitedLinkColor = System.Drawing.Color.Blue
        '
        'picStatusCliente
        '
        Me.picStatusCliente.Cursor = System.Windows.Forms.Cursors.Default
        Me.picStatusCliente.Location = New System.Drawing.Point(489, 15)
        Me.picStatusCliente.Name = "picStatusCliente"
        Me.picStatusCliente.Size = New System.Drawing.Size(16, 16)
        Me.picStatusCliente.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.picStatusCliente.TabIndex = 19
        Me.picStatusCliente.TabStop = False
        '
        'lblStatusCliente
        '
        Me.lblStatusCliente.AutoSize = True
        Me.lblStatusCliente.Location = New System.Drawing.Point(516, 10)
        Me.lblStatusCliente.Name = "lblStatusCliente"
        Me.lblStatusCliente.Size = New System.Drawing.Size(79, 13)
        Me.lblStatusCliente.TabIndex = 17
        Me.lblStatusCliente.Text = "lblStatusCliente"
        Me.lblStatusCliente.Visible = False
        '
        'txtDescricaoClientes
        '
        Me.txtDescricaoClientes.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtDescricaoClientes.Location = New System.Drawing.Point(185, 18)
        Me.txtDescricaoClientes.Name = "txtDescricaoClientes"
        Me.txtDescricaoClientes.Size = New System.Drawing.Size(223, 20)
        Me.txtDescricaoClientes.TabIndex = 4
        '
        'txtCodClientes
        '
        Me.txtCodClientes.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtCodClientes.Location = New System.Drawing.Point(121, 18)
        Me.txtCodClientes.Name = "txtCodClientes"
        Me.txtCodClientes.Size = New System.Drawing.Size(58, 20)
        Me.txtCodClientes.TabIndex = 3
        '
        'btnProcuraClientes
        '
        Me.btnProcuraClientes.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnProcuraClientes.Location = New System.Drawing.Point(414, 13)
        Me.btnProcuraClientes.Name = "btnProcuraClientes"
        Me.btnProcuraClientes.Size = New System.Drawing.Size(49, 24)
        Me.btnProcuraClientes.TabIndex = 5
        Me.btnProcuraClientes.Text = "... [F3]"
        Me.btnProcuraClientes.UseVisualStyleBackColor = True
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(460, 46)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(83, 13)
        Me.Label9.TabIndex = 5
        Me.Label9.Text = "CPF/CNPJ (F1):"
        '
        'txtCPFCNPJ
        '
        Me.txtCPFCNPJ.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtCPFCNPJ.Location = New System.Drawing.Point(549, 44)
        Me.txtCPFCNPJ.Name = "txtCPFCNPJ"
        Me.txtCPFCNPJ.Size = New System.Drawing.Size(191, 20)
        Me.txtCPFCNPJ.TabIndex = 9
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!)
        Me.Label6.Location = New System.Drawing.Point(6, 48)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(109, 12)
        Me.Label6.TabIndex = 2
        Me.Label6.Text = "Nome/Razão Social (F4):"
        '
        'lblClienteCadastrado
        '
        Me.lblClienteCadastrado.AutoSize = True
        Me.lblClienteCadastrado.Location = New System.Drawing.Point(6, 20)
        Me.lblClienteCadastrado.Name = "lblClienteCadastrado"
        Me.lblClienteCadastrado.Size = New System.Drawing.Size(42, 13)
        Me.lblClienteCadastrado.TabIndex = 0
        Me.lblClienteCadastrado.Text = "Cliente:"
        '
        'txtNome
        '
        Me.txtNome.BackColor = System.Drawing.Color.White
        Me.txtNome.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtNome.Location = New System.Drawing.Point(121, 44)
        Me.txtNome.Name = "txtNome"
        Me.txtNome.Size = New System.Drawing.Size(287, 20)
        Me.txtNome.TabIndex = 6
        '
        'txtNatureza
        '
        Me.txtNatureza.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtNatureza.Location = New System.Drawing.Point(121, 2)
        Me.txtNatureza.Name = "txtNatureza"
        Me.txtNatureza.Size = New System.Drawing.Size(58, 20)
        Me.txtNatureza.TabIndex = 13
        '
        'lblNaturezaOperacao
        '
        Me.lblNaturezaOperacao.AutoSize = True
        Me.lblNaturezaOperacao.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblNaturezaOperacao.Location = New System.Drawing.Point(3, 5)
        Me.lblNaturezaOperacao.Name = "lblNaturezaOperacao"
        Me.lblNaturezaOperacao.Size = New System.Drawing.Size(118, 13)
        Me.lblNaturezaOperacao.TabIndex = 12
        Me.lblNaturezaOperacao.Text = "Natureza de Operação:"
        '
        'cmbNatureza
        '
        Me.cmbNatureza.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmbNatureza.FormattingEnabled = True
        Me.cmbNatureza.Location = New System.Drawing.Point(188, 2)
        Me.cmbNatureza.Name = "cmbNatureza"
        Me.cmbNatureza.Size = New System.Drawing.Size(223, 21)
        Me.cmbNatureza.TabIndex = 14
        '
        'txtAcrescimoPercentual
        '
        Me.txtAcrescimoPercentual.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtAcrescimoPercentual.Location = New System.Drawing.Point(308, 26)
        Me.txtAcrescimoPercentual.Name = "txtAcrescimoPercentual"
        Me.txtAcrescimoPercentual.Size = New System.Drawing.Size(100, 20)
        Me.txtAcrescimoPercentual.TabIndex = 41
        Me.txtAcrescimoPercentual.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label15.Location = New System.Drawing.Point(227, 28)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(76, 13)
        Me.Label15.TabIndex = 40
        Me.Label15.Text = "Acrescimo (%):"
        '
        'txtAcrescimo
        '
        Me.txtAcrescimo.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtAcrescimo.Location = New System.Drawing.Point(121, 26)
        Me.txtAcrescimo.Name = "txtAcrescimo"
        Me.txtAcrescimo.Size = New System.Drawing.Size(100, 20)
        Me.txtAcrescimo.TabIndex = 39
        Me.txtAcrescimo.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label14.Location = New System.Drawing.Point(3, 28)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(82, 13)
        Me.Label14.TabIndex = 38
        Me.Label14.Text = "Acrescimo (R$):"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.Location = New System.Drawing.Point(227, 2)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(73, 13)
        Me.Label5.TabIndex = 37
        Me.Label5.Text = "Desconto (%):"
        '
        'txtDescontoPercentual
        '
        Me.txtDescontoPercentual.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtDescontoPercentual.Location = New System.Drawing.Point(308, 0)
        Me.txtDescontoPercentual.Name = "txtDescontoPercentual"
        Me.txtDescontoPercentual.Size = New System.Drawing.Size(100, 20)
        Me.txtDescontoPercentual.TabIndex = 36
        Me.txtDescontoPercentual.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.Location = New System.Drawing.Point(3, 2)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(79, 13)
        Me.Label3.TabIndex = 34
        Me.Label3.Text = "Desconto (R$):"
        '
        'txtDesconto
        '
        Me.txtDesconto.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtDesconto.Location = New System.Drawing.Point(121, 0)
        Me.txtDesconto.Name = "txtDesconto"
        Me.txtDesconto.Size = New System.Drawing.Size(100, 20)
        Me.txtDesconto.TabIndex = 35
        Me.txtDesconto.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'cmbCodBancos
        '
        Me.cmbCodBancos.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmbCodBancos.FormattingEnabled = True
        Me.cmbCodBancos.Location = New System.Drawing.Point(121, 0)
        Me.cmbCodBancos.Name = "cmbCodBancos"
        Me.cmbCodBancos.Size = New System.Drawing.Size(223, 21)
        Me.cmbCodBancos.TabIndex = 43
        '
        'lblBancos
        '
        Me.lblBancos.AutoSize = True
        Me.lblBancos.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblBancos.Location = New System.Drawing.Point(3, 3)
        Me.lblBancos.Name = "lblBancos"
        Me.lblBancos.Size = New System.Drawing.Size(41, 13)
        Me.lblBancos.TabIndex = 42
        Me.lblBancos.Text = "Banco:"
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label11.Location = New System.Drawing.Point(455, 84)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(95, 13)
        Me.Label11.TabIndex = 44
        Me.Label11.Text = "Valor Total Venda:"
        '
        'lblValorTotalVenda
        '
        Me.lblValorTotalVenda.BackColor = System.Drawing.SystemColors.Control
        Me.lblValorTotalVenda.Font = New System.Drawing.Font("Microsoft Sans Serif", 18.0!)
        Me.lblValorTotalVenda.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblValorTotalVenda.Location = New System.Drawing.Point(570, 74)
        Me.lblValorTotalVenda.Name = "lblValorTotalVenda"
        Me.lblValorTotalVenda.Size = New System.Drawing.Size(210, 26)
        Me.lblValorTotalVenda.TabIndex = 45
        Me.lblValorTotalVenda.Text = "lblValorTotalVenda"
        Me.lblValorTotalVenda.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(455, 140)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(59, 13)
        Me.Label1.TabIndex = 46
        Me.Label1.Text = "Acréscimo:"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(455, 110)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(61, 13)
        Me.Label2.TabIndex = 47
        Me.Label2.Text = "Descontos:"
        '
        'lblTotalAcrescimo
        '
        Me.lblTotalAcrescimo.Font = New System.Drawing.Font("Microsoft Sans Serif", 16.25!)
        Me.lblTotalAcrescimo.Location = New System.Drawing.Point(570, 131)
        Me.lblTotalAcrescimo.Name = "lblTotalAcrescimo"
        Me.lblTotalAcrescimo.Size = New System.Drawing.Size(210, 26)
        Me.lblTotalAcrescimo.TabIndex = 48
        Me.lblTotalAcrescimo.Text = "lblTotalAcrescimo"
        Me.lblTotalAcrescimo.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblTotalDescontos
        '
        Me.lblTotalDescontos.Font = New System.Drawing.Font("Microsoft Sans Serif", 16.25!)
        Me.lblTotalDescontos.Location = New System.Drawing.Point(570, 102)
        Me.lblTotalDescontos.Name = "lblTotalDescontos"
        Me.lblTotalDescontos.Size = New System.Drawing.Size(210, 26)
        Me.lblTotalDescontos.TabIndex = 49
        Me.lblTotalDescontos.Text = "lblTotalDescontos"
        Me.lblTotalDescontos.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblValorLiquido
        '
        Me.lblValorLiquido.Font = New System.Drawing.Font("Microsoft Sans Serif", 22.0!, System.Drawing.FontStyle.Bold)
        Me.lblValorLiquido.Location = New System.Drawing.Point(113, 1)
        Me.lblValorLiquido.Name = "lblValorLiquido"
        Me.lblValorLiquido.Size = New System.Drawing.Size(209, 33)
        Me.lblValorLiquido.TabIndex = 50
        Me.lblValorLiquido.Text = "lblValorLiquido"
        Me.lblValorLiquido.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.Location = New System.Drawing.Point(-3, 10)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(73, 13)
        Me.Label4.TabIndex = 51
        Me.Label4.Text = "Valor Líquido:"
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label13.Location = New System.Drawing.Point(-3, 83)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(38, 13)
        Me.Label13.TabIndex = 54
        Me.Label13.Text = "Troco:"
        '
        'lblValorTroco
        '
        Me.lblValorTroco.Font = New System.Drawing.Font("Microsoft Sans Serif", 24.0!, System.Drawing.FontStyle.Bold)
        Me.lblValorTroco.Location = New System.Drawing.Point(116, 69)
        Me.lblValorTroco.Name = "lblValorTroco"
        Me.lblValorTroco.Size = New System.Drawing.Size(206, 36)
        Me.lblValorTroco.TabIndex = 55
        Me.lblValorTroco.Text = "lblValorTroco"
        Me.lblValorTroco.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'chkImprimirCarne
        '
        Me.chkImprimirCarne.AutoSize = True
        Me.chkImprimirCarne.Location = New System.Drawing.Point(3, 235)
        Me.chkImprimirCarne.Name = "chkImprimirCarne"
        Me.chkImprimirCarne.Size = New System.Drawing.Size(92, 17)
        Me.chkImprimirCarne.TabIndex = 61
        Me.chkImprimirCarne.Text = "Imprimir Carnê"
        Me.chkImprimirCarne.UseVisualStyleBackColor = True
        '
        'txtVendedores
        '
        Me.txtVendedores.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtVendedores.Location = New System.Drawing.Point(1, 178)
        Me.txtVendedores.Name = "txtVendedores"
        Me.txtVendedores.Size = New System.Drawing.Size(58, 20)
        Me.txtVendedores.TabIndex = 59
        '
        'Label16
        '
        Me.Label16.AutoSize = True
        Me.Label16.Location = New System.Drawing.Point(-2, 160)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(77, 13)
        Me.Label16.TabIndex = 56
        Me.Label16.Text = "Vendedor (F5):"
        '
        'cmbVendedores
        '
        Me.cmbVendedores.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.SuggestAppend
        Me.cmbVendedores.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.cmbVendedores.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmbVendedores.FormattingEnabled = True
        Me.cmbVendedores.Location = New System.Drawing.Point(65, 177)
        Me.cmbVendedores.Name = "cmbVendedores"
        Me.cmbVendedores.Size = New System.Drawing.Size(254, 21)
        Me.cmbVendedores.TabIndex = 60
        '
        'Label17
        '
        Me.Label17.AutoSize = True
        Me.Label17.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label17.Location = New System.Drawing.Point(-3, 99)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(73, 13)
        Me.Label17.TabIndex = 57
        Me.Label17.Text = "Observações:"
        '
        'txtObservacoes
        '
        Me.txtObservacoes.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtObservacoes.Location = New System.Drawing.Point(0, 115)
        Me.txtObservacoes.MaxLength = 200
        Me.txtObservacoes.Multiline = True
        Me.txtObservacoes.Name = "txtObservacoes"
        Me.txtObservacoes.Size = New System.Drawing.Size(320, 45)
        Me.txtObservacoes.TabIndex = 58
        '
        'btnFinalizaVenda
        '
        Me.btnFinalizaVenda.BackColor = System.Drawing.Color.LawnGreen
        Me.btnFinalizaVenda.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnFinalizaVenda.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Bold)
        Me.btnFinalizaVenda.Location = New System.Drawing.Point(172, 250)
        Me.btnFinalizaVenda.Name = "btnFinalizaVenda"
        Me.btnFinalizaVenda.Size = New System.Drawing.Size(147, 30)
        Me.btnFinalizaVenda.TabIndex = 62
        Me.btnFinalizaVenda.Text = "Finalizar (F2)"
        Me.btnFinalizaVenda.UseVisualStyleBackColor = False
        '
        'btnFormaPagamentoDinheiro
        '
        Me.btnFormaPagamentoDinheiro.BackColor = System.Drawing.Color.LawnGreen
        Me.btnFormaPagamentoDinheiro.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnFormaPagamentoDinheiro.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold)
        Me.btnFormaPagamentoDinheiro.Location = New System.Drawing.Point(0, 0)
        Me.btnFormaPagamentoDinheiro.Name = "btnFormaPagamentoDinheiro"
        Me.btnFormaPagamentoDinheiro.Size = New System.Drawing.Size(70, 42)
        Me.btnFormaPagamentoDinheiro.TabIndex = 63
        Me.btnFormaPagamentoDinheiro.Text = "Dinheiro (F6)"
        Me.btnFormaPagamentoDinheiro.UseVisualStyleBackColor = False
        '
        'btnFormaPagamentoAPrazo
        '
        Me.btnFormaPagamentoAPrazo.BackColor = System.Drawing.Color.Coral
        Me.btnFormaPagamentoAPrazo.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnFormaPagamentoAPrazo.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold)
        Me.btnFormaPagamentoAPrazo.Location = New System.Drawing.Point(142, 0)
        Me.btnFormaPagamentoAPrazo.Name = "btnFormaPagamentoAPrazo"
        Me.btnFormaPagamentoAPrazo.Size = New System.Drawing.Size(70, 42)
        Me.btnFormaPagamentoAPrazo.TabIndex = 64
        Me.btnFormaPagamentoAPrazo.Text = "A Prazo (F8)"
        Me.btnFormaPagamentoAPrazo.UseVisualStyleBackColor = False
        '
        'btnFormaPagamentoCartao
        '
        Me.btnFormaPagamentoCartao.BackColor = System.Drawing.SystemColors.MenuHighlight
        Me.btnFormaPagamentoCartao.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnFormaPagamentoCartao.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold)
        Me.btnFormaPagamentoCartao.Location = New System.Drawing.Point(71, 0)
        Me.btnFormaPagamentoCartao.Name = "btnFormaPagamentoCartao"
        Me.btnFormaPagamentoCartao.Size = New System.Drawing.Size(70, 42)
        Me.btnFormaPagamentoCartao.TabIndex = 65
        Me.btnFormaPagamentoCartao.Text = "Cartão (F7)"
        Me.btnFormaPagamentoCartao.UseVisualStyleBackColor = False
        '
        'dgwParcelas
        '
        Me.dgwParcelas.BackgroundColor = System.Drawing.SystemColors.ButtonFace
        Me.dgwParcelas.ColumnHeadersBorderStyle = System.Windows.Forms.DataGridViewHeaderBorderStyle.None
        DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle1.BackColor = System.Drawing.Color.SteelBlue
        DataGridViewCellStyle1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle1.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle1.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle1.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle1.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.dgwParcelas.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle1
        Me.dgwParcelas.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgwParcelas.GridColor = System.Drawing.Color.White
        Me.dgwParcelas.Location = New System.Drawing.Point(1, 48)
        Me.dgwParcelas.MultiSelect = False
        Me.dgwParcelas.Name = "dgwParcelas"
        Me.dgwParcelas.ReadOnly = True
        DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle2.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle2.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle2.SelectionBackColor = System.Drawing.Color.LawnGreen
        DataGridViewCellStyle2.SelectionForeColor = System.Drawing.Color.Black
        DataGridViewCellStyle2.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.dgwParcelas.RowHeadersDefaultCellStyle = DataGridViewCellStyle2
        Me.dgwParcelas.RowHeadersVisible = False
        Me.dgwParcelas.RowHeadersWidth = 51
        DataGridViewCellStyle3.BackColor = System.Drawing.Color.White
        DataGridViewCellStyle3.ForeColor = System.Drawing.Color.Black
        DataGridViewCellStyle3.SelectionBackColor = System.Drawing.Color.Silver
        DataGridViewCellStyle3.SelectionForeColor = System.Drawing.Color.Black
        Me.dgwParcelas.RowsDefaultCellStyle = DataGridViewCellStyle3
        Me.dgwParcelas.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dgwParcelas.Size = New System.Drawing.Size(426, 142)
        Me.dgwParcelas.TabIndex = 66
        '
        'txtNumeroAtendimento
        '
        Me.txtNumeroAtendimento.BackColor = System.Drawing.Color.SkyBlue
        Me.txtNumeroAtendimento.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtNumeroAtendimento.Font = New System.Drawing.Font("Microsoft Sans Serif", 16.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtNumeroAtendimento.Location = New System.Drawing.Point(123, 0)
        Me.txtNumeroAtendimento.Name = "txtNumeroAtendimento"
        Me.txtNumeroAtendimento.Size = New System.Drawing.Size(287, 32)
        Me.txtNumeroAtendimento.TabIndex = 70
        Me.txtNumeroAtendimento.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'lblNumeroAtendimento
        '
        Me.lblNumeroAtendimento.AutoSize = True
        Me.lblNumeroAtendimento.Location = New System.Drawing.Point(3, 8)
        Me.lblNumeroAtendimento.Name = "lblNumeroAtendimento"
        Me.lblNumeroAtendimento.Size = New System.Drawing.Size(109, 13)
        Me.lblNumeroAtendimento.TabIndex = 69
        Me.lblNumeroAtendimento.Text = "Número Atendimento:"
        '
        'pnlDescontoAcrescimo
        '
        Me.pnlDescontoAcrescimo.Controls.Add(Me.Label5)
        Me.pnlDescontoAcrescimo.Controls.Add(Me.txtDesconto)
        Me.pnlDescontoAcrescimo.Controls.Add(Me.txtDescontoPercentual)
        Me.pnlDescontoAcrescimo.Controls.Add(Me.txtAcrescimo)
        Me.pnlDescontoAcrescimo.Controls.Add(Me.Label15)
        Me.pnlDescontoAcrescimo.Controls.Add(Me.Label14)
        Me.pnlDescontoAcrescimo.Controls.Add(Me.txtAcrescimoPercentual)
        Me.pnlDescontoAcrescimo.Controls.Add(Me.Label3)
        Me.pnlDescontoAcrescimo.Location = New System.Drawing.Point(3, 103)
        Me.pnlDescontoAcrescimo.Name = "pnlDescontoAcrescimo"
        Me.pnlDescontoAcrescimo.Size = New System.Drawing.Size(423, 47)
        Me.pnlDescontoAcrescimo.TabIndex = 73
        '
        'btnFormaPagamentoCheque
        '
        Me.btnFormaPagamentoCheque.BackColor = System.Drawing.Color.Wheat
        Me.btnFormaPagamentoCheque.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnFormaPagamentoCheque.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold)
        Me.btnFormaPagamentoCheque.Location = New System.Drawing.Point(213, 0)
        Me.btnFormaPagamentoCheque.Name = "btnFormaPagamentoCheque"
        Me.btnFormaPagamentoCheque.Size = New System.Drawing.Size(70, 42)
        Me.btnFormaPagamentoCheque.TabIndex = 74
        Me.btnFormaPagamentoCheque.Text = "Cheque (F9)"
        Me.btnFormaPagamentoCheque.UseVisualStyleBackColor = False
        '
        'lblTotalDescPromocoes
        '
        Me.lblTotalDescPromocoes.Font = New System.Drawing.Font("Microsoft Sans Serif", 16.25!)
        Me.lblTotalDescPromocoes.Location = New System.Drawing.Point(570, 213)
        Me.lblTotalDescPromocoes.Name = "lblTotalDescPromocoes"
        Me.lblTotalDescPromocoes.Size = New System.Drawing.Size(210, 26)
        Me.lblTotalDescPromocoes.TabIndex = 76
        Me.lblTotalDescPromocoes.Text = "lblTotalDescPromocoes"
        Me.lblTotalDescPromocoes.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblDescontoPromocoes
        '
        Me.lblDescontoPromocoes.AutoSize = True
        Me.lblDescontoPromocoes.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblDescontoPromocoes.Location = New System.Drawing.Point(455, 219)
        Me.lblDescontoPromocoes.Name = "lblDescontoPromocoes"
        Me.lblDescontoPromocoes.Size = New System.Drawing.Size(94, 13)
        Me.lblDescontoPromocoes.TabIndex = 75
        Me.lblDescontoPromocoes.Text = "Desc. Promoções:"
        '
        'btnFormaPagamentoCreditoAdiantamento
        '
        Me.btnFormaPagamentoCreditoAdiantamento.BackColor = System.Drawing.Color.YellowGreen
        Me.btnFormaPagamentoCreditoAdiantamento.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnFormaPagamentoCreditoAdiantamento.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold)
        Me.btnFormaPagamentoCreditoAdiantamento.Location = New System.Drawing.Point(285, 0)
        Me.btnFormaPagamentoCreditoAdiantamento.Name = "btnFormaPagamentoCreditoAdiantamento"
        Me.btnFormaPagamentoCreditoAdiantamento.Size = New System.Drawing.Size(70, 42)
        Me.btnFormaPagamentoCreditoAdiantamento.TabIndex = 77
        Me.btnFormaPagamentoCreditoAdiantamento.Text = "Crédito (F10)"
        Me.btnFormaPagamentoCreditoAdiantamento.UseVisualStyleBackColor = False
        '
        'lblValorFreteResumo
        '
        Me.lblValorFreteResumo.AutoSize = True
        Me.lblValorFreteResumo.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblValorFreteResumo.Location = New System.Drawing.Point(455, 166)
        Me.lblValorFreteResumo.Name = "lblValorFreteResumo"
        Me.lblValorFreteResumo.Size = New System.Drawing.Size(61, 13)
        Me.lblValorFreteResumo.TabIndex = 78
        Me.lblValorFreteResumo.Text = "Valor Frete:"
        '
        'lblTotalFrete
        '
        Me.lblTotalFrete.Font = New System.Drawing.Font("Microsoft Sans Serif", 16.25!)
        Me.lblTotalFrete.Location = New System.Drawing.Point(570, 158)
        Me.lblTotalFrete.Name = "lblTotalFrete"
        Me.lblTotalFrete.Size = New System.Drawing.Size(210, 26)
        Me.lblTotalFrete.TabIndex = 79
        Me.lblTotalFrete.Text = "lblTotalFrete"
        Me.lblTotalFrete.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'pnlTotais
        '
        Me.pnlTotais.Controls.Add(Me.chkImprimirTicketTroca)
        Me.pnlTotais.Controls.Add(Me.Label8)
        Me.pnlTotais.Controls.Add(Me.lblFalta)
        Me.pnlTotais.Controls.Add(Me.chkEnviarEmail)
        Me.pnlTotais.Controls.Add(Me.lblValorLiquido)
        Me.pnlTotais.Controls.Add(Me.Label4)
        Me.pnlTotais.Controls.Add(Me.lblValorTroco)
        Me.pnlTotais.Controls.Add(Me.pnlSolicitarVendedorAuxiliar)
        Me.pnlTotais.Controls.Add(Me.Label13)
        Me.pnlTotais.Controls.Add(Me.txtObservacoes)
        Me.pnlTotais.Controls.Add(Me.Label17)
        Me.pnlTotais.Controls.Add(Me.cmbVendedores)
        Me.pnlTotais.Controls.Add(Me.Label16)
        Me.pnlTotais.Controls.Add(Me.txtVendedores)
        Me.pnlTotais.Controls.Add(Me.chkImprimirCarne)
        Me.pnlTotais.Controls.Add(Me.btnFinalizaVenda)
        Me.pnlTotais.Location = New System.Drawing.Point(458, 239)
        Me.pnlTotais.Name = "pnlTotais"
        Me.pnlTotais.Size = New System.Drawing.Size(322, 284)
        Me.pnlTotais.TabIndex = 80
        '
        'chkImprimirTicketTroca
        '
        Me.chkImprimirTicketTroca.AutoSize = True
        Me.chkImprimirTicketTroca.Location = New System.Drawing.Point(3, 252)
        Me.chkImprimirTicketTroca.Name = "chkImprimirTicketTroca"
        Me.chkImprimirTicketTroca.Size = New System.Drawing.Size(125, 17)
        Me.chkImprimirTicketTroca.TabIndex = 75
        Me.chkImprimirTicketTroca.Text = "Imprimir Ticket Troca"
        Me.chkImprimirTicketTroca.UseVisualStyleBackColor = True
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label8.Location = New System.Drawing.Point(-3, 47)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(33, 13)
        Me.Label8.TabIndex = 74
        Me.Label8.Text = "Falta:"
        '
        'lblFalta
        '
        Me.lblFalta.Font = New System.Drawing.Font("Microsoft Sans Serif", 22.0!, System.Drawing.FontStyle.Bold)
        Me.lblFalta.Location = New System.Drawing.Point(113, 34)
        Me.lblFalta.Name = "lblFalta"
        Me.lblFalta.Size = New System.Drawing.Size(209, 33)
        Me.lblFalta.TabIndex = 73
        Me.lblFalta.Text = "lblFalta"
        Me.lblFalta.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'chkEnviarEmail
        '
        Me.chkEnviarEmail.AutoSize = True
        Me.chkEnviarEmail.Location = New System.Drawing.Point(3, 268)
        Me.chkEnviarEmail.Name = "chkEnviarEmail"
        Me.chkEnviarEmail.Size = New System.Drawing.Size(87, 17)
        Me.chkEnviarEmail.TabIndex = 72
        Me.chkEnviarEmail.Text = "Enviar E-mail"
        Me.chkEnviarEmail.UseVisualStyleBackColor = True
        '
        'pnlSolicitarVendedorAuxiliar
        '
        Me.pnlSolicitarVendedorAuxiliar.Controls.Add(Me.txtVendedorAuxiliar)
        Me.pnlSolicitarVendedorAuxiliar.Controls.Add(Me.lblVendedorAuxiliar)
        Me.pnlSolicitarVendedorAuxiliar.Controls.Add(Me.cmbVendedoresAuxiliar)
        Me.pnlSolicitarVendedorAuxiliar.Location = New System.Drawing.Point(0, 198)
        Me.pnlSolicitarVendedorAuxiliar.Margin = New System.Windows.Forms.Padding(2)
        Me.pnlSolicitarVendedorAuxiliar.Name = "pnlSolicitarVendedorAuxiliar"
        Me.pnlSolicitarVendedorAuxiliar.Size = New System.Drawing.Size(319, 37)
        Me.pnlSolicitarVendedorAuxiliar.TabIndex = 93
        Me.pnlSolicitarVendedorAuxiliar.Visible = False
        '
        'txtVendedorAuxiliar
        '
        Me.txtVendedorAuxiliar.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtVendedorAuxiliar.Location = New System.Drawing.Point(1, 15)
        Me.txtVendedorAuxiliar.Name = "txtVendedorAuxiliar"
        Me.txtVendedorAuxiliar.Size = New System.Drawing.Size(58, 20)
        Me.txtVendedorAuxiliar.TabIndex = 98
        '
        'lblVendedorAuxiliar
        '
        Me.lblVendedorAuxiliar.AutoSize = True
        Me.lblVendedorAuxiliar.Location = New System.Drawing.Point(1, 2)
        Me.lblVendedorAuxiliar.Name = "lblVendedorAuxiliar"
        Me.lblVendedorAuxiliar.Size = New System.Drawing.Size(119, 13)
        Me.lblVendedorAuxiliar.TabIndex = 94
        Me.lblVendedorAuxiliar.Text = "Vendedor Auxiliar (F11):"
        '
        'cmbVendedoresAuxiliar
        '
        Me.cmbVendedoresAuxiliar.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.SuggestAppend
        Me.cmbVendedoresAuxiliar.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.cmbVendedoresAuxiliar.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmbVendedoresAuxiliar.FormattingEnabled = True
        Me.cmbVendedoresAuxiliar.Location = New System.Drawing.Point(68, 15)
        Me.cmbVendedoresAuxiliar.Name = "cmbVendedoresAuxiliar"
        Me.cmbVendedoresAuxiliar.Size = New System.Drawing.Size(253, 21)
        Me.cmbVendedoresAuxiliar.TabIndex = 99
        '
        'pnlFormasPagamentos
        '
        Me.pnlFormasPagamentos.Controls.Add(Me.btnFormaPagamentoValePresente)
        Me.pnlFormasPagamentos.Controls.Add(Me.btnFormaPagamentoDinheiro)
        Me.pnlFormasPagamentos.Controls.Add(Me.btnFormaPagamentoAPrazo)
        Me.pnlFormasPagamentos.Controls.Add(Me.btnFormaPagamentoCartao)
        Me.pnlFormasPagamentos.Controls.Add(Me.btnFormaPagamentoCheque)
        Me.pnlFormasPagamentos.Controls.Add(Me.btnFormaPagamentoCreditoAdiantamento)
        Me.pnlFormasPagamentos.Controls.Add(Me.dgwParcelas)
        Me.pnlFormasPagamentos.Location = New System.Drawing.Point(3, 275)
        Me.pnlFormasPagamentos.Name = "pnlFormasPagamentos"
        Me.pnlFormasPagamentos.Size = New System.Drawing.Size(430, 190)
        Me.pnlFormasPagamentos.TabIndex = 81
        '
        'btnFormaPagamentoValePresente
        '
        Me.btnFormaPagamentoValePresente.BackColor = System.Drawing.Color.PaleVioletRed
        Me.btnFormaPagamentoValePresente.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnFormaPagamentoValePresente.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold)
        Me.btnFormaPagamentoValePresente.Location = New System.Drawing.Point(357, 0)
        Me.btnFormaPagamentoValePresente.Name = "btnFormaPagamentoValePresente"
        Me.btnFormaPagamentoValePresente.Size = New System.Drawing.Size(70, 42)
        Me.btnFormaPagamentoValePresente.TabIndex = 78
        Me.btnFormaPagamentoValePresente.Text = "Presente (F12)"
        Me.btnFormaPagamentoValePresente.UseVisualStyleBackColor = False
        '
        'pnlFrete
        '
        Me.pnlFrete.Controls.Add(Me.txtTransportador)
        Me.pnlFrete.Controls.Add(Me.lblTransportador)
        Me.pnlFrete.Controls.Add(Me.txtValorFrete)
        Me.pnlFrete.Controls.Add(Me.lblValorFrete)
        Me.pnlFrete.Location = New System.Drawing.Point(3, 156)
        Me.pnlFrete.Name = "pnlFrete"
        Me.pnlFrete.Size = New System.Drawing.Size(423, 52)
        Me.pnlFrete.TabIndex = 84
        '
        'txtTransportador
        '
        Me.txtTransportador.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtTransportador.Location = New System.Drawing.Point(121, 30)
        Me.txtTransportador.Name = "txtTransportador"
        Me.txtTransportador.Size = New System.Drawing.Size(287, 20)
        Me.txtTransportador.TabIndex = 84
        '
        'lblTransportador
        '
        Me.lblTransportador.AutoSize = True
        Me.lblTransportador.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTransportador.Location = New System.Drawing.Point(3, 30)
        Me.lblTransportador.Name = "lblTransportador"
        Me.lblTransportador.Size = New System.Drawing.Size(76, 13)
        Me.lblTransportador.TabIndex = 83
        Me.lblTransportador.Text = "Transportador:"
        '
        'txtValorFrete
        '
        Me.txtValorFrete.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtValorFrete.Location = New System.Drawing.Point(121, 3)
        Me.txtValorFrete.Name = "txtValorFrete"
        Me.txtValorFrete.Size = New System.Drawing.Size(100, 20)
        Me.txtValorFrete.TabIndex = 44
        Me.txtValorFrete.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'lblValorFrete
        '
        Me.lblValorFrete.AutoSize = True
        Me.lblValorFrete.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblValorFrete.Location = New System.Drawing.Point(3, 5)
        Me.lblValorFrete.Name = "lblValorFrete"
        Me.lblValorFrete.Size = New System.Drawing.Size(61, 13)
        Me.lblValorFrete.TabIndex = 43
        Me.lblValorFrete.Text = "Valor Frete:"
        '
        'pnlNumeroAtendimento
        '
        Me.pnlNumeroAtendimento.Controls.Add(Me.lblNumeroAtendimento)
        Me.pnlNumeroAtendimento.Controls.Add(Me.txtNumeroAtendimento)
        Me.pnlNumeroAtendimento.Location = New System.Drawing.Point(3, 3)
        Me.pnlNumeroAtendimento.Name = "pnlNumeroAtendimento"
        Me.pnlNumeroAtendimento.Size = New System.Drawing.Size(423, 35)
        Me.pnlNumeroAtendimento.TabIndex = 87
        '
        'pnlNatureza
        '
        Me.pnlNatureza.Controls.Add(Me.lblNaturezaOperacao)
        Me.pnlNatureza.Controls.Add(Me.cmbNatureza)
        Me.pnlNatureza.Controls.Add(Me.txtNatureza)
        Me.pnlNatureza.Location = New System.Drawing.Point(3, 44)
        Me.pnlNatureza.Name = "pnlNatureza"
        Me.pnlNatureza.Size = New System.Drawing.Size(423, 25)
        Me.pnlNatureza.TabIndex = 88
        '
        'flpFormasPagamento
        '
        Me.flpFormasPagamento.Controls.Add(Me.pnlNumeroAtendimento)
        Me.flpFormasPagamento.Controls.Add(Me.pnlNatureza)
        Me.flpFormasPagamento.Controls.Add(Me.pnlIDValePresente)
        Me.flpFormasPagamento.Controls.Add(Me.pnlDescontoAcrescimo)
        Me.flpFormasPagamento.Controls.Add(Me.pnlFrete)
        Me.flpFormasPagamento.Controls.Add(Me.pnlBanco)
        Me.flpFormasPagamento.Controls.Add(Me.pnlCondicaoPagamento)
        Me.flpFormasPagamento.Controls.Add(Me.pnlFormasPagamentos)
        Me.flpFormasPagamento.FlowDirection = System.Windows.Forms.FlowDirection.TopDown
        Me.flpFormasPagamento.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.flpFormasPagamento.Location = New System.Drawing.Point(7, 74)
        Me.flpFormasPagamento.Margin = New System.Windows.Forms.Padding(0)
        Me.flpFormasPagamento.Name = "flpFormasPagamento"
        Me.flpFormasPagamento.Size = New System.Drawing.Size(441, 468)
        Me.flpFormasPagamento.TabIndex = 89
        '
        'pnlIDValePresente
        '
        Me.pnlIDValePresente.Controls.Add(Me.lblIDValePresente)
        Me.pnlIDValePresente.Controls.Add(Me.txtIDValePresente)
        Me.pnlIDValePresente.Location = New System.Drawing.Point(3, 75)
        Me.pnlIDValePresente.Name = "pnlIDValePresente"
        Me.pnlIDValePresente.Size = New System.Drawing.Size(380, 22)
        Me.pnlIDValePresente.TabIndex = 91
        '
        'lblIDValePresente
        '
        Me.lblIDValePresente.AutoSize = True
        Me.lblIDValePresente.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblIDValePresente.Location = New System.Drawing.Point(3, 2)
        Me.lblIDValePresente.Name = "lblIDValePresente"
        Me.lblIDValePresente.Size = New System.Drawing.Size(105, 13)
        Me.lblIDValePresente.TabIndex = 85
        Me.lblIDValePresente.Text = "ID do Vale Presente:"
        '
        'txtIDValePresente
        '
        Me.txtIDValePresente.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtIDValePresente.Location = New System.Drawing.Point(121, 0)
        Me.txtIDValePresente.MaxLength = 20
        Me.txtIDValePresente.Name = "txtIDValePresente"
        Me.txtIDValePresente.Size = New System.Drawing.Size(146, 20)
        Me.txtIDValePresente.TabIndex = 86
        '
        'pnlBanco
        '
        Me.pnlBanco.Controls.Add(Me.lblBancos)
        Me.pnlBanco.Controls.Add(Me.cmbCodBancos)
        Me.pnlBanco.Location = New System.Drawing.Point(3, 214)
        Me.pnlBanco.Name = "pnlBanco"
        Me.pnlBanco.Size = New System.Drawing.Size(380, 24)
        Me.pnlBanco.TabIndex = 90
        '
        'pnlCondicaoPagamento
        '
        Me.pnlCondicaoPagamento.Controls.Add(Me.lblCondicaoPagamento)
        Me.pnlCondicaoPagamento.Controls.Add(Me.cmbCodCondicaoPagamento)
        Me.pnlCondicaoPagamento.Location = New System.Drawing.Point(3, 244)
        Me.pnlCondicaoPagamento.Name = "pnlCondicaoPagamento"
        Me.pnlCondicaoPagamento.Size = New System.Drawing.Size(380, 25)
        Me.pnlCondicaoPagamento.TabIndex = 92
        '
        'lblCondicaoPagamento
        '
        Me.lblCondicaoPagamento.AutoSize = True
        Me.lblCondicaoPagamento.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCondicaoPagamento.Location = New System.Drawing.Point(3, 3)
        Me.lblCondicaoPagamento.Name = "lblCondicaoPagamento"
        Me.lblCondicaoPagamento.Size = New System.Drawing.Size(112, 13)
        Me.lblCondicaoPagamento.TabIndex = 42
        Me.lblCondicaoPagamento.Text = "Condição Pagamento:"
        '
        'cmbCodCondicaoPagamento
        '
        Me.cmbCodCondicaoPagamento.BackColor = System.Drawing.SystemColors.Window
        Me.cmbCodCondicaoPagamento.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmbCodCondicaoPagamento.FormattingEnabled = True
        Me.cmbCodCondicaoPagamento.Location = New System.Drawing.Point(121, 0)
        Me.cmbCodCondicaoPagamento.Name = "cmbCodCondicaoPagamento"
        Me.cmbCodCondicaoPagamento.Size = New System.Drawing.Size(223, 21)
        Me.cmbCodCondicaoPagamento.TabIndex = 43
        '
        'lblTotalImpostos
        '
        Me.lblTotalImpostos.Font = New System.Drawing.Font("Microsoft Sans Serif", 16.25!)
        Me.lblTotalImpostos.Location = New System.Drawing.Point(596, 187)
        Me.lblTotalImpostos.Name = "lblTotalImpostos"
        Me.lblTotalImpostos.Size = New System.Drawing.Size(184, 26)
        Me.lblTotalImpostos.TabIndex = 91
        Me.lblTotalImpostos.Text = "lblTotalImpostos"
        Me.lblTotalImpostos.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblImpostos
        '
        Me.lblImpostos.AutoSize = True
        Me.lblImpostos.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblImpostos.Location = New System.Drawing.Point(455, 193)
        Me.lblImpostos.Name = "lblImpostos"
        Me.lblImpostos.Size = New System.Drawing.Size(145, 13)
        Me.lblImpostos.TabIndex = 90
        Me.lblImpostos.Text = "Impostos/Outros Acréscimos:"
        '
        'frmVendaFechamento
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.ClientSize = New System.Drawing.Size(794, 526)
        Me.Controls.Add(Me.lblTotalDescontos)
        Me.Controls.Add(Me.lblTotalImpostos)
        Me.Controls.Add(Me.lblImpostos)
        Me.Controls.Add(Me.flpFormasPagamento)
        Me.Controls.Add(Me.pnlTotais)
        Me.Controls.Add(Me.lblTotalFrete)
        Me.Controls.Add(Me.lblValorFreteResumo)
        Me.Controls.Add(Me.lblTotalDescPromocoes)
        Me.Controls.Add(Me.lblDescontoPromocoes)
        Me.Controls.Add(Me.lblTotalAcrescimo)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.lblValorTotalVenda)
        Me.Controls.Add(Me.Label11)
        Me.Controls.Add(Me.gpbCliente)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.KeyPreview = True
        Me.Name = "frmVendaFechamento"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Venda Fechamento"
        Me.gpbCliente.ResumeLayout(False)
        Me.gpbCliente.PerformLayout()
        CType(Me.picPosicaoFinanceira, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picStatusCliente, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dgwParcelas, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlDescontoAcrescimo.ResumeLayout(False)
        Me.pnlDescontoAcrescimo.PerformLayout()
        Me.pnlTotais.ResumeLayout(False)
        Me.pnlTotais.PerformLayout()
        Me.pnlSolicitarVendedorAuxiliar.ResumeLayout(False)
        Me.pnlSolicitarVendedorAuxiliar.PerformLayout()
        Me.pnlFormasPagamentos.ResumeLayout(False)
        Me.pnlFrete.ResumeLayout(False)
        Me.pnlFrete.PerformLayout()
        Me.pnlNumeroAtendimento.ResumeLayout(False)
        Me.pnlNumeroAtendimento.PerformLayout()
        Me.pnlNatureza.ResumeLayout(False)
        Me.pnlNatureza.PerformLayout()
        Me.flpFormasPagamento.ResumeLayout(False)
        Me.pnlIDValePresente.ResumeLayout(False)
        Me.pnlIDValePresente.PerformLayout()
        Me.pnlBanco.ResumeLayout(False)
        Me.pnlBanco.PerformLayout()
        Me.pnlCondicaoPagamento.ResumeLayout(False)
        Me.pnlCondicaoPagamento.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
