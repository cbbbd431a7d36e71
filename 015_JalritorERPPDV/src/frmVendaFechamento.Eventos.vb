''' <summary>
''' Code-behind of the closing screen: loads the sale, keeps totals and parcels on screen, adds the
''' parcel of each payment form and reacts to the keys shown on the buttons (F1 to F12).
''' </summary>
Partial Public Class frmVendaFechamento

    ''' <summary>
    ''' Pattern used for every money value shown on this screen. Several of these labels are read
    ''' back as numbers through modiPDV.RetornaZero (lblFalta, lblValorLiquido,
    ''' lblTotalDescPromocoes), so this pattern and that parser have to agree.
    ''' </summary>
    Private Const FormatoValor As String = "###,##0.00"

#Region "Carga e totais"

    Private Sub frmVendaFechamento_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Me.BackColor = modiPDV.Cor1
        btnFinalizaVenda.BackColor = modiPDV.Cor3

        ' The sale header, its items and its parcels are read from their files into the form's
        ' fields first, because every step below reads Venda, ItensVenda or ParcelasVenda.
        Entidades.Serializacao(Of Entidades.Venda).Deserialize(Venda, Entidades.Enumerados.pathArquivo.Venda)
        Entidades.Serializacao(Of Entidades.ItemVenda).Deserialize(ItensVenda, Entidades.Enumerados.pathArquivo.ItemVenda)
        Entidades.Serializacao(Of Entidades.ParcelasVenda).Deserialize(ParcelasVenda, Entidades.Enumerados.pathArquivo.ParcelasVenda)

        ' The combos are bound before MostraCombo selects the stored codes further down. A combo
        ' with no data source would have nothing to select.
        CarregaCombo(cmbNatureza, modiPDV.PegaDataSetWS("SELECT Cod, Descricao FROM TAB_NaturezaOperacao WHERE isnull(Inativo, 0) = 0 ORDER BY Descricao"))
        ' One vendor data set feeds two combos. CarregaCombo gives each combo its own copy of the
        ' table, so their selections stay independent.
        Dim vendedores = modiPDV.RetornaVendedores()
        CarregaCombo(cmbVendedores, vendedores)
        CarregaCombo(cmbVendedoresAuxiliar, vendedores)
        modiPDV.CarregaComboBancos(cmbCodBancos, True)
        modiPDV.MontaComboCondicaoPagamento(cmbCodCondicaoPagamento, True)

        ' A stored code above zero wins; otherwise the configured final-consumer client is used.
        ' For example, CodClientes 0 shows the configured code.
        txtCodClientes.Text = If(Venda.CodClientes > 0, Venda.CodClientes, modiPDV.Configuracao.CodClientesConsumidorFinal)
        txtNome.Text = Venda.DescricaoConsumidorFinal
        txtCPFCNPJ.Text = Venda.CPFCNPJConsumidorFinal
        txtObservacoes.Text = Venda.Observacao
        txtNumeroAtendimento.Text = Venda.NumeroControle
        Dim natureza = If(Venda.CodNaturezaOperacao > 0, Venda.CodNaturezaOperacao, modiPDV.Configuracao.CodNaturezaOperacaoPadrao)
        txtNatureza.Text = natureza
        modiPDV.MostraCombo(cmbNatureza, natureza)
        ' The vendor falls back in this order: the stored vendor, then the logged employee, then
        ' the configured default vendor. For example, a stored 0 with CodFuncionarioLogado 7 gives
        ' 7.
        Dim vendedor = If(Venda.CodFuncionarios > 0, Venda.CodFuncionarios, If(CodFuncionarioLogado > 0, CodFuncionarioLogado, modiPDV.Configuracao.CodVendedorPadrao))
        txtVendedores.Text = vendedor
        modiPDV.MostraCombo(cmbVendedores, vendedor)
        ' The auxiliary vendor and the payment condition are selected only when stored above zero.
        ' Otherwise each combo keeps the selection its loading left it with.
        If Venda.CodFuncionariosAuxiliar > 0 Then modiPDV.MostraCombo(cmbVendedoresAuxiliar, Venda.CodFuncionariosAuxiliar)
        If Venda.CodCondicoesPagamento > 0 Then modiPDV.MostraCombo(cmbCodCondicaoPagamento, Venda.CodCondicoesPagamento)
        pnlSolicitarVendedorAuxiliar.Visible = modiPDV.Configuracao.SolicitarVendedorAuxiliar

        ' Shows the stored percentage when it is positive, else DescontoGeralPercentual. Only the
        ' discount percentage box is filled here.
        txtDescontoPercentual.Text = Format(If(Venda.DescontoPercentual > 0, Venda.DescontoPercentual, DescontoGeralPercentual), FormatoValor)
        txtDesconto.Text = Format(Venda.DescontoValor, FormatoValor)
        txtAcrescimo.Text = Format(Venda.AcrescimoValor, FormatoValor)
        txtValorFrete.Text = Format(Venda.ValorFrete, FormatoValor)
        ' Runs after the discount, surcharge and freight boxes are filled, because the totals in
        ' CarregaParcelas read those boxes.
        CarregaParcelas()
        txtCPFCNPJ.Select()
    End Sub

    ''' <summary>
    ''' Leaves the combo untouched when the data set is Nothing or has no table. The first table
    ''' must have Cod and Descricao columns. SelectedIndex -1 starts the combo with nothing chosen.
    ''' </summary>
    Private Sub CarregaCombo(ByVal combo As ComboBox, ByVal ds As DataSet)
        If ds Is Nothing OrElse ds.Tables.Count = 0 Then Exit Sub
        combo.DataSource = ds.Tables(0).Copy
        combo.ValueMember = "Cod"
        combo.DisplayMember = "Descricao"
        combo.SelectedIndex = -1
    End Sub

    ''' <summary>
    ''' General discount of the sale: the value typed, else the percentage over the items' total.
    ''' With IncluirDescontoItens the items' own discounts are added.
    ''' </summary>
    Private Function CalculaValorDesconto(ByVal IncluirDescontoItens As Boolean) As Decimal
        Dim total = ItensVenda.Sum(Function(x) x.ValorTotal)
        Dim desconto As Decimal = modiPDV.RetornaZero(txtDesconto.Text)
        ' A typed value takes precedence over the percentage. Example: items total 200.00, typed
        ' discount 0 and 5 percent give 10.00. With IncluirDescontoItens and item discounts of
        ' 3.00, the result is 13.00.
        If desconto = 0 Then desconto = Math.Round(total * modiPDV.RetornaZero(txtDescontoPercentual.Text) / 100, 2)
        If IncluirDescontoItens Then desconto += ItensVenda.Sum(Function(x) x.ValorDesconto)
        Return desconto
    End Function

    ''' <summary>
    ''' Mirrors CalculaValorDesconto. The typed surcharge comes first; else the percentage of the
    ''' items' total, rounded to two places. Item surcharges are added when IncluirAcrescimoItens is
    ''' true.
    ''' </summary>
    Private Function CalculaValorAcrescimo(ByVal IncluirAcrescimoItens As Boolean) As Decimal
        Dim total = ItensVenda.Sum(Function(x) x.ValorTotal)
        Dim acrescimo As Decimal = modiPDV.RetornaZero(txtAcrescimo.Text)
        If acrescimo = 0 Then acrescimo = Math.Round(total * modiPDV.RetornaZero(txtAcrescimoPercentual.Text) / 100, 2)
        If IncluirAcrescimoItens Then acrescimo += ItensVenda.Sum(Function(x) x.AcrescimoValor)
        Return acrescimo
    End Function

    ''' <summary>
    ''' Reloads the parcel grid and every total: net value, what is missing and the change.
    ''' </summary>
    Private Sub CarregaParcelas()
        ' The parcels are reread from their file on every call. The grid and totals therefore
        ' reflect the file, not just the list already in memory.
        Entidades.Serializacao(Of Entidades.ParcelasVenda).Deserialize(ParcelasVenda, Entidades.Enumerados.pathArquivo.ParcelasVenda)
        ' Each grid row is a formatted copy of a parcel, in the same order as ParcelasVenda.
        ' dgwParcelas_CellDoubleClick relies on that order to map a row index to a parcel.
        dgwParcelas.DataSource = ParcelasVenda.Select(Function(p) New With {.Data = p.Data.ToString("dd/MM/yyyy"), .Forma = p.DescricaoFormaPagamento, .Valor = Format(p.Valor, FormatoValor)}).ToList

        Dim total = ItensVenda.Sum(Function(x) x.ValorTotal)
        Dim promocoes = ItensVenda.Sum(Function(x) x.ValorTotalDescontoRegraPromocao)
        Dim descontos = CalculaValorDesconto(True)
        Dim acrescimos = CalculaValorAcrescimo(True)
        Dim frete As Decimal = modiPDV.RetornaZero(txtValorFrete.Text)
        ' Example: total 200.00, promotions 5.00, discounts 13.00, surcharge 2.00 and freight
        ' 10.00 give a net value of 194.00.
        Dim liquido = total - promocoes - descontos + acrescimos + frete
        Dim pago = ParcelasVenda.Sum(Function(x) x.Valor)

        lblValorTotalVenda.Text = Format(total, FormatoValor)
        lblTotalDescPromocoes.Text = Format(promocoes, FormatoValor)
        lblTotalDescontos.Text = Format(descontos, FormatoValor)
        lblTotalAcrescimo.Text = Format(acrescimos, FormatoValor)
        lblTotalFrete.Text = Format(frete, FormatoValor)
        lblValorLiquido.Text = Format(liquido, FormatoValor)
        ' Both values are clamped at zero, so at most one of them is nonzero. Paying 150.00 of
        ' 194.00 shows 44.00 missing and no change; paying 200.00 shows 6.00 change.
        lblFalta.Text = Format(Math.Max(liquido - pago, 0), FormatoValor)
        lblValorTroco.Text = Format(Math.Max(pago - liquido, 0), FormatoValor)
    End Sub

#End Region

#Region "Formas de pagamento"

    ''' <summary>
    ''' Adds what is missing as one parcel of the payment form, or as the instalments of the
    ''' payment condition for "A Prazo".
    ''' </summary>
    Private Sub AdicionaFormaPagamento(ByVal forma As Entidades.Enumerados.FormasPagto)
        ' The open amount is the one shown on screen, as last computed by CarregaParcelas.
        Dim falta As Decimal = modiPDV.RetornaZero(lblFalta.Text)
        If falta <= 0 Then
            lblErrosVenda.Text = "Não há valor em aberto para a forma de pagamento."
            Exit Sub
        End If

        Dim banco As Integer = modiPDV.RetornaZero(cmbCodBancos.SelectedValue)
        If forma = Entidades.Enumerados.FormasPagto.aPrazo Then
            ' The default schedule is one instalment at 30 days. It is used when no condition is
            ' selected or the condition lookup returns no rows.
            Dim intervalos As New List(Of Integer) From {30}
            Dim condicoes = If(modiPDV.RetornaZero(cmbCodCondicaoPagamento.SelectedValue) > 0, modiPDV.RetornaCondicoes(cmbCodCondicaoPagamento.SelectedValue), Nothing)
            If condicoes IsNot Nothing AndAlso condicoes.Tables.Count > 0 AndAlso condicoes.Tables(0).Rows.Count > 0 Then
                ' IntervaloDias is split on "/" and non-numeric pieces are dropped, so "30/60/90"
                ' gives {30, 60, 90}. Each value is a number of days from today.
                intervalos = modiPDV.RetornaBranco(condicoes.Tables(0).Rows(0)("IntervaloDias")).Split("/"c).Where(Function(d) Microsoft.VisualBasic.IsNumeric(d)).Select(Function(d) CInt(d)).ToList
                ' Without numeric intervals, the Parcelas count (at least 1) is used at 30-day
                ' steps. Three parcels give {30, 60, 90}; zero gives {30}.
                If intervalos.Count = 0 Then intervalos = Enumerable.Repeat(30, Math.Max(1, CInt(modiPDV.RetornaZero(condicoes.Tables(0).Rows(0)("Parcelas"))))).Select(Function(d, i) d * (i + 1)).ToList
            End If
            ' Each instalment gets the rounded share, and the last one takes the remainder so the
            ' sum equals the open amount. Example: 100.00 over three gives 33.33, 33.33 and
            ' 34.34... more precisely 33.33, 33.33 and 33.34.
            Dim valorParcela = Math.Round(falta / intervalos.Count, 2)
            For i = 0 To intervalos.Count - 1
                Dim valor = If(i = intervalos.Count - 1, falta - valorParcela * (intervalos.Count - 1), valorParcela)
                Mensagem = modiPDV.GravaParcelas(Today.AddDays(intervalos(i)).ToString("dd/MM/yyyy"), valor, forma, 0, banco)
                ' Stops at the first error, so no later instalments are recorded. The message is
                ' shown below.
                If modiPDV.VerificaErro(Mensagem) <> "" Then Exit For
            Next
        ElseIf forma = Entidades.Enumerados.FormasPagto.Cartão AndAlso modiPDV.Configuracao.UtilizaTef AndAlso modiPDV.Configuracao.TipoTEF = Jalritor.TEF.Enumerados.TipoTEF.ControlID Then
            ' The Accipiens terminal takes the card now; its answer records the parcels.
            Mensagem = New MOD_TEFAccipiens().IniciaTransacao(falta)
        Else
            ' Every other form records one parcel dated today for the whole open amount. The TEF
            ' flag is true only for a card payment with TEF enabled and a TEF type other than the
            ' one handled above.
            Mensagem = modiPDV.GravaParcelas(Today.ToString("dd/MM/yyyy"), falta, forma, 0, banco, UtilizaTef:=forma = Entidades.Enumerados.FormasPagto.Cartão AndAlso modiPDV.Configuracao.UtilizaTef)
        End If
        lblErrosVenda.Text = modiPDV.VerificaErro(Mensagem)
        ' The grid and totals are refreshed even after an error, so any parcels already recorded
        ' appear.
        CarregaParcelas()
    End Sub

    ''' <summary>
    ''' Gift voucher: the voucher code is typed in txtIDValePresente and pays what is missing.
    ''' </summary>
    Private Sub btnFormaPagamentoValePresente_Click(sender As Object, e As EventArgs) Handles btnFormaPagamentoValePresente.Click
        ' The first click only reveals the voucher code box and focuses it. The next click records
        ' the payment.
        If Not pnlIDValePresente.Visible Then
            pnlIDValePresente.Visible = True
            txtIDValePresente.Select()
            Exit Sub
        End If
        If String.IsNullOrWhiteSpace(txtIDValePresente.Text) Then
            lblErrosVenda.Text = "Atenção! Informe o código do vale presente."
            txtIDValePresente.Select()
            Exit Sub
        End If
        Dim falta As Decimal = modiPDV.RetornaZero(lblFalta.Text)
        ' With nothing open this returns silently, without a message.
        If falta <= 0 Then Exit Sub
        ' The voucher pays the whole open amount as form Outros. Val reads the leading digits, so
        ' "12A" gives 12 and non-numeric text gives 0.
        Mensagem = modiPDV.GravaParcelas(Today.ToString("dd/MM/yyyy"), falta, Entidades.Enumerados.FormasPagto.Outros, CodValesPresente:=CInt(Val(txtIDValePresente.Text)))
        lblErrosVenda.Text = modiPDV.VerificaErro(Mensagem)
        CarregaParcelas()
    End Sub

    ''' <summary>
    ''' The buttons do what the keys shown on them do.
    ''' </summary>
    Private Sub btnTecla_Click(sender As Object, e As EventArgs) Handles btnFinalizaVenda.Click, btnFormaPagamentoDinheiro.Click, btnFormaPagamentoCartao.Click, btnFormaPagamentoAPrazo.Click, btnFormaPagamentoCheque.Click, btnFormaPagamentoCreditoAdiantamento.Click
        ' Maps each handled button to its key. The lookup needs the sender to be one of these six
        ' buttons, exactly the ones in the Handles list.
        Dim teclas As New Dictionary(Of Object, Keys) From {{btnFinalizaVenda, Keys.F2}, {btnFormaPagamentoDinheiro, Keys.F6}, {btnFormaPagamentoCartao, Keys.F7},
                                                             {btnFormaPagamentoAPrazo, Keys.F8}, {btnFormaPagamentoCheque, Keys.F9}, {btnFormaPagamentoCreditoAdiantamento, Keys.F10}}
        ' Sending the button through the KeyDown handler makes the click and the key run the same
        ' code.
        frmVendaFechamento_KeyDown(sender, New KeyEventArgs(teclas(sender)))
    End Sub

    ''' <summary>
    ''' A double click on a parcel opens it for editing (cash above the total gives change).
    ''' </summary>
    Private Sub dgwParcelas_CellDoubleClick(sender As Object, e As DataGridViewCellEventArgs) Handles dgwParcelas.CellDoubleClick
        ' The header row gives -1. Any index outside the parcel list is ignored.
        If e.RowIndex < 0 OrElse e.RowIndex >= ParcelasVenda.Count Then Exit Sub
        ' The modal receives the parcel's position and the net value read from the label. The grid
        ' is reloaded after it closes, whatever the outcome.
        Using frm As New frmPagamentosModal(e.RowIndex, modiPDV.RetornaZero(lblValorLiquido.Text))
            frm.ShowDialog(Me)
        End Using
        CarregaParcelas()
    End Sub

#End Region

#Region "Cliente, vendedor auxiliar e frete"

    Private Sub btnProcuraClientes_Click(sender As Object, e As EventArgs) Handles btnProcuraClientes.Click
        Using frm As New frmPopUpClientes
            frm.ShowDialog(Me)
            ' A zero code (nothing chosen) changes nothing on screen.
            If frm.CodClientes = 0 Then Exit Sub
            txtCodClientes.Text = frm.CodClientes
            Dim cliente = modiPDV.PegaDadosCliente(frm.CodClientes)
            If cliente IsNot Nothing AndAlso cliente.Rows.Count > 0 Then txtDescricaoClientes.Text = modiPDV.RetornaBranco(cliente.Rows(0)("Descricao"))
        End Using
    End Sub

    Private Function ValidaCpfCnpj() As Boolean
        Dim documento = modiPDV.SomenteNumeros(txtCPFCNPJ.Text)
        ' Only the digits are checked. More than 11 digits is validated as a CNPJ, otherwise as a
        ' CPF. An empty result means the document is valid.
        Dim erro = If(documento.Length > 11, Evvavex.Util.ValidacoesHelper.ValidaCNPJ(documento), Evvavex.Util.ValidacoesHelper.ValidaCPF(documento))
        If erro = "" Then Return True
        MessageBox.Show("Atenção! " & erro & " Verifique.", "Atenção!", MessageBoxButtons.OK, MessageBoxIcon.Error)
        modiPDV.HabilitaForm(Me)
        txtCPFCNPJ.Select()
        Return False
    End Function

    ''' <summary>
    ''' Asks the consumer's CPF/CNPJ for the fiscal note when the terminal requires it or a TEF
    ''' parcel is paid, keeping what is already typed.
    ''' </summary>
    Private Sub AbreModalInformarCpfCnpj()
        ' Asks only when the configuration requires it or some parcel uses TEF, and only when the
        ' box holds no digits yet. Cancelling the InputBox returns an empty string, which empties
        ' the box.
        If Not modiPDV.Configuracao.SolicitarCpfCnpjConsumidorFinalVenda AndAlso Not ParcelasVenda.Any(Function(x) x.UtilizaTef) Then Exit Sub
        If modiPDV.SomenteNumeros(txtCPFCNPJ.Text) <> "" Then Exit Sub
        txtCPFCNPJ.Text = InputBox("Informe o CPF/CNPJ do consumidor (deixe em branco para não informar):", "CPF/CNPJ", txtCPFCNPJ.Text)
    End Sub

    Private Sub cmbVendedoresAuxiliar_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbVendedoresAuxiliar.SelectedIndexChanged
        ' When the selection is cleared (-1), the text box keeps its value.
        ' txtVendedorAuxiliar_KeyPress relies on this when it restores the typed code.
        If cmbVendedoresAuxiliar.SelectedIndex >= 0 Then txtVendedorAuxiliar.Text = modiPDV.RetornaBranco(cmbVendedoresAuxiliar.SelectedValue)
    End Sub

    Private Sub cmbVendedoresAuxiliar_KeyPress(sender As Object, e As KeyPressEventArgs) Handles cmbVendedoresAuxiliar.KeyPress
        If e.KeyChar = ChrW(Keys.Enter) Then txtObservacoes.Select()
    End Sub

    Private Sub txtVendedorAuxiliar_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtVendedorAuxiliar.KeyPress
        If e.KeyChar <> ChrW(Keys.Enter) Then Exit Sub
        ' Marks Enter as handled so the text box does not process the key itself.
        e.Handled = True
        ' The search walks the combo, whose SelectedIndexChanged rewrites the code typed here.
        Dim codigo As String = txtVendedorAuxiliar.Text
        modiPDV.MostraCombo(cmbVendedoresAuxiliar, codigo)
        ' Compares the selected code as text. On a mismatch the selection is cleared and the typed
        ' code is put back, so the user still sees what was searched.
        If modiPDV.RetornaBranco(cmbVendedoresAuxiliar.SelectedValue) <> codigo Then
            cmbVendedoresAuxiliar.SelectedIndex = -1
            txtVendedorAuxiliar.Text = codigo
            lblErrosVenda.Text = "Atenção! Vendedor auxiliar não encontrado."
        Else
            cmbVendedoresAuxiliar.Select()
        End If
    End Sub

    Private Sub txtValorFrete_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtValorFrete.KeyPress
        ' Enter recomputes the totals with the new freight value.
        If e.KeyChar = ChrW(Keys.Enter) Then
            e.Handled = True
            CarregaParcelas()
        ElseIf Not Char.IsControl(e.KeyChar) AndAlso Not Char.IsDigit(e.KeyChar) AndAlso e.KeyChar <> ","c AndAlso e.KeyChar <> "."c Then
            e.Handled = True
        End If
    End Sub

    Private Sub txtValorFrete_LostFocus(sender As Object, e As EventArgs) Handles txtValorFrete.LostFocus
        ' A negative freight becomes zero. The value is then reformatted with the money pattern
        ' and the totals recomputed.
        If modiPDV.RetornaZero(txtValorFrete.Text) < 0 Then txtValorFrete.Text = Format(0, FormatoValor)
        txtValorFrete.Text = Format(modiPDV.RetornaZero(txtValorFrete.Text), FormatoValor)
        CarregaParcelas()
    End Sub

    Private Sub picPosicaoFinanceira_Click(sender As Object, e As EventArgs) Handles picPosicaoFinanceira.Click
        ' A zero or non-numeric client code opens nothing.
        If Val(txtCodClientes.Text) = 0 Then Exit Sub
        Using frm As New frmPosicaoCliente(CInt(Val(txtCodClientes.Text)))
            frm.ShowDialog(Me)
        End Using
    End Sub

#End Region

#Region "Gravação"

    ''' <summary>
    ''' Records the sale as a pre-sale; returns "code#link" (the link of the printed pre-sale, when
    ''' the server gives one) or the error.
    ''' </summary>
    Private Function GravaPreVenda(ByVal UsuarioLiberacaoLimiteCredito As String, ByVal UsuarioLiberacaoSaldoDevedor As String, ByVal GerarApenasPreVenda As Boolean, ByVal JaRetornouBuscaIE As Boolean) As String
        ' Discount and surcharge are passed without the item parts (False), since the items go
        ' along with their own values. Promotions are read from the label filled by
        ' CarregaParcelas. The origin defaults to "PV" when empty.
        Dim retorno As String = modiPDV.GravaPreVenda(CInt(Val(txtCodClientes.Text)), txtNome.Text, modiPDV.SomenteNumeros(txtCPFCNPJ.Text), CInt(modiPDV.RetornaZero(cmbNatureza.SelectedValue)),
                                                      CInt(modiPDV.RetornaZero(cmbVendedores.SelectedValue)), Venda.Cod, txtNumeroAtendimento.Text, txtObservacoes.Text, ItensVenda, ParcelasVenda,
                                                      If(String.IsNullOrEmpty(Venda.Origem), "PV", Venda.Origem), modiPDV.RetornaZero(lblTotalDescPromocoes.Text), CalculaValorDesconto(False),
                                                      modiPDV.RetornaZero(txtDescontoPercentual.Text), CalculaValorAcrescimo(False), modiPDV.RetornaZero(txtAcrescimoPercentual.Text),
                                                      UsuarioLiberacaoLimiteCredito, UsuarioLiberacaoSaldoDevedor, modiPDV.RetornaZero(txtValorFrete.Text),
                                                      modiPDV.RetornaZero(cmbCodCondicaoPagamento.SelectedValue), False, CInt(modiPDV.RetornaZero(cmbVendedoresAuxiliar.SelectedValue)))
        ' A successful result without "#" gets one appended, so "1234" becomes "1234#" and callers
        ' can always split it into code and link. Results containing "Erro" pass through
        ' unchanged.
        If InStr(retorno, "Erro") = 0 AndAlso InStr(retorno, "#") = 0 Then retorno &= "#"
        Return retorno
    End Function

    ''' <summary>
    ''' A CF-e (model 59) goes to the SAT before it is printed; a refusal is shown.
    ''' </summary>
    Private Sub EnviarCfe(ByRef NFCe As Jalritor.NF_e.Entidade.NFe)
        ' Only model "59" is sent to the SAT; any other document returns untouched. A refusal
        ' shows NFCe.ErroRetornoPDV.
        If NFCe.Ide_ModeloDocumento <> "59" Then Exit Sub
        If Not New MOD_SAT().AutorizarCFe(NFCe) Then MessageBox.Show(NFCe.ErroRetornoPDV, "Atenção!", MessageBoxButtons.OK, MessageBoxIcon.Error)
    End Sub

#End Region

#Region "Teclado e saída"

    Private Sub frmVendaFechamento_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        ' Buttons and the keyboard share this single dispatcher. F11 has no case here.
        Select Case e.KeyCode
            Case Keys.F1 : txtCPFCNPJ.Select()
            Case Keys.F2 : FinalizaVenda()
            Case Keys.F3 : btnProcuraClientes.PerformClick()
            Case Keys.F4 : txtNome.Select()
            Case Keys.F5 : txtVendedores.Select()
            Case Keys.F6 : AdicionaFormaPagamento(Entidades.Enumerados.FormasPagto.Dinheiro)
            Case Keys.F7 : AdicionaFormaPagamento(Entidades.Enumerados.FormasPagto.Cartão)
            Case Keys.F8 : AdicionaFormaPagamento(Entidades.Enumerados.FormasPagto.aPrazo)
            Case Keys.F9 : AdicionaFormaPagamento(Entidades.Enumerados.FormasPagto.Cheque)
            Case Keys.F10 : AdicionaFormaPagamento(Entidades.Enumerados.FormasPagto.Credito)
            Case Keys.F12 : btnFormaPagamentoValePresente.PerformClick()
            Case Keys.Escape : Me.Close()
            ' Unmapped keys leave Handled false, so the focused control still receives them.
            Case Else : Exit Sub
        End Select
        e.Handled = True
    End Sub

    ''' <summary>
    ''' Leaving without finishing keeps the sale open: its header is saved back with what was
    ''' typed here, and its parcels stay in their file.
    ''' </summary>
    Private Sub frmVendaFechamento_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        ' DialogResult Yes marks a finished sale, and then nothing is saved back.
        If Me.DialogResult = DialogResult.Yes Then Exit Sub
        ' The header is rebuilt from the screen. A combo with nothing selected stores 0, and on
        ' the next Load a 0 brings back the configured defaults.
        Venda.CodClientes = CInt(Val(txtCodClientes.Text))
        Venda.DescricaoConsumidorFinal = txtNome.Text
        Venda.CPFCNPJConsumidorFinal = txtCPFCNPJ.Text
        Venda.Observacao = txtObservacoes.Text
        Venda.CodNaturezaOperacao = CInt(modiPDV.RetornaZero(cmbNatureza.SelectedValue))
        Venda.CodFuncionarios = CInt(modiPDV.RetornaZero(cmbVendedores.SelectedValue))
        Venda.CodFuncionariosAuxiliar = CInt(modiPDV.RetornaZero(cmbVendedoresAuxiliar.SelectedValue))
        Venda.ValorFrete = modiPDV.RetornaZero(txtValorFrete.Text)
        ' Only the header file is written; the items and parcels files are left as they are.
        Entidades.Serializacao(Of Entidades.Venda).Serialize(Venda, Entidades.Enumerados.pathArquivo.Venda)
    End Sub

#End Region

End Class
