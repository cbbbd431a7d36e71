' Reads the saved PDV configuration from its serialized file and copies each setting into the
' settings form's text boxes, check boxes, radio groups and combos. Combos are filled first
' (payment conditions, COM ports, serial options, known color names, printers, SAT models, carnê
' layouts), and only then is the stored value selected, so filling must come before selecting.
' Most radio groups are cleared before a stored code checks one of them, and blank numeric serial
' settings fall back to fixed defaults. Small private wrappers at the end forward the color and
' combo helpers to modiPDV so the loader can call them unqualified.
Imports Jalritor.ERP.PDV.modiPDV
Imports Jalritor.ERP.PDV.Entidades
Imports Jalritor.ERP.PDV.Entidades.Enumerados
Imports Jalritor.Util.Forms.Balanca
Imports Jalritor.Util.Forms.Balanca.Enumerados
Imports Jalritor.Util.Forms.Validacao

Partial Public Class frmConfiguracoes
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Fills the form in one pass from a freshly deserialized Configuracoes object, so whatever the
    ''' user last typed in the form is overwritten by the file's values.
    ''' </summary>
    Private Sub CarregaConfiguracoes()

        Dim bl_Status = True

        ' The form and button colors come from modiPDV through the wrappers below, not from the
        ' Configuracao object loaded next, so they are applied before the file is read.
        Me.BackColor = Cor1()
        btnOK.BackColor = Cor3()
        btnCancelar.BackColor = Cor3()
        btnGeraArquivoBalanca.BackColor = Cor3()
        ' A new, empty instance is handed to Deserialize, which fills it from the file at
        ' pathArquivo.Configuracao; every control assignment below reads from this one object.
        Dim Configuracao = New Jalritor.ERP.PDV.Entidades.Configuracoes
        Serializacao(Of Jalritor.ERP.PDV.Entidades.Configuracoes).Deserialize(Configuracao, pathArquivo.Configuracao)

        '  Sistema
        txtCodEmpresas.Text = Configuracao.CodEmpresas
        txtCodTerminal.Text = Configuracao.CodTerminal
        txtSenha.Text = Configuracao.Senha
        txtVersao.Text = Configuracao.Versao
        chkAtualizarBanco.Checked = Configuracao.AtualizarBanco
        txtMensagemCupom.Text = Configuracao.MensagemCupom
        txtMensagemPDV.Text = Configuracao.MensagemPDV

        ' The condition combo must be filled, with a blank entry because of True, before
        ' MostraCombo can select the stored CondicaoPadrao in it.
        MontaComboCondicaoPagamento(cmbCodCondicoes, True)
        MostraCombo(cmbCodCondicoes, Configuracao.CondicaoPadrao, True)

        ' Balança
        Util.Forms.ComboBoxHelper.MontaComboPortaCom(cmbPortaBalanca, False)
        Util.Forms.ComboBoxHelper.MontaComboOpcaoBalanca(cmbBitsDados, ConfiguracaoBalanca.BitsDados, False)
        Util.Forms.ComboBoxHelper.MontaComboOpcaoBalanca(cmbBitsParada, ConfiguracaoBalanca.BitsParada, False)
        Util.Forms.ComboBoxHelper.MontaComboOpcaoBalanca(cmbParidade, ConfiguracaoBalanca.Paridade, False)
        Util.Forms.ComboBoxHelper.MontaComboOpcaoBalanca(cmbTaxaTransmissao, ConfiguracaoBalanca.TaxaTransmissao, False)
        Util.Forms.ComboBoxHelper.MontaComboOpcaoBalanca(cmbFluxo, ConfiguracaoBalanca.Fluxo, False)

        ' PDV
        rbtPreVendaNunca.Checked = False
        rbtPreVendaSempre.Checked = False
        rbtPreVendaPerguntar.Checked = True

        Select Case Configuracao.PreVenda
            Case 0
                rbtPreVendaNunca.Checked = True
            Case 1
                rbtPreVendaSempre.Checked = True
            Case 2
                rbtPreVendaPerguntar.Checked = True
        End Select

        ' Only the exact value "A" means automatic inclusion; any other value, including an empty
        ' one, selects manual inclusion.
        If Configuracao.InclusaoProdutoVenda = "A" Then
            rbtinclusaoProdutoAutomatico.Checked = True
            rbtInclusaoProdutoManual.Checked = False
        Else
            rbtinclusaoProdutoAutomatico.Checked = False
            rbtInclusaoProdutoManual.Checked = True
        End If

        chkTelaInteira.Checked = Configuracao.TelaInteira
        chkSolicitarLoginCancelarPreVenda.Checked = Configuracao.SolicitarLoginCancelarPreVenda
        chkSolicitarLoginCancelarItemVenda.Checked = Configuracao.SolicitarLoginCancelarItemVenda
        chkUsarPesquisaReferencia.Checked = Configuracao.UsarPesquisaReferencia
        chkUsarControleEntrega.Checked = Configuracao.UsarControleEntrega
        chkUsarControleConferencia.Checked = Configuracao.UsarControleConferencia
        chkUsarNumeroAtendimento.Checked = Configuracao.UsarNumeroAtendimento
        chkSolicitarDescontoAcrescimo.Checked = Configuracao.SolicitarDescontoAcrescimoItem
        chkValidarDescontoMaximoPrecoMinimoAdicionarProdutoVenda.Checked = Configuracao.ValidarDescontoMaximoPrecoMinimoAdicionarProdutoVenda
        chkSolicitarValorFrete.Checked = Configuracao.SolicitarValorFrete
        chkSolicitarBancoFinalizarVenda.Checked = Configuracao.SolicitarBancoFinalizarVenda
        chkSolicitarObservacaoProduto.Checked = Configuracao.SolicitarObservacoesProduto
        chkAbrirGavetaFinalizaVenda.Checked = Configuracao.AbriGavetaFinalizaVeda
        chkAbrirEntregaMercFinalizarVenda.Checked = Configuracao.AbrirEntregaMercFinalizarVenda
        chkSolicitarVendedorAuxiliar.Checked = Configuracao.SolicitarVendedorAuxiliar
        chkPermiteAlterarPreco.Checked = Configuracao.PermiteAlteracaoPrecos
        chkMostrarImagensProdutos.Checked = Configuracao.MostrarImagensProdutos
        chkMostrarReferencia.Checked = Configuracao.MostrarReferencia
        chkMostrarMarca.Checked = Configuracao.MostrarMarca
        chkMostrarEstoqueDisponivel.Checked = Configuracao.MostrarEstoqueDisponivel
        chkMostrarProdutosSemEstoque.Checked = Configuracao.MostrarProdutosSemEstoque
        chkBloquearVendaEstoqueNegativo.Checked = Configuracao.BloquearVendaEstoqueNegativo
        chkBloquearExclusaoPreVenda.Checked = Configuracao.BloquearExclusaoPreVenda
        chkBloquearCancelamentoCupom.Checked = Configuracao.BloquearCancelamentoCupom
        chkImprimePreVenda.Checked = Configuracao.ImprimirPreVenda
        chkImprimirComprovanteVenda.Checked = Configuracao.ImprimirComprovanteVenda
        chkImprimirOrdemEntrega.Checked = Configuracao.ImprimirOrdemEntrega
        chkImprimirListagemConferencia.Checked = Configuracao.ImprimirListagemConferencia
        chkObrigarPreVendaFaturamento.Checked = Configuracao.ObrigarPreVendaFaturamento
        chkOcultarEstoque.Checked = Configuracao.OcultarEstoque
        chkNaoBloquearVendaClienteTitulosAtrasados.Checked = Configuracao.NaoBloquearVendaClienteTitulosAtrasados
        chkSolicitarSenhaLiberacaoPreco.Checked = Configuracao.SolicitarSenhaLiberacaoPreco
        chkSolicitarTabelaPreco.Checked = Configuracao.SolicitarTabelaPreco
        chkAgruparProdutosIguais.Checked = Configuracao.AgruparProdutosIguais
        chkLerProdutoCodigoGeradoBalanca.Checked = Configuracao.LerProdutoCodigoGeradoBalanca
        chkSolicitarEnvioCpfSefaz.Checked = Configuracao.SolicitarEnvioCpfSefaz
        chkSolicitarCpfCnpjConsumidorFinalVenda.Checked = Configuracao.SolicitarCpfCnpjConsumidorFinalVenda
        chkBloquearExclusaoItensVenda.Checked = Configuracao.BloquearExclusaoItensPreVenda
        chkCalcularImpostos.Checked = Configuracao.CalcularImpostos
        chkMostrarDescontoPromocaoItem.Checked = Configuracao.MostrarDescontoPromocaoItem

        ' This group is not reset first, so a ModeloImpressora matching none of the three cases
        ' leaves the radios as they already were.
        Select Case Configuracao.ModeloImpressora
            Case Jalritor.NF_e.ModeloImpressora_NFCE.SemImpressora
                rbtSemImpressora.Checked = True
            Case Jalritor.NF_e.ModeloImpressora_NFCE.PDF
                rbtEmPDF.Checked = True
            Case Jalritor.NF_e.ModeloImpressora_NFCE.ImpressoraTermicaWindows
                rbtImpressoraWindows.Checked = True
        End Select
        ' Called only after the printer model radio has been set from the configuration.
        MostraComboImpressora()

        txtCodClientesConsumidorFinal.Text = Configuracao.CodClientesConsumidorFinal
        txtCodVendedorPadrao.Text = Configuracao.CodVendedorPadrao
        txtCodNaturezaOperacaoPadrao.Text = Configuracao.CodNaturezaOperacaoPadrao
        txtCodNaturezaOperacaoPadrao2.Text = Configuracao.CodNaturezaOperacaoPadrao2
        txtSerie.Text = Configuracao.Serie
        txtSerie2.Text = Configuracao.Serie2
        txtCodBancosPadrao.Text = Configuracao.CodBancosPadrao
        txtDescontoPadraoGeral.Text = Configuracao.DescontoPadraoGeral
        txtQuantidadePadrao.Text = Configuracao.QuantidadePadrao
        txtCodtabelaPreco.Text = Configuracao.CodTabelaPreco
        txtCodtabelaPreco2.Text = Configuracao.CodTabelaPreco2
        txtCodtabelaPreco3.Text = Configuracao.CodTabelaPreco3
        txtCodOrdensServicosStatus.Text = Configuracao.CodOrdensServicosStatus

        txtCasasDecimaisTotalItem.Text = Configuracao.CasasDecimaisTotalItem
        txtNumeroViasNFCe.Text = Configuracao.NumeroViasNFCe
        txtNumeroViasCompVenda.Text = Configuracao.NumeroViasCompVenda
        txtPercentualDescontoMaximoDinheiro.Text = Configuracao.PercentualDescontoMaximoDinheiro
        txtPercentualDescontoFormaPagamentoDinheiro.Text = Configuracao.PercentualDescontoFormaPagamentoDinheiro
        txtPercentualDescontoFormaPagamentoCheque.Text = Configuracao.PercentualDescontoFormaPagamentoCheque

        ' All four credit limit radios are cleared, so unlike the pre-sale group, a LimiteCredito
        ' outside 0 to 3 leaves none of them checked.
        rbtLimiteCreditoNaoControlar.Checked = False
        rbtLimiteCreditoAvisar.Checked = False
        rbtLimiteCreditoBloquear.Checked = False
        rbtLimiteCreditoBloquearLiberarSenha.Checked = False

        Select Case Configuracao.LimiteCredito
            Case 0
                rbtLimiteCreditoNaoControlar.Checked = True
            Case 1
                rbtLimiteCreditoAvisar.Checked = True
            Case 2
                rbtLimiteCreditoBloquear.Checked = True
            Case 3
                rbtLimiteCreditoBloquearLiberarSenha.Checked = True
        End Select

        rbtRedeOnLine.Checked = False
        rbtRedeOffLine.Checked = False

        ' Servidor shows the conferencia listing and the price release password options. Cliente
        ' hides both and also unchecks the password option, overriding the value loaded into it
        ' from the configuration above. For that reason this block must stay after that
        ' assignment.
        Select Case Configuracao.Rede
            Case Entidades.Enumerados.TipoRede.Servidor
                rbtRedeOnLine.Checked = True
                chkImprimirListagemConferencia.Visible = True
                chkSolicitarSenhaLiberacaoPreco.Visible = True
            Case Entidades.Enumerados.TipoRede.Cliente
                rbtRedeOffLine.Checked = True
                chkImprimirListagemConferencia.Visible = False
                chkSolicitarSenhaLiberacaoPreco.Checked = False
                chkSolicitarSenhaLiberacaoPreco.Visible = False
        End Select

        txtURLWEBService.Text = Configuracao.URLWebService
        txtNavegadorHTML.Text = Configuracao.NavegadorHTML
        txtLinkCadastroClientes.Text = Configuracao.LinkCadastroCliente
        txtServidorSQL.Text = Configuracao.ServidorSQL
        txtBaseDados.Text = Configuracao.BaseDados
        txtUsuarioSQL.Text = Configuracao.UsuarioSQL
        txtSenhaSQL.Text = Configuracao.SenhaSQL
        txtTempoSincronizacaoRec.Text = Configuracao.TempoSincronizacaoRecebimento
        txtTempoSincronizacaoEnv.Text = Configuracao.TempoSincronizacaoEnvio

        ' Modo de operacao
        CarregaNumeracoes()

        ' Tela

        ' Populando os combos com todas as cores do enumerador KnowColor
        cmbCor1.Items.AddRange(System.Enum.GetNames(GetType(System.Drawing.KnownColor)))
        cmbCor2.Items.AddRange(System.Enum.GetNames(GetType(System.Drawing.KnownColor)))
        cmbCor3.Items.AddRange(System.Enum.GetNames(GetType(System.Drawing.KnownColor)))
        cmbCor4.Items.AddRange(System.Enum.GetNames(GetType(System.Drawing.KnownColor)))
        cmbCor5.Items.AddRange(System.Enum.GetNames(GetType(System.Drawing.KnownColor)))

        MostraCombo(cmbCor1, Configuracao.Cor1, False)
        MostraCombo(cmbCor2, Configuracao.Cor2, False)
        MostraCombo(cmbCor3, Configuracao.Cor3, False)
        MostraCombo(cmbCor4, Configuracao.Cor4, False)
        MostraCombo(cmbCor5, Configuracao.Cor5, False)

        ' SelectedItem is read directly, so each combo must already hold a selection from the
        ' MostraCombo call above; Color.FromName turns the selected known color name back into a
        ' Color for the preview box.
        picCor1.BackColor = Color.FromName(cmbCor1.SelectedItem.ToString)
        picCor2.BackColor = Color.FromName(cmbCor2.SelectedItem.ToString)
        picCor3.BackColor = Color.FromName(cmbCor3.SelectedItem.ToString)
        picCor4.BackColor = Color.FromName(cmbCor4.SelectedItem.ToString)
        picCor5.BackColor = Color.FromName(cmbCor5.SelectedItem.ToString)

        txtLogomarca.Text = Configuracao.Logomarca
        txtFundo.Text = Configuracao.Fundo

        ' Etiquetas e Codigo de Barra
        txtBalancaPrefixo1.Text = Configuracao.BalancaPrefixo1
        txtBalancaPrefixo2.Text = Configuracao.BalancaPrefixo2
        txtBalancaPrefixo3.Text = Configuracao.BalancaPrefixo3
        txtBalancaCodigoProduto1.Text = Configuracao.BalancaCodigoProduto1
        txtBalancaCodigoProduto2.Text = Configuracao.BalancaCodigoProduto2
        txtBalancaCodigoProduto3.Text = Configuracao.BalancaCodigoProduto3
        txtBalancaPreco1.Text = Configuracao.BalancaPreco1
        txtBalancaPreco2.Text = Configuracao.BalancaPreco2
        txtBalancaPreco3.Text = Configuracao.BalancaPreco3
        txtBalancaCaminhoArquivo.Text = Configuracao.BalancaCaminhoArquivo

        ' Balança

        tlpDTR.SetToolTip(lblDTR, "Habilitar/Desabilitar o sinal de controle que indica se o terminal está pronto para " & Environment.NewLine & "realizar comunicações pela porta serial (Por padrão essa opção deve ser Habilitada).")
        tlpASCII.SetToolTip(lblASCII, "Habilitar/Desabilitar o protocolo de comunicação ASCII (Por padrão essa opção deve ser Habilitada).")

        ' Marcando o radioButton correspondente ao modelo de balanca usada:
        Select Case Configuracao.ModeloBalanca
            Case "0" : rbtOpcaoBalancaSemBalanca.Checked = True
            Case "1" : rbtOpcaoBalancaToledo8217.Checked = True
            Case "2" : rbtOpcaoBalancaToledoPrix3Plus.Checked = True
            Case "3" : rbtOpcaoBalancaUranoUDC.Checked = True
            Case "4" : rbtOpcaoBalancaElginDP30CK.Checked = True
        End Select

        ' Obtendo as configurações do objeto de configurações da porta serial
        If Not String.IsNullOrWhiteSpace(Configuracao.BalancaPorta) Then MostraCombo(cmbPortaBalanca, Configuracao.BalancaPorta, True)
        ' Como esses códigos são números, precisamos verificar se realmente possuem um valor válido atribuído, uma vez que
        ' Nothing, assim como a String Empty, não podem ser convertidos para númerico, e resultariam em uma exceção em tempo
        ' de execução.
        If Configuracao.BitsDadosBalanca <> Nothing Then
            MostraCombo(cmbBitsDados, Configuracao.BitsDadosBalanca, True)
        Else
            MostraCombo(cmbBitsDados, 8, True)
        End If
        If Configuracao.BitsParadaBalanca <> Nothing Then
            MostraCombo(cmbBitsParada, Configuracao.BitsParadaBalanca, True)
        Else
            MostraCombo(cmbBitsParada, 1, True)
        End If
        ' Flow control and parity have no fallback and are passed to MostraCombo exactly as
        ' stored.
        MostraCombo(cmbFluxo, Configuracao.FluxoBalanca, True)
        If Configuracao.TaxaTransmissaoBalanca <> Nothing Then
            MostraCombo(cmbTaxaTransmissao, Configuracao.TaxaTransmissaoBalanca, True)
        Else
            MostraCombo(cmbTaxaTransmissao, 9600, True)
        End If
        MostraCombo(cmbParidade, Configuracao.ParidadeBalanca, True)

        ' Both timeouts default to 500 when blank; the integer is converted implicitly to the text
        ' "500".
        If Configuracao.TempoLimiteLeituraBalanca <> Nothing Then
            txtTempoLimiteLeitura.Text = Configuracao.TempoLimiteLeituraBalanca
        Else
            txtTempoLimiteLeitura.Text = 500
        End If
        If Configuracao.TempoLimiteEscritaBalanca <> Nothing Then
            txtTempoLimiteEscrita.Text = Configuracao.TempoLimiteEscritaBalanca
        Else
            txtTempoLimiteEscrita.Text = 500
        End If

        ' Each checkbox simply mirrors its stored Boolean, True checked and False unchecked.
        If Configuracao.HabilitarDTRBalanca Then
            chkHabilitarDTR.Checked = True
        Else
            chkHabilitarDTR.Checked = False
        End If
        If Configuracao.CodificacaoASCIIBalanca Then
            chkCodificacaoASCII.Checked = True
        Else
            chkCodificacaoASCII.Checked = False
        End If

        '  Impressão de Carne
        chkGeraCarne.Checked = Configuracao.GeraCarne
        txtDescricaoEmpresa.Text = Configuracao.DescricaoEmpresa
        txtCarneMensagem.Text = Configuracao.CarneMensagem
        txtCarneTaxaJuros.Text = Configuracao.CarneTaxaJuros

        'TEF
        chkUtilizaTEF.Checked = Configuracao.UtilizaTef

        ' All five TEF radios are cleared so that only the stored TipoTEF can check one of them.
        rbtTipoTEFAccipiens.Checked = False
        rbtTipoTEFGeral.Checked = False
        rbtTipoTEFSitef.Checked = False
        rbtTipoTEFAuttarGetnet.Checked = False
        rbtTipoTEFLinx.Checked = False

        tlpInformacoesSubAdquirenciaTEF.SetToolTip(lblTlpInformacoesSubAdquirenciaTEF, "Informações para que seja possível identificar o estabelecimento em que a transação foi realizada. Verificar manual do Sitef para que as informações sejam informadas no padrão correto.")

        ' Each code from 0 to 4 checks its radio and calls PainelTEF with the same code. Any other
        ' value leaves every TEF radio unchecked and skips PainelTEF entirely.
        Select Case Configuracao.TipoTEF
            Case 0
                rbtTipoTEFAccipiens.Checked = True
                PainelTEF(0)
            Case 1
                rbtTipoTEFGeral.Checked = True
                PainelTEF(1)
            Case 2
                rbtTipoTEFSitef.Checked = True
                PainelTEF(2)
            Case 3
                rbtTipoTEFAuttarGetnet.Checked = True
                PainelTEF(3)
            Case 4
                rbtTipoTEFLinx.Checked = True
                PainelTEF(4)
        End Select

        txtDiretorioTEF.Text = Configuracao.DiretorioTEF
        txtInformacoesSubAdquirenciaTEF.Text = Configuracao.InformacoesSubAdquirenciaTEF
        txtIPServidorTEF.Text = Configuracao.IPServidorTef

        rbtTipoAmbienteTEFHomologacao.Checked = False
        rbtTipoAmbienteTEFProducao.Checked = False

        ' The Boolean chooses the environment: False means homologação and True means produção.
        ' Both radios were cleared just above, so exactly one ends up checked.
        Select Case Configuracao.TipoAmbienteTef
            Case False
                rbtTipoAmbienteTEFHomologacao.Checked = True
            Case True
                rbtTipoAmbienteTEFProducao.Checked = True
        End Select

        ' The printer list is loaded before Text is set, so the stored printer name can be matched
        ' against the installed printers now in the combo.
        modiPDV.CarregaComboImpressoras(cmbImpressoraNFCe)
        cmbImpressoraNFCe.Text = Configuracao.ImpressoraNFCe

        ' Informações do SAT:
        modiPDV.CarregaComboModeloSat(cmbModeloSat)
        cmbModeloSat.Text = Configuracao.ModeloSat
        txtCodigoAtivacaoSat.Text = Configuracao.CodigoAtivacaoSat
        txtAssinaturaAc.Text = Configuracao.AssinaturaAc
        txtVersaoLeiauteSAT.Text = Configuracao.VersaoLeiauteSat

        modiPDV.CarregaComboLayoutCarne(cmbLayout)
        ' SelectedIndex is set directly from the stored number. It must be -1 or lower than the
        ' number of layouts CarregaComboLayoutCarne added, or WinForms raises
        ' ArgumentOutOfRangeException.
        cmbLayout.SelectedIndex = Configuracao.LayoutCarne

    End Sub

    ' This file calls the MOD_PDV helpers unqualified, as on a module; here they run on modiPDV.
    Private Function Cor1() As Color
        Return modiPDV.Cor1()
    End Function
    Private Function Cor3() As Color
        Return modiPDV.Cor3()
    End Function
    ''' <summary>
    ''' Passes all three arguments through unchanged. SelectedValue defaults to True, so a call that
    ''' omits it behaves like one passing True, and the loader ignores the returned string.
    ''' </summary>
    Private Function MostraCombo(ByVal Combo As ComboBox, ByVal Valor As String, Optional ByVal SelectedValue As Boolean = True) As String
        Return modiPDV.MostraCombo(Combo, Valor, SelectedValue)
    End Function
    ''' <summary>
    ''' The blank option is off by default; the payment condition combo above explicitly asks for it
    ''' with True.
    ''' </summary>
    Private Sub MontaComboCondicaoPagamento(ByVal cmbCombo As ComboBox, Optional ByVal branco As Boolean = False)
        modiPDV.MontaComboCondicaoPagamento(cmbCombo, branco)
    End Sub

End Class
