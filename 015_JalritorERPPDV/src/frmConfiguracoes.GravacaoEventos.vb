' Code-behind of the settings screen: saving, the note numbering grid, colours, printer, TEF type,
' file pickers, the scale file and the SAT signature.
Partial Public Class frmConfiguracoes

#Region "Gravação"

    ''' <summary>
    ''' Writes every field of the screen back to Configuracao.xml (fields the screen does not show
    ''' keep their value) and closes the screen.
    ''' </summary>
    Private Sub GravarConfiguracoes()
        ' The stored file is read first and only the properties set below are overwritten on that
        ' object, so reading it back and then writing the whole object keeps every property this
        ' method does not touch.
        Dim Configuracao = New Jalritor.ERP.PDV.Entidades.Configuracoes
        Entidades.Serializacao(Of Jalritor.ERP.PDV.Entidades.Configuracoes).Deserialize(Configuracao, Entidades.Enumerados.pathArquivo.Configuracao)

        ' Numeric text goes through Val and then CInt. Val reads only the leading number, so
        ' "12abc" gives 12 and an empty box gives 0. CInt then rounds halves to the even integer,
        ' so "2.5" is saved as 2.
        Configuracao.CodEmpresas = CInt(Val(txtCodEmpresas.Text))
        Configuracao.CodTerminal = CInt(Val(txtCodTerminal.Text))
        Configuracao.Senha = txtSenha.Text
        Configuracao.Versao = txtVersao.Text
        Configuracao.AtualizarBanco = chkAtualizarBanco.Checked
        Configuracao.MensagemCupom = txtMensagemCupom.Text
        Configuracao.MensagemPDV = txtMensagemPDV.Text
        Configuracao.TelaInteira = chkTelaInteira.Checked
        Configuracao.SolicitarLoginCancelarPreVenda = chkSolicitarLoginCancelarPreVenda.Checked
        Configuracao.SolicitarLoginCancelarItemVenda = chkSolicitarLoginCancelarItemVenda.Checked
        Configuracao.UsarPesquisaReferencia = chkUsarPesquisaReferencia.Checked
        Configuracao.UsarControleEntrega = chkUsarControleEntrega.Checked
        Configuracao.UsarControleConferencia = chkUsarControleConferencia.Checked
        Configuracao.UsarNumeroAtendimento = chkUsarNumeroAtendimento.Checked
        Configuracao.SolicitarDescontoAcrescimoItem = chkSolicitarDescontoAcrescimo.Checked
        Configuracao.ValidarDescontoMaximoPrecoMinimoAdicionarProdutoVenda = chkValidarDescontoMaximoPrecoMinimoAdicionarProdutoVenda.Checked
        Configuracao.SolicitarValorFrete = chkSolicitarValorFrete.Checked
        Configuracao.SolicitarBancoFinalizarVenda = chkSolicitarBancoFinalizarVenda.Checked
        Configuracao.SolicitarObservacoesProduto = chkSolicitarObservacaoProduto.Checked
        Configuracao.AbriGavetaFinalizaVeda = chkAbrirGavetaFinalizaVenda.Checked
        Configuracao.AbrirEntregaMercFinalizarVenda = chkAbrirEntregaMercFinalizarVenda.Checked
        Configuracao.SolicitarVendedorAuxiliar = chkSolicitarVendedorAuxiliar.Checked
        Configuracao.PermiteAlteracaoPrecos = chkPermiteAlterarPreco.Checked
        Configuracao.MostrarImagensProdutos = chkMostrarImagensProdutos.Checked
        Configuracao.MostrarReferencia = chkMostrarReferencia.Checked
        Configuracao.MostrarMarca = chkMostrarMarca.Checked
        Configuracao.MostrarEstoqueDisponivel = chkMostrarEstoqueDisponivel.Checked
        Configuracao.MostrarProdutosSemEstoque = chkMostrarProdutosSemEstoque.Checked
        Configuracao.BloquearVendaEstoqueNegativo = chkBloquearVendaEstoqueNegativo.Checked
        Configuracao.BloquearExclusaoPreVenda = chkBloquearExclusaoPreVenda.Checked
        Configuracao.BloquearCancelamentoCupom = chkBloquearCancelamentoCupom.Checked
        Configuracao.ImprimirPreVenda = chkImprimePreVenda.Checked
        Configuracao.ImprimirComprovanteVenda = chkImprimirComprovanteVenda.Checked
        Configuracao.ImprimirOrdemEntrega = chkImprimirOrdemEntrega.Checked
        Configuracao.ImprimirListagemConferencia = chkImprimirListagemConferencia.Checked
        Configuracao.ObrigarPreVendaFaturamento = chkObrigarPreVendaFaturamento.Checked
        Configuracao.OcultarEstoque = chkOcultarEstoque.Checked
        Configuracao.NaoBloquearVendaClienteTitulosAtrasados = chkNaoBloquearVendaClienteTitulosAtrasados.Checked
        Configuracao.SolicitarSenhaLiberacaoPreco = chkSolicitarSenhaLiberacaoPreco.Checked
        Configuracao.SolicitarTabelaPreco = chkSolicitarTabelaPreco.Checked
        Configuracao.AgruparProdutosIguais = chkAgruparProdutosIguais.Checked
        Configuracao.LerProdutoCodigoGeradoBalanca = chkLerProdutoCodigoGeradoBalanca.Checked
        Configuracao.SolicitarEnvioCpfSefaz = chkSolicitarEnvioCpfSefaz.Checked
        Configuracao.SolicitarCpfCnpjConsumidorFinalVenda = chkSolicitarCpfCnpjConsumidorFinalVenda.Checked
        Configuracao.BloquearExclusaoItensPreVenda = chkBloquearExclusaoItensVenda.Checked
        Configuracao.CalcularImpostos = chkCalcularImpostos.Checked
        Configuracao.MostrarDescontoPromocaoItem = chkMostrarDescontoPromocaoItem.Checked
        Configuracao.CodClientesConsumidorFinal = CInt(Val(txtCodClientesConsumidorFinal.Text))
        Configuracao.CodVendedorPadrao = CInt(Val(txtCodVendedorPadrao.Text))
        Configuracao.CodNaturezaOperacaoPadrao = CInt(Val(txtCodNaturezaOperacaoPadrao.Text))
        Configuracao.CodNaturezaOperacaoPadrao2 = CInt(Val(txtCodNaturezaOperacaoPadrao2.Text))
        Configuracao.Serie = txtSerie.Text
        Configuracao.Serie2 = txtSerie2.Text
        Configuracao.CodBancosPadrao = CInt(Val(txtCodBancosPadrao.Text))
        ' These percentage and amount fields go through modiPDV.RetornaZero instead of
        ' CInt(Val(...)), so no integer rounding is applied to them here.
        Configuracao.DescontoPadraoGeral = modiPDV.RetornaZero(txtDescontoPadraoGeral.Text)
        Configuracao.QuantidadePadrao = CInt(Val(txtQuantidadePadrao.Text))
        Configuracao.CodTabelaPreco = CInt(Val(txtCodtabelaPreco.Text))
        Configuracao.CodTabelaPreco2 = CInt(Val(txtCodtabelaPreco2.Text))
        Configuracao.CodTabelaPreco3 = CInt(Val(txtCodtabelaPreco3.Text))
        Configuracao.CodOrdensServicosStatus = CInt(Val(txtCodOrdensServicosStatus.Text))
        Configuracao.CasasDecimaisTotalItem = CInt(Val(txtCasasDecimaisTotalItem.Text))
        Configuracao.NumeroViasNFCe = CInt(Val(txtNumeroViasNFCe.Text))
        Configuracao.NumeroViasCompVenda = CInt(Val(txtNumeroViasCompVenda.Text))
        Configuracao.PercentualDescontoMaximoDinheiro = modiPDV.RetornaZero(txtPercentualDescontoMaximoDinheiro.Text)
        Configuracao.PercentualDescontoFormaPagamentoDinheiro = modiPDV.RetornaZero(txtPercentualDescontoFormaPagamentoDinheiro.Text)
        Configuracao.PercentualDescontoFormaPagamentoCheque = modiPDV.RetornaZero(txtPercentualDescontoFormaPagamentoCheque.Text)
        Configuracao.URLWebService = txtURLWEBService.Text
        Configuracao.NavegadorHTML = txtNavegadorHTML.Text
        Configuracao.LinkCadastroCliente = txtLinkCadastroClientes.Text
        Configuracao.ServidorSQL = txtServidorSQL.Text
        Configuracao.BaseDados = txtBaseDados.Text
        Configuracao.UsuarioSQL = txtUsuarioSQL.Text
        Configuracao.SenhaSQL = txtSenhaSQL.Text
        Configuracao.TempoSincronizacaoRecebimento = CInt(Val(txtTempoSincronizacaoRec.Text))
        Configuracao.TempoSincronizacaoEnvio = CInt(Val(txtTempoSincronizacaoEnv.Text))
        Configuracao.Logomarca = txtLogomarca.Text
        Configuracao.Fundo = txtFundo.Text
        Configuracao.BalancaPrefixo1 = txtBalancaPrefixo1.Text
        Configuracao.BalancaPrefixo2 = txtBalancaPrefixo2.Text
        Configuracao.BalancaPrefixo3 = txtBalancaPrefixo3.Text
        Configuracao.BalancaCodigoProduto1 = txtBalancaCodigoProduto1.Text
        Configuracao.BalancaCodigoProduto2 = txtBalancaCodigoProduto2.Text
        Configuracao.BalancaCodigoProduto3 = txtBalancaCodigoProduto3.Text
        Configuracao.BalancaPreco1 = txtBalancaPreco1.Text
        Configuracao.BalancaPreco2 = txtBalancaPreco2.Text
        Configuracao.BalancaPreco3 = txtBalancaPreco3.Text
        Configuracao.BalancaCaminhoArquivo = txtBalancaCaminhoArquivo.Text
        Configuracao.TempoLimiteLeituraBalanca = CInt(Val(txtTempoLimiteLeitura.Text))
        Configuracao.TempoLimiteEscritaBalanca = CInt(Val(txtTempoLimiteEscrita.Text))
        Configuracao.GeraCarne = chkGeraCarne.Checked
        Configuracao.DescricaoEmpresa = txtDescricaoEmpresa.Text
        Configuracao.CarneMensagem = txtCarneMensagem.Text
        Configuracao.CarneTaxaJuros = modiPDV.RetornaZero(txtCarneTaxaJuros.Text)
        Configuracao.UtilizaTef = chkUtilizaTEF.Checked
        Configuracao.DiretorioTEF = txtDiretorioTEF.Text
        Configuracao.InformacoesSubAdquirenciaTEF = txtInformacoesSubAdquirenciaTEF.Text
        Configuracao.IPServidorTef = txtIPServidorTEF.Text
        Configuracao.CodigoAtivacaoSat = txtCodigoAtivacaoSat.Text
        Configuracao.AssinaturaAc = txtAssinaturaAc.Text
        Configuracao.VersaoLeiauteSat = txtVersaoLeiauteSAT.Text

        ' The condition is read from SelectedValue, the combo's value member, not from its visible
        ' text.
        Configuracao.CondicaoPadrao = CInt(modiPDV.RetornaZero(cmbCodCondicoes.SelectedValue))
        ' This mirrors the loader's 0/1/2 mapping. Never gives 0 and always gives 1. Ask, and a
        ' group with nothing checked, both give 2.
        Configuracao.PreVenda = If(rbtPreVendaNunca.Checked, 0, If(rbtPreVendaSempre.Checked, 1, 2))
        ' The loader treats anything but "A" as manual, so "M" round-trips as manual.
        Configuracao.InclusaoProdutoVenda = If(rbtinclusaoProdutoAutomatico.Checked, "A", "M")
        ' If none of the three printer radios is checked, ModeloImpressora keeps the value that
        ' was read from the file.
        If rbtSemImpressora.Checked Then Configuracao.ModeloImpressora = Jalritor.NF_e.ModeloImpressora_NFCE.SemImpressora
        If rbtEmPDF.Checked Then Configuracao.ModeloImpressora = Jalritor.NF_e.ModeloImpressora_NFCE.PDF
        If rbtImpressoraWindows.Checked Then Configuracao.ModeloImpressora = Jalritor.NF_e.ModeloImpressora_NFCE.ImpressoraTermicaWindows
        Configuracao.ImpressoraNFCe = cmbImpressoraNFCe.Text
        ' The loader clears all four options for a stored value outside 0..3. Saving that screen
        ' unchanged then writes 0, the "do not control" option.
        Configuracao.LimiteCredito = If(rbtLimiteCreditoAvisar.Checked, 1, If(rbtLimiteCreditoBloquear.Checked, 2, If(rbtLimiteCreditoBloquearLiberarSenha.Checked, 3, 0)))
        ' Only the offline radio saves Cliente. Online, or neither radio checked, saves Servidor.
        Configuracao.Rede = If(rbtRedeOffLine.Checked, Entidades.Enumerados.TipoRede.Cliente, Entidades.Enumerados.TipoRede.Servidor)
        ' The colour is saved as the combo text, a KnownColor name, which the loader looks up
        ' again with MostraCombo and Color.FromName.
        Configuracao.Cor1 = cmbCor1.Text
        Configuracao.Cor2 = cmbCor2.Text
        Configuracao.Cor3 = cmbCor3.Text
        Configuracao.Cor4 = cmbCor4.Text
        Configuracao.Cor5 = cmbCor5.Text
        ' No scale radio checked saves "0", the same code as the "no scale" option.
        Configuracao.ModeloBalanca = If(rbtOpcaoBalancaToledo8217.Checked, "1", If(rbtOpcaoBalancaToledoPrix3Plus.Checked, "2", If(rbtOpcaoBalancaUranoUDC.Checked, "3", If(rbtOpcaoBalancaElginDP30CK.Checked, "4", "0"))))
        Configuracao.BalancaPorta = modiPDV.RetornaBranco(cmbPortaBalanca.SelectedValue)
        ' A 0 saved for data bits, stop bits or baud rate is treated as missing by the loader's
        ' "<> Nothing" test, and the next load shows 8, 1 or 9600 instead.
        Configuracao.BitsDadosBalanca = CInt(modiPDV.RetornaZero(cmbBitsDados.SelectedValue))
        Configuracao.BitsParadaBalanca = CInt(modiPDV.RetornaZero(cmbBitsParada.SelectedValue))
        Configuracao.FluxoBalanca = CInt(modiPDV.RetornaZero(cmbFluxo.SelectedValue))
        Configuracao.TaxaTransmissaoBalanca = CInt(modiPDV.RetornaZero(cmbTaxaTransmissao.SelectedValue))
        Configuracao.ParidadeBalanca = CInt(modiPDV.RetornaZero(cmbParidade.SelectedValue))
        ' A timeout saved as 0 comes back as 500 on the next load.
        Configuracao.TempoLimiteLeituraBalanca = CInt(Val(txtTempoLimiteLeitura.Text))
        Configuracao.TempoLimiteEscritaBalanca = CInt(Val(txtTempoLimiteEscrita.Text))
        Configuracao.HabilitarDTRBalanca = chkHabilitarDTR.Checked
        Configuracao.CodificacaoASCIIBalanca = chkCodificacaoASCII.Checked
        ' With no TEF radio checked, 0 is saved, the same value as Accipiens.
        Configuracao.TipoTEF = If(rbtTipoTEFGeral.Checked, 1, If(rbtTipoTEFSitef.Checked, 2, If(rbtTipoTEFAuttarGetnet.Checked, 3, If(rbtTipoTEFLinx.Checked, 4, 0))))
        ' True saves production and False saves homologation, matching the loader's Select Case on
        ' this Boolean.
        Configuracao.TipoAmbienteTef = rbtTipoAmbienteTEFProducao.Checked
        Configuracao.ModeloSat = cmbModeloSat.Text
        ' Math.Max turns -1 (no layout selected) into 0. The loader uses this value directly as
        ' SelectedIndex, so it must never be saved below -1.
        Configuracao.LayoutCarne = Math.Max(cmbLayout.SelectedIndex, 0)

        ' The file is written before modiPDV.CarregaConfiguracoes runs. Swapping the two calls
        ' would run that load before the new values exist.
        modiPDV.SalvaConfiguracao(Configuracao)
        modiPDV.CarregaConfiguracoes()
        MessageBox.Show("Configurações gravadas com sucesso!", "Configurações", MessageBoxButtons.OK, MessageBoxIcon.Information)
        ' The OK button handler does not close the form, so this Close is what ends the screen
        ' after a save.
        Me.Close()
    End Sub

#End Region

#Region "Numeração das notas"

    Private Sub CarregaNumeracoes()
        ' isnull gives 0 as Numero for numberings that have no last number yet. The ORDER BY
        ' groups the grid rows by company, then model, then series.
        Dim numeracoes = modiPDV.PegaDataSetWS("SELECT Cod, CodEmpresas, Modelo, Serie, isnull(Numero, 0) AS Numero FROM TAB_ConfiguradorNumeracoes ORDER BY CodEmpresas, Modelo, Serie")
        ' If the query returns no DataSet or no table, the grid is bound to Nothing and shows no
        ' rows.
        Dim tabela = If(numeracoes IsNot Nothing AndAlso numeracoes.Tables.Count > 0, numeracoes.Tables(0), Nothing)
        dgwNumeracoes.AutoGenerateColumns = True
        dgwNumeracoes.DataSource = tabela
        ' The Cod column exists only when a table was bound. The row key stays hidden but remains
        ' readable by the cell click handler.
        If tabela IsNot Nothing Then dgwNumeracoes.Columns("Cod").Visible = False
        ' Each image column found is moved to the last display position in turn. After the loop
        ' they sit at the right edge in the order AtualizaNumero, Editar, Excluir.
        For Each coluna In {"AtualizaNumero", "Editar", "Excluir"}
            If dgwNumeracoes.Columns.Contains(coluna) Then dgwNumeracoes.Columns(coluna).DisplayIndex = dgwNumeracoes.Columns.Count - 1
        Next
        ' Clearing the hidden code ends any edit in progress, so the next add with an empty code
        ' (Val gives 0) inserts a new row.
        lblCodNumeracoes.Text = ""
        txtNumeracoesCodEmpresas.Text = ""
        txtNumeracoesModelo.Text = ""
        txtNumeracoesSerie.Text = ""
    End Sub

    ''' <summary>
    ''' Adds a numbering (company, model, series) or saves the one being edited.
    ''' </summary>
    Private Sub btnAdicionarNumeracoes_Click(sender As Object, e As EventArgs) Handles btnAdicionarNumeracoes.Click
        ' A company code that reads as 0, such as "" or "abc", is rejected, as is a blank model or
        ' series.
        If Val(txtNumeracoesCodEmpresas.Text) = 0 OrElse txtNumeracoesModelo.Text.Trim = "" OrElse txtNumeracoesSerie.Text.Trim = "" Then
            MessageBox.Show("Informe a empresa, o modelo e a série da numeração.", "Atenção!", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Exit Sub
        End If
        Dim cod As Integer = CInt(Val(lblCodNumeracoes.Text))
        ' When cod > 0 the row with that Cod is updated, otherwise a new row is inserted. The
        ' column list and the value list are paired by position.
        Mensagem = modiDB.GravaDados("TAB_ConfiguradorNumeracoes", cod > 0, cod, "", False, New ArrayList From {"CodEmpresas", "Modelo", "Serie"},
                                     New ArrayList From {CInt(Val(txtNumeracoesCodEmpresas.Text)), txtNumeracoesModelo.Text.Trim, txtNumeracoesSerie.Text.Trim}, "Cod", False, False, "", Nothing)
        ' The grid is reloaded whether or not an error came back, which also empties the input
        ' fields and the edit code.
        If modiPDV.VerificaErro(Mensagem) <> "" Then MessageBox.Show(Mensagem, "Atenção!", MessageBoxButtons.OK, MessageBoxIcon.Error)
        CarregaNumeracoes()
    End Sub

    ''' <summary>
    ''' The image columns of a numbering: set its last number, edit it, delete it.
    ''' </summary>
    Private Sub dgwNumeracoes_CellClick(sender As Object, e As DataGridViewCellEventArgs) Handles dgwNumeracoes.CellClick
        ' Clicks on the column header (row -1) or on the row header (column -1) are ignored.
        If e.RowIndex < 0 OrElse e.ColumnIndex < 0 Then Exit Sub
        Dim linha = dgwNumeracoes.Rows(e.RowIndex)
        Dim cod As Integer = linha.Cells("Cod").Value
        Select Case dgwNumeracoes.Columns(e.ColumnIndex).Name
            Case "AtualizaNumero"
                ' The prompt starts at the current number. Cancel returns "", and non-numeric
                ' input also leaves the row untouched.
                Dim numero = InputBox("Último número emitido:", "Numeração", linha.Cells("Numero").Value)
                If numero = "" OrElse Not Microsoft.VisualBasic.IsNumeric(numero) Then Exit Sub
                ' Only Numero is updated. CInt rounds a decimal entry, so "12.5" is stored as 12.
                Mensagem = modiDB.GravaDados("TAB_ConfiguradorNumeracoes", True, cod, "", False, New ArrayList From {"Numero"}, New ArrayList From {CInt(numero)}, "Cod", False, False, "", Nothing)
            Case "Editar"
                ' The row's Cod is kept in the label, so the next click on the add button updates
                ' this row instead of inserting one.
                lblCodNumeracoes.Text = cod
                txtNumeracoesCodEmpresas.Text = linha.Cells("CodEmpresas").Value
                txtNumeracoesModelo.Text = modiPDV.RetornaBranco(linha.Cells("Modelo").Value)
                txtNumeracoesSerie.Text = modiPDV.RetornaBranco(linha.Cells("Serie").Value)
                ' Exiting here skips the reload, which would otherwise clear the fields that were
                ' just filled.
                Exit Sub
            Case "Excluir"
                If MessageBox.Show("Excluir esta numeração?", "Atenção!", MessageBoxButtons.YesNo, MessageBoxIcon.Question) <> DialogResult.Yes Then Exit Sub
                ' The row is deleted by its Cod, passed as a SQL parameter and not joined into the
                ' text.
                Mensagem = modiDB.ExecutaSQLDBLocal("DELETE FROM TAB_ConfiguradorNumeracoes WHERE Cod = @Cod", New SqlClient.SqlParameter("@Cod", cod))
            ' Clicks on data columns do nothing, and the grid is not reloaded.
            Case Else
                Exit Sub
        End Select
        If modiPDV.VerificaErro(Mensagem) <> "" Then MessageBox.Show(Mensagem, "Atenção!", MessageBoxButtons.OK, MessageBoxIcon.Error)
        CarregaNumeracoes()
    End Sub

    Private Sub NumeracaoKeyPress(sender As Object, e As KeyPressEventArgs) Handles txtNumeracoesCodEmpresas.KeyPress, txtNumeracoesModelo.KeyPress, txtNumeracoesSerie.KeyPress
        ' Enter moves focus to the next field. On the series field it triggers the add button
        ' instead, so the three fields can be entered from the keyboard alone.
        If e.KeyChar = ChrW(Keys.Enter) Then
            e.Handled = True
            If sender Is txtNumeracoesSerie Then btnAdicionarNumeracoes.PerformClick() Else Me.SelectNextControl(sender, True, True, True, True)
        ElseIf Not Char.IsControl(e.KeyChar) AndAlso Not Char.IsDigit(e.KeyChar) Then
            e.Handled = True
        End If
    End Sub

#End Region

#Region "Tela, impressora e TEF"

    Private Sub cmbCor_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbCor1.SelectedIndexChanged, cmbCor2.SelectedIndexChanged, cmbCor3.SelectedIndexChanged, cmbCor4.SelectedIndexChanged, cmbCor5.SelectedIndexChanged
        Dim combo = CType(sender, ComboBox)
        ' SelectedItem is Nothing when the selection is cleared, and reading its text would then
        ' throw.
        If combo.SelectedItem Is Nothing Then Exit Sub
        ' The sender's position in the combo list picks the picture box with the same number, so
        ' cmbCor3 colours picCor3.
        Dim pic = {picCor1, picCor2, picCor3, picCor4, picCor5}({cmbCor1, cmbCor2, cmbCor3, cmbCor4, cmbCor5}.ToList.IndexOf(combo))
        pic.BackColor = Color.FromName(combo.SelectedItem.ToString)
    End Sub

    ''' <summary>
    ''' The printer list serves only a Windows printer.
    ''' </summary>
    Private Sub MostraComboImpressora()
        ' The printer list can be used only while the Windows printer option is checked. The
        ' loader and the checked-change handler both call this method.
        cmbImpressoraNFCe.Enabled = rbtImpressoraWindows.Checked
    End Sub

    ''' <summary>
    ''' CheckedChanged also fires when this radio is unchecked, so choosing PDF or no printer
    ''' disables the combo again.
    ''' </summary>
    Private Sub rbtImpressoraWindows_CheckedChanged(sender As Object, e As EventArgs) Handles rbtImpressoraWindows.CheckedChanged
        MostraComboImpressora()
    End Sub

    ''' <summary>
    ''' Fields of the TEF type (Configuracao.TipoTEF): 0 Accipiens and 1 general use the exchange
    ''' folder; 2 Sitef, 3 Auttar/Getnet and 4 Linx talk to a server, Sitef with sub-acquirer data.
    ''' </summary>
    Private Sub PainelTEF(ByVal tipo As Integer)
        ' Example: tipo 2 enables the server IP, the sub-acquirer data and the environment radios,
        ' and disables the folder. Tipo 0 enables only the folder and its label.
        txtDiretorioTEF.Enabled = tipo <= 1
        lblDiretorioTEF.Enabled = tipo <= 1
        txtIPServidorTEF.Enabled = tipo >= 2
        lblIPServidorTEF.Enabled = tipo >= 2
        txtInformacoesSubAdquirenciaTEF.Enabled = tipo = 2
        rbtTipoAmbienteTEFHomologacao.Enabled = tipo >= 2
        rbtTipoAmbienteTEFProducao.Enabled = tipo >= 2
    End Sub

    Private Sub rbtTipoTEFAuttarGetnet_Click(sender As Object, e As EventArgs) Handles rbtTipoTEFAuttarGetnet.Click
        PainelTEF(3)
    End Sub

    ''' <summary>
    ''' CheckedChanged fires on both check and uncheck, so the Checked test keeps an uncheck from
    ''' setting the Linx panel.
    ''' </summary>
    Private Sub rbtTipoTEFLinx_CheckedChanged(sender As Object, e As EventArgs) Handles rbtTipoTEFLinx.CheckedChanged
        If rbtTipoTEFLinx.Checked Then PainelTEF(4)
    End Sub

#End Region

#Region "Arquivos"

    ''' <summary>
    ''' On Cancel the current value is returned, so the caller's text box is left unchanged.
    ''' </summary>
    Private Function EscolheArquivo(ByVal filtro As String, ByVal atual As String) As String
        Using dialogo As New OpenFileDialog With {.Filter = filtro, .FileName = atual}
            Return If(dialogo.ShowDialog(Me) = DialogResult.OK, dialogo.FileName, atual)
        End Using
    End Function

    Private Sub btnProcurarLogomarca_Click(sender As Object, e As EventArgs) Handles btnProcurarLogomarca.Click
        txtLogomarca.Text = EscolheArquivo("Imagens|*.png;*.jpg;*.jpeg;*.bmp;*.gif", txtLogomarca.Text)
    End Sub

    Private Sub btnProcurarFundo_Click(sender As Object, e As EventArgs) Handles btnProcurarFundo.Click
        txtFundo.Text = EscolheArquivo("Imagens|*.png;*.jpg;*.jpeg;*.bmp;*.gif", txtFundo.Text)
    End Sub

    Private Sub btnNavegadorHTML_Click(sender As Object, e As EventArgs) Handles btnNavegadorHTML.Click
        txtNavegadorHTML.Text = EscolheArquivo("Programas|*.exe|Todos|*.*", txtNavegadorHTML.Text)
    End Sub

    Private Sub btnCaminhoArquivoBalanca_Click(sender As Object, e As EventArgs) Handles btnCaminhoArquivoBalanca.Click
        ' The folder dialog opens at the path already typed in the box.
        Using dialogo As New FolderBrowserDialog With {.SelectedPath = txtBalancaCaminhoArquivo.Text}
            If dialogo.ShowDialog(Me) = DialogResult.OK Then txtBalancaCaminhoArquivo.Text = dialogo.SelectedPath
        End Using
    End Sub

    ''' <summary>
    ''' Writes the products sold by weight to ITENSMGV.TXT in the scale folder, one fixed-width line
    ''' each: department 01, type 0 (weight), code (6), price in cents (6), validity 000, description (25).
    ''' </summary>
    Private Sub btnGeraArquivoBalanca_Click(sender As Object, e As EventArgs) Handles btnGeraArquivoBalanca.Click
        ' The file is written into this folder, so it must already exist.
        If Not IO.Directory.Exists(txtBalancaCaminhoArquivo.Text) Then
            MessageBox.Show("Informe a pasta do arquivo da balança.", "Atenção!", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Exit Sub
        End If
        ' The price comes from the price table in modiPDV.Configuracao, the settings in use, not
        ' from the code typed on this screen. Only active products marked for scale weight are
        ' read. A product with no price in that table gets 0.
        Dim produtos = modiPDV.PegaDataSetWS("SELECT prod.Cod, prod.Descricao, isnull((SELECT TOP 1 pr.Preco FROM TAB_ProdutosPrecos pr WHERE pr.CodProdutos = prod.Cod AND pr.CodProdutosPrecosTipos = " &
                                             modiPDV.Configuracao.CodTabelaPreco & "), 0) AS Preco FROM TAB_Produtos prod WHERE prod.Ativo <> 0 AND isnull(prod.UsarPesoBalanca, 0) = 1 ORDER BY prod.Cod")
        If produtos Is Nothing OrElse produtos.Tables.Count = 0 Then
            MessageBox.Show("Não foi possível ler os produtos.", "Atenção!", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        End If
        ' Example: Cod 42, Preco 12.345 and "Queijo" give "01" "0" "000042" "001234" "000"
        ' followed by "Queijo" padded to 25. Math.Round rounds 1234.5 to the even value 1234. Each
        ' line is 43 characters, and longer descriptions are cut at 25.
        Dim linhas = produtos.Tables(0).Rows.Cast(Of DataRow).Select(Function(p) "01" & "0" & CInt(p("Cod")).ToString("000000") &
                         CInt(Math.Round(modiPDV.RetornaZero(p("Preco")) * 100)).ToString("000000") & "000" & modiPDV.RetornaBranco(p("Descricao")).PadRight(25).Substring(0, 25))
        Dim arquivo = IO.Path.Combine(txtBalancaCaminhoArquivo.Text, "ITENSMGV.TXT")
        ' Any existing ITENSMGV.TXT is replaced. ISO-8859-1 stores each accented letter as one
        ' byte.
        IO.File.WriteAllLines(arquivo, linhas, System.Text.Encoding.GetEncoding("iso-8859-1"))
        ' linhas is a deferred query, so Count runs the projection over the rows again.
        MessageBox.Show(linhas.Count & " produto(s) gravado(s) em " & arquivo, "Balança", MessageBoxButtons.OK, MessageBoxIcon.Information)
    End Sub

#End Region

#Region "SAT"

    Private Sub btnGerarAssinaturaAC_Click(sender As Object, e As EventArgs) Handles btnGerarAssinaturaAC.Click
        ' The company code is read from the screen's text box, so an unsaved edit there is used.
        Dim retorno = New MOD_SAT().GerarAssinaturaAC(CInt(Val(txtCodEmpresas.Text)))
        ' An empty answer means the SAT is off; otherwise it is the signature or the error.
        If retorno = "" Then retorno = "Erro: PDV não configurado para usar o SAT"
        ' VerificaErro chooses both the text and the icon. A result with no error shows a generic
        ' success message rather than the signature itself.
        MessageBox.Show(If(modiPDV.VerificaErro(retorno) = "", "Assinatura gerada.", retorno), "SAT", MessageBoxButtons.OK, If(modiPDV.VerificaErro(retorno) = "", MessageBoxIcon.Information, MessageBoxIcon.Error))
    End Sub

    Private Sub btnAssociarAssinaturaAC_Click(sender As Object, e As EventArgs) Handles btnAssociarAssinaturaAC.Click
        Dim retorno = New MOD_SAT().AssociarAssinaturaAC(txtAssinaturaAc.Text, txtCodigoAtivacaoSat.Text, CInt(Val(txtCodEmpresas.Text)))
        ' An empty result counts as success here. Any other text is shown as is, with the icon
        ' chosen by VerificaErro.
        MessageBox.Show(If(retorno = "", "Assinatura associada.", retorno), "SAT", MessageBoxButtons.OK, If(modiPDV.VerificaErro(retorno) = "", MessageBoxIcon.Information, MessageBoxIcon.Error))
    End Sub

#End Region

End Class
