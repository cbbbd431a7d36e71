' Closes a point-of-sale sale in one long routine that validates the closing screen, the payment
' condition schedule and the customer, then records either a pre-sale only or a full sale. The
' sale, its items and its installments are reloaded from serialized files and changed in place by
' the change, TEF and POS steps. Form fields such as GerarApenasPreVenda, ValidouPrecoMinimo and
' the released discount and credit values carry state from one call to the next. In Servidor mode
' the sale is sent to a web service and its reply drives printing; in Cliente mode a local
' pre-sale is written, taxes are computed, a number is reserved and an NFC-e or CF-e is generated.
' The routine can call itself again after a promotion prompt or a web service timeout, which
' repeats every check.
Imports System.IO
Imports System.Net
Imports System.Text
Imports System.Threading
Imports Evvavex.Util
Imports Jalritor.NF_e.Entidade
Imports Jalritor.TEF
Imports Jalritor.Integracoes.POS
Imports Jalritor.Integracoes.POS.Entidades


Partial Public Class frmVendaFechamento
    Inherits System.Windows.Forms.Form

#Region "Funções"

    ''' <summary>
    ''' Entry point for closing the sale, which may run several times for one sale.
    ''' acessouFinalizaVenda is True only on the retry made after a web service timeout, so a second
    ''' timeout ends with a message instead of reopening the timeout dialog.
    ''' validarQuantidadeItensRegraPromocoes reaches both AplicarRegras and GravaCupomNFCe, and can
    ''' become NaoVerificar or Nao during a run. testaVendaTEF skips the installment count check,
    ''' the CPF and pre-sale prompts and the TEF and POS steps; in Servidor mode it sends the sale
    ''' only for validation and returns before printing.
    ''' </summary>
    Public Sub FinalizaVenda(Optional acessouFinalizaVenda As Boolean = False, Optional validarQuantidadeItensRegraPromocoes As Evvavex.RegrasPromocoes.Util.Enumerados.ValidarQuantidadeItens = Evvavex.RegrasPromocoes.Util.Enumerados.ValidarQuantidadeItens.Sim, Optional testaVendaTEF As Boolean = False)

        'Bloqueia ele pra não clicar a mesma coisa diversas vezes
        modiPDV.DesabilitaForm(Me)

        'Testes
        If cmbVendedores.SelectedValue = 0 Then
            MessageBox.Show("Atenção! Vendedor Não informado, verifique!", "Atenção!", MessageBoxButtons.OK, MessageBoxIcon.Error)
            modiPDV.HabilitaForm(Me)
            txtVendedores.Select()
            lblErrosVenda.Text = "Atenção! Vendedor Não informado, verifique!"
            Exit Sub
        End If
        If cmbNatureza.SelectedValue = 0 Then
            MessageBox.Show("Atenção! Natureza de Operação Não informada, verifique!", "Atenção!", MessageBoxButtons.OK, MessageBoxIcon.Error)
            modiPDV.HabilitaForm(Me)
            txtNatureza.Select()
            lblErrosVenda.Text = "Atenção! Natureza de Operação Não informada, verifique!"
            Exit Sub
        End If
        ' Val returns 0 for an empty or non-numeric code, so a blank customer field fails here
        ' before any database lookup is made.
        If Val(txtCodClientes.Text) = 0 Then
            MessageBox.Show("Atenção! Cliente Não informado, verifique!", "Atenção!", MessageBoxButtons.OK, MessageBoxIcon.Error)
            modiPDV.HabilitaForm(Me)
            lblErrosVenda.Text = "Atenção! Cliente Não informado, verifique!"
            Exit Sub
        End If

        Dim tabela = New DataTable

        ' An unknown code may give Nothing or an empty table; both are rejected with the same
        ' message. The table is only used for this existence check and is not read afterwards.
        tabela = modiPDV.PegaDadosCliente(Val(txtCodClientes.Text))
        If tabela Is Nothing Then
            MessageBox.Show("Atenção! Cliente Inválido, verifique!", "Atenção!", MessageBoxButtons.OK, MessageBoxIcon.Error)
            modiPDV.HabilitaForm(Me)
            lblErrosVenda.Text = "Atenção! Cliente Inválido, verifique!"
            Exit Sub
        End If
        If tabela.Rows.Count = 0 Then
            MessageBox.Show("Atenção! Cliente Inválido, verifique!", "Atenção!", MessageBoxButtons.OK, MessageBoxIcon.Error)
            modiPDV.HabilitaForm(Me)
            lblErrosVenda.Text = "Atenção! Cliente Inválido, verifique!"
            Exit Sub
        End If

        If Not ValidaCpfCnpj() Then
            lblErrosVenda.Text = "Atenção! CPF/CNPJ Inválido"
            Exit Sub
        End If

        ' A typed name with no CPF/CNPJ is accepted only for the configured final-consumer code;
        ' every other customer must carry a document once a name is given. With both fields empty
        ' this rule does not apply.
        If modiPDV.RetornaBranco(txtNome.Text) <> "" And modiPDV.RetornaBranco(txtCPFCNPJ.Text) = "" Then
            If ConversorHelper.Int(txtCodClientes.Text) <> modiPDV.Configuracao.CodClientesConsumidorFinal Then
                MessageBox.Show("Atenção! É Obrigatório informar o CPF/CNPJ. Verifique!", "Atenção!", MessageBoxButtons.OK, MessageBoxIcon.Error)
                modiPDV.HabilitaForm(Me)
                lblErrosVenda.Text = "Atenção! É Obrigatório informar o CPF/CNPJ. Verifique!"
                Exit Sub
            End If
        End If

        ' Discount, total and surcharge are read from the screen texts through RetornaZero.
        ' Example: total 100.00 with discount 120.00 stops here, while a discount equal to the
        ' total passes, since the comparison is strictly greater.
        If modiPDV.RetornaZero(txtDesconto.Text) > modiPDV.RetornaZero(lblValorTotalVenda.Text) Then
            MessageBox.Show("Atenção! Desconto é maior que o valor da venda.", "Atenção!", MessageBoxButtons.OK, MessageBoxIcon.Error)
            modiPDV.HabilitaForm(Me)
            lblErrosVenda.Text = "Atenção! Desconto é maior que o valor da venda."
            Exit Sub
        End If
        ' Checked after the discount rule, so a total of zero or less reaches this message only
        ' when the discount did not already exceed it.
        If modiPDV.RetornaZero(lblValorTotalVenda.Text) <= 0 Then
            MessageBox.Show("Atenção! Valor total da venda inválido.", "Atenção!", MessageBoxButtons.OK, MessageBoxIcon.Error)
            modiPDV.HabilitaForm(Me)
            lblErrosVenda.Text = "Atenção! Valor total da venda inválido."
            Exit Sub
        End If
        If modiPDV.RetornaZero(txtDesconto.Text) < 0 Then
            MessageBox.Show("Atenção! Desconto não pode ser menor que zero.", "Atenção!", MessageBoxButtons.OK, MessageBoxIcon.Error)
            modiPDV.HabilitaForm(Me)
            lblErrosVenda.Text = "Atenção! Desconto não pode ser menor que zero."
            Exit Sub
        End If
        If modiPDV.RetornaZero(txtAcrescimo.Text) < 0 Then
            MessageBox.Show("Atenção! Acrescimo não pode ser menor que zero.", "Atenção!", MessageBoxButtons.OK, MessageBoxIcon.Error)
            modiPDV.HabilitaForm(Me)
            lblErrosVenda.Text = "Atenção! Acrescimo não pode ser menor que zero."
            Exit Sub
        End If
        ' Runs only when payment condition control is on and its panel is showing; with the panel
        ' hidden none of the schedule rules below apply. The selected condition must exist and
        ' return a row, and its first row supplies the tolerance, the installment count and the
        ' day intervals.
        If modiPDV.UtilizarControleCondicaoPagamentoVendas And pnlCondicaoPagamento.Visible Then
            If cmbCodCondicaoPagamento.SelectedValue = 0 Then
                MessageBox.Show("Atenção! Selecione a condição de pagamento.", "Atenção!", MessageBoxButtons.OK, MessageBoxIcon.Error)
                modiPDV.HabilitaForm(Me)
                lblErrosVenda.Text = "Atenção! Selecione a condição de pagamento."
                Exit Sub
            End If
            Dim dataSetCondicoesPagamento As DataSet = modiPDV.RetornaCondicoes(cmbCodCondicaoPagamento.SelectedValue)
            If dataSetCondicoesPagamento.Tables(0).Rows.Count = 0 Then
                MessageBox.Show("Atenção! Condição de pagamento não definida.", "Atenção!", MessageBoxButtons.OK, MessageBoxIcon.Error)
                modiPDV.HabilitaForm(Me)
                lblErrosVenda.Text = "Atenção! Condição de pagamento não definida."
                Exit Sub
            End If
            ' Carencia is the tolerance in days on each side of the expected due date and Parcelas
            ' the installment count the condition demands. Both pass through RetornaZero before
            ' conversion; a tolerance of 0 means an installment date must match its expected date
            ' exactly.
            Dim carencia = Convert.ToInt32(modiPDV.RetornaZero(dataSetCondicoesPagamento.Tables(0).Rows(0).Item("Carencia")))
            Dim condicaoPagamentoParcelas = Convert.ToInt32(modiPDV.RetornaZero(dataSetCondicoesPagamento.Tables(0).Rows(0).Item("Parcelas")))

            Dim quantidadeParcelasAdicionadasVenda = ParcelasVenda.Count

            ' IntervaloDias is a slash-separated list of day counts. Example: "30/60/90" gives
            ' three intervals, one per installment, while "30" gives a single interval reused for
            ' every installment.
            Dim intervalos As String() = dataSetCondicoesPagamento.Tables(0).Rows(0).Item("IntervaloDias").Split("/")

            Dim quantidadeDiasFaixaParcela As Integer = 0
            If Not testaVendaTEF Then
                ' Outside test mode the number of installments on screen must equal the
                ' condition's Parcelas, and then also the number of intervals unless there is only
                ' one. Example: a 3-installment condition with "30/60" fails here; with "30" it
                ' passes and 30 days apply to all three.
                If Not quantidadeParcelasAdicionadasVenda = condicaoPagamentoParcelas Then
                    MessageBox.Show("Atenção! A quantidade de parcelas adicionada (" + quantidadeParcelasAdicionadasVenda.ToString() + ") esta diferente da quantidade configurada na condição de pagamento (" & condicaoPagamentoParcelas.ToString() & ").", "Atenção!", MessageBoxButtons.OK, MessageBoxIcon.Error)

                    modiPDV.HabilitaForm(Me)
                    lblErrosVenda.Text = "Atenção! A quantidade de parcelas adicionada (" + quantidadeParcelasAdicionadasVenda.ToString() + ") esta diferente da quantidade configurada na condição de pagamento (" & condicaoPagamentoParcelas.ToString() & ")."
                    Exit Sub
                Else
                    If Not quantidadeParcelasAdicionadasVenda = intervalos.Count Then
                        If intervalos.Count > 1 Then
                            MessageBox.Show("Atenção! A quantidade de parcelas da condição de pagamento não confere com os intervalos da condição de pagamento.", "Atenção!", MessageBoxButtons.OK, MessageBoxIcon.Error)

                            modiPDV.HabilitaForm(Me)
                            lblErrosVenda.Text = "Atenção! A quantidade de parcelas da condição de pagamento não confere com os intervalos da condição de pagamento."
                            Exit Sub
                        End If
                    End If
                End If
            End If

            ' dataParcela is the expected due date being built and starts at today's date.
            ' indexIntervalo counts only the installments actually checked; it picks the interval
            ' and numbers the installment in the error message. quantidadeDiasPorPxInt keeps the
            ' previous interval so the month rule can see the step between intervals.
            Dim dataParcela As DateTime = Format(Now, "dd/MM/yyyy")
            Dim indexIntervalo As Integer = 0
            ' FormasParcelamento is read from general configuration row 1; only the value 0 lets a
            ' 30-day step move the date by calendar months below.
            Dim tipoFormaParcelamento As Integer = Convert.ToInt32(modiPDV.RetornaZero(modiPDV.PegaCampo("TAB_ConfiguradorGeral", "FormasParcelamento", 1)))
            Dim descobrirBandeiraCartao As Boolean = False
            Dim usarVencimentoOriginalTEF As Boolean = False
            Dim usarVencimentoOriginalPix As Boolean = False
            Dim codFormasPagamento As Integer = 0
            Dim quantidadeDiasPorPx As Integer = 0
            Dim quantidadeDiasPorPxInt As Integer = 0
            Dim quantidadeDiasUteisSomar As Integer = 0
            'Considera o dia atual como primeiro dia para calcular o vencimento de cada parcela
            For Each parcela In ParcelasVenda
                ' The three flags are reset for each installment. Payment form code 1 sets
                ' usarVencimentoOriginalPix; code 3 sets usarVencimentoOriginalTEF when the brand
                ' description contains PIX in any letter case, and descobrirBandeiraCartao
                ' otherwise. Any other code leaves all three False and is checked by the plain
                ' interval rules.
                usarVencimentoOriginalPix = False
                descobrirBandeiraCartao = False
                usarVencimentoOriginalTEF = False
                codFormasPagamento = parcela.CodFormasPagamento
                If codFormasPagamento = 1 Then
                    usarVencimentoOriginalPix = True
                ElseIf codFormasPagamento = 3 Then
                    If parcela.DescricaoBandeiraCartao.ToUpper.Contains("PIX") Then
                        usarVencimentoOriginalTEF = True
                    Else
                        descobrirBandeiraCartao = True
                    End If
                End If

                ' Installments with either original-date flag skip the whole check and do not
                ' advance indexIntervalo, so they consume no interval. Example: with "30/60" and a
                ' code 1 installment placed between two others, 30 and 60 are matched to the other
                ' two.
                If usarVencimentoOriginalPix Or usarVencimentoOriginalTEF Then
                    'Não faz validação para parcelas em dinheiro ou PIX
                Else
                    If parcela.TipoCartao = 0 Then
                        ' For TipoCartao 0 the receiving days are read from
                        ' TAB_BandeirasCartaoTaxasCredito by brand and by the card's total
                        ' installment count. Only whether the result is zero matters here: a
                        ' non-zero value makes the date restart from today with the first
                        ' interval.
                        quantidadeDiasFaixaParcela = ConversorHelper.Int(modiPDV.PegaCampo("", "DiasRecebimentoCreditoFaixaParcela", 0, $"SELECT DiasRecebimentoCreditoFaixaParcela FROM TAB_BandeirasCartaoTaxasCredito WHERE CodBandeirasCartao = {parcela.CodBandeirasCartao} AND Parcela = {parcela.TotalParcelasCartao}"))
                    End If

                    If quantidadeDiasFaixaParcela = 0 Then
                        ' With several intervals each installment restarts from today and takes
                        ' its own entry, so "30/60/90" counts 30, 60 and 90 days from today. With
                        ' one interval the date is not reset, so each installment adds the same
                        ' step to the previous expected date.
                        If intervalos.Count > 1 Then
                            'Tera um intervalo por parcela
                            dataParcela = Format(Now, "dd/MM/yyyy")

                            quantidadeDiasPorPx = intervalos(indexIntervalo)
                        Else
                            'apenas um intervalo para todas as parcelas
                            quantidadeDiasPorPx = intervalos(0)
                        End If
                    Else
                        dataParcela = Format(Now, "dd/MM/yyyy")
                        quantidadeDiasPorPx = intervalos(0)
                    End If

                    '############### código extra, caso tenha 30 dias, aumentar meses pra fechamento ###############
                    'essa parte converte de dias pra mês, pra pegar o mês correto(atual)
                    'e diminuir o valor correto no ultimo if
                    If quantidadeDiasPorPx - quantidadeDiasPorPxInt = 30 And Not descobrirBandeiraCartao And tipoFormaParcelamento = 0 Then
                        dataParcela = dataParcela.AddMonths(quantidadeDiasPorPx / 30)
                    Else
                        ' Every other case adds the interval as plain days to the current expected
                        ' date.
                        dataParcela = dataParcela.AddDays(Convert.ToDouble(modiPDV.RetornaZero(quantidadeDiasPorPx)))
                    End If

                    'Gera o vencimento em dias úteis para cartões ou conforme a configuração
                    If descobrirBandeiraCartao OrElse ConversorHelper.Bool(modiPDV.PegaCampo("TAB_ConfiguradorGeral", "GerarVencimentoParcelasEmDiasUteis", 1)) Then
                        quantidadeDiasUteisSomar = DateHelper.DiasCorridos(dataParcela)
                        dataParcela = Format(dataParcela.AddDays(quantidadeDiasUteisSomar), "dd/MM/yyyy")
                    End If

                    '############### código extra, caso tenha 30 dias, aumentar meses pra fechamento ###############

                    Dim dataLimiteAtual As Date = dataParcela.AddDays(carencia)
                    ' The accepted range is the expected date plus and minus Carencia days, bounds
                    ' included. Example: expected 10/04 with Carencia 5 accepts 05/04 to 15/04; an
                    ' installment dated 16/04 stops the sale, named by indexIntervalo + 1.
                    Dim dataLimiteAnterior As Date = dataParcela.AddDays(-carencia)

                    If parcela.Data > dataLimiteAtual Or parcela.Data < dataLimiteAnterior Then
                        MessageBox.Show("Atenção! O vencimento da parcela " & (indexIntervalo + 1).ToString & " deve estar entre as datas " & Format(dataLimiteAnterior, "dd/MM/yyyy") & " e " & Format(dataLimiteAtual, "dd/MM/yyyy") & ".", "Atenção!", MessageBoxButtons.OK, MessageBoxIcon.Error)

                        modiPDV.HabilitaForm(Me)
                        lblErrosVenda.Text = "Atenção! O vencimento da parcela " & (indexIntervalo + 1).ToString & " deve estar entre as datas " & Format(dataLimiteAnterior, "dd/MM/yyyy") & " e " & Format(dataLimiteAtual, "dd/MM/yyyy") & "."
                        Exit Sub
                    End If

                    'Caso o usuário altere o dia, precisa apagar o valor somado da data final. Ex: Venda comcarência de 14 dias e o dia é 18/03/2021. A data que vai ser gravada é dia 01/04/2021, e o usuário altera apenas o dia para 25/04/2021. Por esse motivo, estou subtraindo os dias úteis somados.
                    dataParcela = Format(dataParcela.AddDays(-quantidadeDiasUteisSomar), "dd/MM/yyyy")

                    ' Advanced only for installments that were checked, so with several intervals
                    ' the next checked installment reads the next entry.
                    indexIntervalo += 1

                    ' Stored only with several intervals. With a single interval the previous
                    ' value stays 0, so a lone "30" always meets the 30-day month rule and each
                    ' installment lands one more month after the previous one.
                    If intervalos.Count > 1 Then
                        quantidadeDiasPorPxInt = quantidadeDiasPorPx
                    End If
                End If
            Next
        End If

        ' The sale header, items and installments are reloaded from their serialized files, so
        ' every step below, including the TEF and POS steps that rewrite the installment file,
        ' works on the stored state.
        Call Entidades.Serializacao(Of Entidades.Venda).Deserialize(Venda, Entidades.Enumerados.pathArquivo.Venda)
        Call Entidades.Serializacao(Of Entidades.ItemVenda).Deserialize(ItensVenda, Entidades.Enumerados.pathArquivo.ItemVenda)
        Call Entidades.Serializacao(Of Entidades.ParcelasVenda).Deserialize(ParcelasVenda, Entidades.Enumerados.pathArquivo.ParcelasVenda)

        ' The nature's first row supplies EmiteNota and later the allowed payment forms, series,
        ' species, message and gift voucher flag; Rows(0) assumes the selected nature returns a
        ' row.
        Dim Natureza As DataTable = modiPDV.RetornaDadosNatureza(cmbNatureza.SelectedValue)
        Dim EmiteNota As Boolean = Natureza.Rows(0).Item("EmiteNota")

        ' Final-consumer sales carry two extra limits: no freight when the nature issues a note,
        ' and no controlled product among the items.
        If Val(txtCodClientes.Text) = modiPDV.Configuracao.CodClientesConsumidorFinal Then
            If EmiteNota = True Then
                'Verifica se tem frete e só permite cadastrar caso tenha frete
                If modiPDV.RetornaZero(lblTotalFrete.Text) > 0 Then
                    MessageBox.Show("Atenção: Não é possível realizar venda com frete para consumidor final! Verifique.", "Atenção!", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    modiPDV.HabilitaForm(Me)
                    lblErrosVenda.Text = "Atenção: Não é possível realizar venda com frete para consumidor final! Verifique."
                    Exit Sub
                End If
            End If

            'Verifica se tem produto controlado e só permite cadastrar caso não tenha.  
            'Foi colocada essa validação para verificar se tem produto controlado sem a necessidade de varrer gridProdutos, que pode estar mostrando somente os produtos dos últimos dias.
            Dim codigosProdutosAdicionadosVenda As String = String.Empty
            ' The product codes of the items are joined with commas for an IN list. Example: items
            ' 12, 15 and 12 give "12,15,12"; a repeated code does not raise the count, which
            ' counts matching TAB_Produtos rows.
            For Each itemVenda In ItensVenda
                If codigosProdutosAdicionadosVenda = String.Empty Then
                    codigosProdutosAdicionadosVenda = itemVenda.CodProdutos
                Else
                    codigosProdutosAdicionadosVenda += "," & itemVenda.CodProdutos
                End If
            Next

            Dim sqlVerificarControlado = "  Select count(prod.Cod) as count "
            sqlVerificarControlado += " From TAB_Produtos prod "
            sqlVerificarControlado += " Where prod.ProdutoControlado = 1 "
            sqlVerificarControlado += " And prod.Cod in (" & codigosProdutosAdicionadosVenda & ")"
            ' PegaCampo runs the given SQL and reads its count column; one controlled product
            ' among the items is enough to block the sale.
            Dim quantidadeProdutosControlados = modiPDV.RetornaZero(modiPDV.PegaCampo("", "count", 0, sqlVerificarControlado))

            If quantidadeProdutosControlados > 0 Then
                MessageBox.Show("Atenção! Não é possível realizar venda com produto controlado para consumidor final!", "Atenção!", MessageBoxButtons.OK, MessageBoxIcon.Error)
                modiPDV.HabilitaForm(Me)
                lblErrosVenda.Text = "Atenção! Não é possível realizar venda com produto controlado para consumidor final!"
                Exit Sub
            End If
        End If

        'Verifica se tem frete e só permite cadastrar caso tenha frete e transportador informados 
        If modiPDV.RetornaZero(lblTotalFrete.Text) > 0 And EmiteNota = True Then
            If modiPDV.RetornaBranco(txtTransportador.Text) = "" Then
                MessageBox.Show("Atenção: Venda com frete é obrigatório informar o transportador! Verifique.", "Atenção!", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                modiPDV.HabilitaForm(Me)
                lblErrosVenda.Text = "Atenção: Venda com frete é obrigatório informar o transportador! Verifique."
                Exit Sub
            End If
        Else
            txtTransportador.Text = ""
        End If

        Dim LinkHTML As String = ""
        ' Reset on each call, recursive ones included, so a pre-sale choice from an earlier
        ' attempt cannot carry over. It becomes True only through the PreVenda setting below and
        ' stays False in test mode, because that whole block is skipped.
        GerarApenasPreVenda = False

        If testaVendaTEF = False Then
            ' Any installment using TEF sends the operator straight to the CPF/CNPJ modal and
            ' never to a pre-sale. Without TEF the PreVenda setting decides, and only Case 1 or a
            ' Yes answer in Case 2 ends up generating just a pre-sale.
            If ParcelasVenda.Any(Function(x) x.UtilizaTef) Then
                'Mostra a janela para adicionar o CPF / CNPJ do cliente onde vai cair nessa função AbreModalInformarCpfCnpj, essa função vai ter uma condição caso alguma forma de pagemento utilize TEF, cartão de crédito ou uma condição ativada no WEB "OBRIGAR_CPF_VENDA_COM_FINALIZACAO_TEF"
                AbreModalInformarCpfCnpj()
            Else
                Select Case modiPDV.Configuracao.PreVenda
                    Case 1
                        'Caso o PDV esteja configurado para somente pré-venda, pula direto para gerar pré-venda
                        GerarApenasPreVenda = True
                    Case 2
                        'Caso o PDV esteja configurado para perguntar se deseja gerar pré_nfe, exibe essa mensagem
                        Dim result As DialogResult = MessageBox.Show("Realizar Pré-Venda? (Clique em SIM para realizar a Pré-Venda ou clique em NÃO para realizar uma venda normal)", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2)
                        If result = DialogResult.Yes Then
                            GerarApenasPreVenda = True
                        Else
                            'Caso o PDV esteja configurado para não perguntar nada, pula direto pra pedir o CPF na tela de finalização
                            AbreModalInformarCpfCnpj()
                        End If
                    Case Else
                        'Caso o PDV esteja configurado para não perguntar nada, pula direto pra pedir o CPF na tela de finalização
                        AbreModalInformarCpfCnpj()
                End Select
            End If
        End If

        Dim solicitarSenhaDesconto As Boolean

        ' The discount password step is skipped only when a minimum-price release was already
        ' granted and neither the discount value nor the percentage now exceeds what was released,
        ' both rounded to 2 places. Example: released 10.00 and 5 percent; changing to 8.00 and 4
        ' percent skips the check, while 12.00 asks again.
        If (ValidouPrecoMinimo AndAlso ConversorHelper.Decimal(FormatHelper.Valor(txtDesconto.Text, 2)) <= ValorDescontoLiberado) AndAlso
                ConversorHelper.Decimal(FormatHelper.Valor(modiPDV.RetornaZero(txtDescontoPercentual.Text), 2)) <= PercentualDescontoLiberado Then 'se alterar o desconto depois de já ter feito a autorizaçao para o desconto em valor R$, depende da venda da liberação ter passado pelo preço mínimo, para evitar quem utilizava o desconto por R$ para evitar chamar o aviso do preço minimo.
            solicitarSenhaDesconto = False
        Else
            solicitarSenhaDesconto = True
        End If
        ' With SolicitarSenhaLiberacaoPreco on, each item is priced net of its own discount and
        ' its share of the general discount, and the web service judges that price. Items below
        ' minimum price or over the item discount limit are gathered for a single password prompt;
        ' any other error reply stops the sale at once.
        If modiPDV.Configuracao.SolicitarSenhaLiberacaoPreco AndAlso solicitarSenhaDesconto Then
            Dim mensagemRetornada As String = ""
            Dim itemIndex As Integer = 0
            Dim ignorarItem As Boolean = True
            Dim descontoGeralDisponivelDistribuir As Decimal = 0.0D
            Dim percentualIteracaoFinal As Decimal = 0.0D
            Dim descontoDisponivelDistribuir As Decimal = 0D
            Dim totalVendaProdutosSemPromocao As Decimal = 0D
            Dim foreachClonedRow() As DataRow
            Dim indexClonedRow As Integer = -1
            Dim itensBanco As DataTable
            itensBanco = modiPDV.ConvertToDataTable(ItensVenda)
            itensBanco.Columns("ValorTotal").ColumnName = "Total" 'O nome da coluna dentro da tabela temporária, tem que ser igual ao nome da coluna dentro do datatable do produto, e esse código esta sendo feito pois os nomes são diferentes, pois um é o nome da view "Total" e outro é o cabeçalho da coluna "ValorTotal"

            'Caso para o PDV o cliente não queira conceder o desconto geral para os itens que estiver com promocao
            If naoConcederDescontoGeralItensPromocao Then

                ' When the store does not extend the general discount to promotion items, the
                ' spreading base is the total of items with CodRegrasPromocoes 0, and
                ' indexClonedRow becomes the position of the last such row in itensBanco.
                ' Otherwise the base is every item, and indexClonedRow stays -1, as it also does
                ' when no such row exists.
                totalVendaProdutosSemPromocao = Format(ItensVenda.Where(Function(x) x.CodRegrasPromocoes = 0).Sum(Function(x) x.ValorTotal), "0.00") 'Após carregar a ItensVenda, verificar se para o PDV o cliente não queira conceder o desconto geral para os itens que estiver com promocao

                foreachClonedRow = itensBanco.Select("CodRegrasPromocoes = 0")

                If foreachClonedRow.Count > 0 Then
                    indexClonedRow = itensBanco.Rows.IndexOf(foreachClonedRow(foreachClonedRow.Count - 1)) 'Pega o último item da tabela itens que não esta com promocao
                End If
            Else
                totalVendaProdutosSemPromocao = Format(ItensVenda.Sum(Function(x) x.ValorTotal), "0.00")
            End If

            ' CalculaValorDesconto(False) gives the general discount to spread over the items; the
            ' same amount goes to both modiNFCe31 routines so the leftover and the per-item shares
            ' are worked out from one figure.
            descontoDisponivelDistribuir = CalculaValorDesconto(False)
            Dim descontoGeralSobra As Decimal = modiNFCe31.CalculaDiferencaDescontoNota(itensBanco, descontoDisponivelDistribuir, totalVendaProdutosSemPromocao, indexClonedRow, naoConcederDescontoGeralItensPromocao) 'Esse cálculo mostra quantos centavos foram utilizados do valor do desconto, depois de ratear o desconto em cima do valor dos itens, caso seja '0', significa que o rateio foi perfeito e não iremos ter problemas com sobras, caso gere resto, esta gerando uma sobra de centavos.
            Dim produtosLiberacoes As New List(Of Entidades.ProdutoLiberacao)

            'Em ItensVenda, recalcula o PrecoVenda para retirar os descontos gerais, então preciso criar esse foreach aqui para pegar o rateioDesconto, nessa condição que a o loja não deseja conceder  desconto geral para os itens que estiverem em promoção
            For Each itemVenda In ItensVenda
                descontoGeralDisponivelDistribuir = 0D
                modiNFCe31.RateiaDescontoNota(itensBanco, itemIndex, descontoDisponivelDistribuir, totalVendaProdutosSemPromocao, indexClonedRow, naoConcederDescontoGeralItensPromocao, False, descontoGeralSobra, descontoGeralDisponivelDistribuir, percentualIteracaoFinal) 'Aqui é feito o rateio do desconto geral, caso o item tenha desconto por promoção o valor rateado sera '0'.


                ' Net unit price sent for checking. Example: unit 10.00, quantity 2, item discount
                ' 1.00 and a general share of 3.00 give 10.00 - (1.00 + 3.00) / 2 = 8.00.
                ' DescontoUnitarioRateado is cleared first and set again only for items needing
                ' release.
                Dim valorUnitarioLiquido = itemVenda.ValorUnitario - (((itemVenda.ValorDesconto + descontoGeralDisponivelDistribuir)) / itemVenda.Quantidade)
                itemVenda.DescontoUnitarioRateado = 0D
                Mensagem = modiPDV.WS.TestaVendaProduto(itemVenda.CodProdutos, itemVenda.Quantidade, valorUnitarioLiquido, cmbNatureza.SelectedValue, modiPDV.Configuracao.CodEmpresas, 0, False, True, False, False, Venda.CodClientes, "", GerarApenasPreVenda, itemVenda.CodProdutosPrecosTipos, 0, "0", "", "", False, "", "", True, False, 0D, itemVenda.CodRegrasPromocoes, itemVenda.DescontoUnitarioSenhaLiberacao, itemVenda.CodProdutosKitPai)

                ' The two texts are matched as substrings of the reply. Matching items record
                ' table price and net price for the release form and keep their general share per
                ' unit; any other reply flagged by VerificaErro stops the sale.
                If InStr(Mensagem, "Erro: Preço do Produto Abaixo do Preço Mínimo!") <> 0 Or InStr(Mensagem, "Erro: Desconto no item maior que o permitido! Produto") <> 0 Then
                    Dim produtosLiberacao As New Entidades.ProdutoLiberacao
                    produtosLiberacao.Cod = itemVenda.CodProdutos
                    produtosLiberacao.PrecoTabela = itemVenda.PrecoTabela
                    produtosLiberacao.PrecoVenda = valorUnitarioLiquido

                    produtosLiberacoes.Add(produtosLiberacao)

                    mensagemRetornada &= Mensagem & Environment.NewLine

                    itemVenda.DescontoUnitarioRateado = descontoGeralDisponivelDistribuir / itemVenda.Quantidade
                ElseIf Not String.IsNullOrEmpty(modiPDV.VerificaErro(Mensagem)) Then 'Caso tenha retorno diferente de produto abaixo do preço tabela ou produto sem valor de promoção
                    MessageBox.Show(Mensagem, "Erro!", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    modiPDV.HabilitaForm(Me)
                    lblErrosVenda.Text = Mensagem
                    Exit Sub
                End If

                itemIndex += 1
            Next

            ' frmSenhaLiberacao receives the collected messages, this form's size and position and
            ' the product list. Without a release the sale stops; with one, each item gets the
            ' unit discount that the release covers.
            If Not String.IsNullOrEmpty(mensagemRetornada) Then 'Caso tenha retorno diferente de produto abaixo do preço tabela ou produto sem valor de promoção
                Dim frmLib As New frmSenhaLiberacao(mensagemRetornada & " informe a senha de liberação!", Size.Width, Size.Height, Left, Top, produtosLiberacoes)
                frmLib.ShowDialog()

                If Not frmLib.Liberado Then
                    modiPDV.HabilitaForm(Me)
                    lblErrosVenda.Text = mensagemRetornada & " informe a senha de liberação!"
                    Exit Sub
                Else
                    solicitarSenhaDesconto = False
                    For Each itemVenda In ItensVenda
                        'Utilizado para atualizar o item com o valor mínimo + valores que já rateou na rotina de cálculo do desconto.

                        Dim precoMinimo = modiPDV.WS.PegaPrecoMinimoProduto(itemVenda.CodProdutos, cmbNatureza.SelectedValue, modiPDV.Configuracao.CodEmpresas, 0, Venda.CodClientes, itemVenda.CodProdutosPrecosTipos, itemVenda.CodProdutosKitPai)
                        ' The released discount is measured from the higher of minimum price and
                        ' table price, kept to 3 decimals. Example: table 10.00, minimum 9.00,
                        ' unit 10.00, shared 0.50 give 10.00 - 10.00 + 0.50 = 0.50; a minimum of
                        ' 11.00 gives 11.00 - 10.00 + 0.50 = 1.50. A negative result becomes 0.
                        If precoMinimo > itemVenda.PrecoTabela Then
                            itemVenda.DescontoUnitarioSenhaLiberacao = Format(precoMinimo - itemVenda.ValorUnitario + itemVenda.DescontoUnitarioRateado, "#,##0.000")
                        Else
                            itemVenda.DescontoUnitarioSenhaLiberacao = Format(itemVenda.PrecoTabela - itemVenda.ValorUnitario + itemVenda.DescontoUnitarioRateado, "#,##0.000")
                        End If

                        If itemVenda.DescontoUnitarioSenhaLiberacao < 0 Then
                            itemVenda.DescontoUnitarioSenhaLiberacao = 0
                        End If
                    Next
                End If

                ' Reached only after a release. Keeping the releasing user, ValidouPrecoMinimo and
                ' the released value and percentage lets a later call on this form skip the
                ' password for as long as the discount does not grow.
                UsuarioLiberacaoLimiteCredito = frmLib.UsuarioLiberacao
                ValidouPrecoMinimo = True
                ValorDescontoLiberado = ConversorHelper.Decimal(FormatHelper.Valor(txtDesconto.Text, 2))
                PercentualDescontoLiberado = ConversorHelper.Decimal(FormatHelper.Valor(modiPDV.RetornaZero(txtDescontoPercentual.Text), 2))
            End If
        End If

        ' Pre-sale only, with nothing invoiced. An installment whose Pix payment is already
        ' confirmed blocks this path, and only a normal sale remains possible.
        If GerarApenasPreVenda = True Then
            Dim pix As New MOD_Pix(ParcelasVenda)

            If pix.VerificaPagamentoPixConfirmado Then
                MessageBox.Show($"Existe(m) parcelas com pagamentos Pix confirmados. Não é possível prosseguir com pre-venda, apenas com venda normal.", "Atenção!", MessageBoxButtons.OK, MessageBoxIcon.Error)
                modiPDV.HabilitaForm(Me)
                lblErrosVenda.Text = "Existe(m) parcelas com pagamentos Pix confirmados. Não é possível prosseguir com pre-venda, apenas com venda normal."
                Exit Sub
            End If

            ' GravaPreVenda returns either a text containing Erro or the pre-sale code and its
            ' HTML link joined by #.
            Mensagem = GravaPreVenda("", "", True, False)
            If InStr(Mensagem, "Erro") <> 0 Then
                MessageBox.Show(Mensagem, "Erro", MessageBoxButtons.OK, MessageBoxIcon.Error)
                modiPDV.HabilitaForm(Me)
                lblErrosVenda.Text = Mensagem
                Exit Sub
            End If

            ' Example: "123#arquivo" gives CodPreVenda 123 and LinkHTML "arquivo"; the Split
            ' assumes the separator is present.
            CodPreVenda = Convert.ToInt32(modiPDV.RetornaZero(Split(Mensagem, "#")(0)))
            LinkHTML = modiPDV.RetornaBranco(Split(Mensagem, "#")(1))

            'Faz a liberação da Venda Reservada
            If modiPDV.Configuracao.Rede = Entidades.Enumerados.TipoRede.Cliente Then
                If Venda.VendaReservada = True Then
                    modiDB.ExecutaSQLDBLocal("UPDATE TAB_PreVenda SET VendaReservada = 0 Where Cod = " & CodPreVenda)
                    modiDB.ExecutaSQLDBLocal("UPDATE TAB_PreVenda SET CodTerminalVendaReservada = 0 Where Cod = " & Venda.Cod)
                End If
            End If

        Else
            'Valida as condições de Pagamento
            Dim Banco = modiPDV.RetornaZero(Val(cmbCodBancos.SelectedValue))
            ' Full sale path. fiado turns True when cheque, exchange or term installments add up
            ' to more than zero; ValorCartao holds that sum despite its name and later also
            ' triggers the credit limit check.
            Dim acessoWebServiceErro As Boolean = False
            Dim fiado As Boolean = False

            'Verifica se tem cheque, prazo ou A prazo no painel de parcelamento
            Dim ValorCartao = modiPDV.RetornaZero(ParcelasVenda.Where(Function(x) x.CodFormasPagamento = Entidades.Enumerados.FormasPagto.Cheque Or x.CodFormasPagamento = Entidades.Enumerados.FormasPagto.Troca Or x.CodFormasPagamento = Entidades.Enumerados.FormasPagto.aPrazo).Sum(Function(x) x.Valor))

            If ValorCartao > 0 Then
                fiado = True
            End If

            If testaVendaTEF = False Then
                Dim validouFormaPagamento As Boolean = False

                'Valida no caso de não existir parcelas e formas de pagamento.
                If Natureza.Rows(0).Item("FormaPagamentoDinheiro") > 0 Or
                   Natureza.Rows(0).Item("FormaPagamentoCartao") > 0 Or
                   Natureza.Rows(0).Item("FormaPagamentoAPrazo") > 0 Or
                   Natureza.Rows(0).Item("FormaPagamentoCheque") > 0 Or
                   Natureza.Rows(0).Item("FormaPagamentoCredito") > 0 Then

                    ' validouFormaPagamento is set only when the nature allows at least one
                    ' payment form; with none allowed no installment is demanded, and the total
                    ' checks that depend on this flag are skipped.
                    validouFormaPagamento = True

                    ' With the bank selector visible, a bank with no installments is enough: one
                    ' cash installment for the whole net value, dated today, is created through
                    ' GravaParcelas and the list is reloaded from its file. Without the selector
                    ' at least one installment is required.
                    If cmbCodBancos.Visible Then
                        If Banco = 0 And ParcelasVenda.Count = 0 Then
                            MessageBox.Show("Atenção! Deve ser informado o Banco ou as Formas de Pagamento! Verifique.", "", MessageBoxButtons.OK, MessageBoxIcon.Error)
                            modiPDV.HabilitaForm(Me)
                            lblErrosVenda.Text = "Atenção! Deve ser informado o Banco ou as Formas de Pagamento! Verifique."
                            Exit Sub
                        Else
                            If ParcelasVenda.Count = 0 Then
                                modiPDV.GravaParcelas(Format(Now, "dd/MM/yyyy"), modiPDV.RetornaZero(lblValorLiquido.Text), Entidades.Enumerados.FormasPagto.Dinheiro, , Banco)
                                Call Entidades.Serializacao(Of Entidades.ParcelasVenda).Deserialize(ParcelasVenda, Entidades.Enumerados.pathArquivo.ParcelasVenda)
                            End If
                        End If
                    Else
                        If ParcelasVenda.Count < 1 Then
                            MessageBox.Show("Atenção! Deve ser informada a Forma de Pagamento, verifique!", "Atenção!", MessageBoxButtons.OK, MessageBoxIcon.Error)
                            modiPDV.HabilitaForm(Me)
                            lblErrosVenda.Text = "Atenção! Deve ser informada a Forma de Pagamento, verifique!"
                            Exit Sub
                        End If
                    End If
                End If

                ' Change is allowed only against cash and is taken from the last cash installment,
                ' which must be strictly larger. Example: cash 50.00 with change 7.50 leaves Valor
                ' 42.50 and Troco 7.50; cash 7.50 with change 7.50 stops the sale.
                Dim ValorTroco = modiPDV.RetornaZero(lblValorTroco.Text)
                If ValorTroco > 0 Then
                    Dim parcelaDinheiro = ParcelasVenda.LastOrDefault(Function(x) x.CodFormasPagamento = Entidades.Enumerados.FormasPagto.Dinheiro)

                    If parcelaDinheiro Is Nothing Then
                        MessageBox.Show("Atenção! Só é permitido venda com troco, se tiver a forma de pagamento dinheiro adicionada.", "Atenção!", MessageBoxButtons.OK, MessageBoxIcon.Error)
                        modiPDV.HabilitaForm(Me)
                        lblErrosVenda.Text = "Atenção! Só é permitido venda com troco, se tiver a forma de pagamento dinheiro adicionada."
                        Exit Sub
                    Else
                        If parcelaDinheiro.Valor <= ValorTroco Then
                            MessageBox.Show("Atenção! Valor da forma de pagameto em dinheiro é menor do que o valor do troco.", "Atenção!", MessageBoxButtons.OK, MessageBoxIcon.Error)
                            modiPDV.HabilitaForm(Me)
                            lblErrosVenda.Text = "Atenção! Valor da forma de pagameto em dinheiro é menor do que o valor do troco."
                            Exit Sub
                        Else
                            parcelaDinheiro.Valor -= ValorTroco
                            parcelaDinheiro.Troco = ValorTroco
                        End If
                    End If
                End If

                'Valida as formas de pagamento permitidas pela natureza de operação quando não for somente pré-venda
                If modiPDV.Configuracao.Rede = Entidades.Enumerados.TipoRede.Cliente And GerarApenasPreVenda = False Then

                    'Verifica no Dinheiro
                    If Natureza.Rows(0).Item("FormaPagamentoDinheiro") = 0 Then
                        ' Inside this branch GerarApenasPreVenda is already False, so only Cliente
                        ' mode decides whether this block runs. Each payment form the nature
                        ' forbids must total zero among the installments.
                        If modiPDV.RetornaZero(ParcelasVenda.Where(Function(x) x.CodFormasPagamento = Entidades.Enumerados.FormasPagto.Dinheiro).Sum(Function(x) x.Valor)) > 0 Then
                            MessageBox.Show("Erro: Foi informado valor para a forma de pagamento 'Dinheiro', mas a natureza de operação utilizada não permite, verifique as formas de pagamento!", "Erro!", MessageBoxButtons.OK, MessageBoxIcon.Error)
                            modiPDV.HabilitaForm(Me)
                            lblErrosVenda.Text = "Erro: Foi informado valor para a forma de pagamento 'Dinheiro', mas a natureza de operação utilizada não permite, verifique as formas de pagamento!"
                            Exit Sub
                        End If
                    End If

                    'Verifica no Cheque
                    If Natureza.Rows(0).Item("FormaPagamentoCheque") = 0 Then
                        If modiPDV.RetornaZero(ParcelasVenda.Where(Function(x) x.CodFormasPagamento = Entidades.Enumerados.FormasPagto.Cheque).Sum(Function(x) x.Valor)) > 0 Then
                            MessageBox.Show("Erro: Foi informado valor para a forma de pagamento 'Cheque', mas a natureza de operação utilizada não permite, verifique as formas de pagamento!", "Erro!", MessageBoxButtons.OK, MessageBoxIcon.Error)
                            modiPDV.HabilitaForm(Me)
                            lblErrosVenda.Text = "Erro: Foi informado valor para a forma de pagamento 'Cheque', mas a natureza de operação utilizada não permite, verifique as formas de pagamento!"
                            Exit Sub
                        End If
                    End If

                    'Verifica no Cartão
                    If Natureza.Rows(0).Item("FormaPagamentoCartao") = 0 Then
                        If modiPDV.RetornaZero(ParcelasVenda.Where(Function(x) x.CodFormasPagamento = Entidades.Enumerados.FormasPagto.Cartão).Sum(Function(x) x.Valor)) > 0 Then
                            MessageBox.Show("Erro: Foi informado valor para a forma de pagamento 'Cartão', mas a natureza de operação utilizada não permite, verifique as formas de pagamento!", "Erro!", MessageBoxButtons.OK, MessageBoxIcon.Error)
                            modiPDV.HabilitaForm(Me)
                            lblErrosVenda.Text = "Erro: Foi informado valor para a forma de pagamento 'Cartão', mas a natureza de operação utilizada não permite, verifique as formas de pagamento!"
                            Exit Sub
                        End If
                    End If

                    'Verifica no Faturado
                    If Natureza.Rows(0).Item("FormaPagamentoAPrazo") = 0 Then
                        If modiPDV.RetornaZero(ParcelasVenda.Where(Function(x) x.CodFormasPagamento = Entidades.Enumerados.FormasPagto.aPrazo).Sum(Function(x) x.Valor)) > 0 Then
                            MessageBox.Show("Erro: Foi informado valor para a forma de pagamento 'A Prazo', mas a natureza de operação utilizada não permite, verifique as formas de pagamento!", "Erro!", MessageBoxButtons.OK, MessageBoxIcon.Error)
                            modiPDV.HabilitaForm(Me)
                            lblErrosVenda.Text = "Erro: Foi informado valor para a forma de pagamento 'A Prazo', mas a natureza de operação utilizada não permite, verifique as formas de pagamento!"
                            Exit Sub
                        End If
                    End If

                    ' With BloquearNotasFormasPagamentoDiferente on and a payment form validated,
                    ' the installment sum must equal the net value exactly. Example: net 99.90
                    ' with installments totalling 100.00 stops here.
                    If validouFormaPagamento AndAlso ConversorHelper.Bool(modiPDV.PegaCampo("TAB_ConfiguradorGeral", "BloquearNotasFormasPagamentoDiferente", 1)) AndAlso Not ConversorHelper.Decimal(ParcelasVenda.Sum(Function(x) x.Valor)) = ConversorHelper.Decimal(lblValorLiquido.Text) Then
                        MessageBox.Show("Total da nota não pode ser diferente do total das formas de pagamento.", "Atenção!", MessageBoxButtons.OK, MessageBoxIcon.Error)
                        modiPDV.HabilitaForm(Me)
                        lblErrosVenda.Text = "Total da nota não pode ser diferente do total das formas de pagamento."
                        Exit Sub
                    End If
                End If

                'Validação do vale presente.
                If modiPDV.Configuracao.Rede = Entidades.Enumerados.TipoRede.Servidor Then
                    ' In Servidor mode the gift voucher ID is kept only when the nature demands
                    ' one, and then it must be filled; otherwise the field is cleared before it is
                    ' sent with the sale.
                    If modiPDV.ObrigarInformarValePresente(ConversorHelper.Int(txtNatureza.Text)) = False Then
                        txtIDValePresente.Text = ""
                    Else
                        If txtIDValePresente.Text = "" Then
                            MessageBox.Show("Erro: Informe o ID do vale presente.", "Atenção!", MessageBoxButtons.OK, MessageBoxIcon.Error)
                            modiPDV.HabilitaForm(Me)
                            lblErrosVenda.Text = "Erro: Informe o ID do vale presente."
                            Exit Sub
                        End If

                    End If
                End If

                'Validação para não permitir data da forma de pagamento menor que a data de emissão
                If Not GerarApenasPreVenda Then
                    ' Cash installments cannot be dated before today; only the date part is
                    ' compared, so any time of the current day passes.
                    For Each parcela In ParcelasVenda.Where(Function(x) x.CodFormasPagamento = Entidades.Enumerados.FormasPagto.Dinheiro)
                        If parcela.Data.Date < Date.Now.Date Then
                            MessageBox.Show("Atenção! A data da forma de pagamento não pode ser menor que a data de emissão. Verifique.", "Atenção!", MessageBoxButtons.OK, MessageBoxIcon.Error)
                            modiPDV.HabilitaForm(Me)

                            lblErrosVenda.Text = "Atenção! A data da forma de pagamento não pode ser menor que a data de emissão. Verifique."
                            Exit Sub
                        End If
                    Next

                    ' In Servidor mode MOD_Pix checks the Pix installments for this customer, and
                    ' a reply that VerificaErro treats as an error stops the sale.
                    If modiPDV.Configuracao.Rede = Entidades.Enumerados.TipoRede.Servidor Then
                        Dim pix As New MOD_Pix(ParcelasVenda, ConversorHelper.Int(txtCodClientes.Text))
                        Dim mensagemRetornoValidacaoPix As String = pix.VerificaPagamentoPix()

                        If Not String.IsNullOrEmpty(modiPDV.VerificaErro(mensagemRetornoValidacaoPix)) Then
                            MessageBox.Show(mensagemRetornoValidacaoPix, "Atenção!", MessageBoxButtons.OK, MessageBoxIcon.Error)

                            modiPDV.HabilitaForm(Me)
                            lblErrosVenda.Text = mensagemRetornoValidacaoPix
                            Exit Sub
                        End If
                    End If
                End If

                'verifica os DiasRecebimentoDebito e DiasRecebimentoCredito conforme a bandeira e TipoCartao nas parcelas
                If modiPDV.Configuracao.UtilizaTef Then
                    ' For the TEF types TEFDual, Ciotef, ZooP or the value 4, card installments
                    ' marked for TEF that have no finalization code are charged now if the
                    ' operator agrees; refusing stops the sale.
                    If modiPDV.Configuracao.TipoTEF = Jalritor.TEF.Enumerados.TipoTEF.TEFDual Or modiPDV.Configuracao.TipoTEF = Jalritor.TEF.Enumerados.TipoTEF.Ciotef Or modiPDV.Configuracao.TipoTEF = Jalritor.TEF.Enumerados.TipoTEF.ZooP Or modiPDV.Configuracao.TipoTEF = 4 Then
                        'Verificar existem parcelas com cartão e que elas não tem codigos de finalização do Pagamento por TEF
                        Dim ParcelasTransacaoCartaoNaoRealizadas = ParcelasVenda.Where(Function(b) b.CodFormasPagamento = Entidades.Enumerados.FormasPagto.Cartão And b.CodigoFinalizacaoTransacaoCartao = String.Empty And b.UtilizaTef) _
                            .GroupBy(Function(b) New With {Key .CodBandeirasCartao = b.CodBandeirasCartao, Key .DescricaoBandeiraCartao = b.DescricaoBandeiraCartao, Key .UtilizaTEF = b.UtilizaTef, Key .TipoCartao = b.TipoCartao},
                                Function(b, e) New With {.CodBandeirasCartao = b.CodBandeirasCartao, .DescricaoBandeiraCartao = b.DescricaoBandeiraCartao, .Valor = e.Sum(Function(x) x.Valor), .UtilizaTEF = b.UtilizaTEF, .TipoCartao = b.TipoCartao}).ToList

                        ' Pending installments are grouped by brand, description, TEF flag and
                        ' card type with their values added up. Example: two installments of the
                        ' same credit brand for 60.00 and 40.00 form one group of 100.00, charged
                        ' as a single TEF sale.
                        If ParcelasTransacaoCartaoNaoRealizadas.Count > 0 Then
                            Dim resultado As DialogResult = MessageBox.Show("Existem parcelas com forma de pagamento cartão não transacionadas! Deseja fazer a transação?", "Atenção!", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
                            If resultado = DialogResult.Yes Then
                                Dim tipoTransacaoTEF As Jalritor.TEF.Enumerados.TipoTEF = Nothing
                                Dim identificacaoEstabelecimento As String = String.Empty
                                ' Configured type 2 uses Ciotef with the company CNPJ as
                                ' establishment ID, 3 uses ZooP and 4 uses Shipay; for any other
                                ' value no case matches, so the transaction keeps the default type
                                ' and an empty ID.
                                Select Case modiPDV.Configuracao.TipoTEF
                                    Case 2
                                        tipoTransacaoTEF = Jalritor.TEF.Enumerados.TipoTEF.Ciotef
                                        identificacaoEstabelecimento = modiPDV.PegaCampo("TAB_Empresas", "CNPJ", modiPDV.Configuracao.CodEmpresas)
                                    Case 3
                                        tipoTransacaoTEF = Jalritor.TEF.Enumerados.TipoTEF.ZooP
                                    Case 4
                                        tipoTransacaoTEF = Jalritor.TEF.Enumerados.TipoTEF.Shipay
                                End Select
                                Dim transacaoTEF As Jalritor.TEF.Transacao = New Jalritor.TEF.Transacao(modiPDV.Configuracao.DiretorioTEF, tipoTransacaoTEF, identificacaoEstabelecimento, modiPDV.Configuracao.InformacoesSubAdquirenciaTEF)
                                Dim moduloTef As New MOD_TEF()
                                For Each transacao In ParcelasTransacaoCartaoNaoRealizadas
                                    ' Each group first confirms any pending TEF transaction. A
                                    ' failing Venda call shows the error, refreshes the grid from
                                    ' the installments and stops, leaving the later groups
                                    ' uncharged.
                                    moduloTef.ConfirmaTransacaoPendenteTEF()
                                    Dim retornoTef As Jalritor.TEF.Entidades.Retorno
                                    Dim quantidadeParcelasTef As Integer
                                    Dim valorTotalParcelasTef As Decimal

                                    Try
                                        retornoTef = transacaoTEF.Venda(transacao.Valor, String.Empty, True)
                                    Catch ex As Exception
                                        MessageBox.Show(ex.Message, "Atenção!", MessageBoxButtons.OK, MessageBoxIcon.Error)
                                        modiPDV.HabilitaForm(Me)
                                        CarregaParcelas() 'Recarrega para deixar as parcelas limpas caso desse erro
                                        lblErrosVenda.Text = ex.Message
                                        Exit Sub
                                    End Try


                                    'Remove as parcelas de cartão da venda caso obtenha sucesso no pagamento Tef.
                                    ParcelasVenda.RemoveAll(Function(x) x.CodFormasPagamento = Entidades.Enumerados.FormasPagto.Cartão And x.UtilizaTef = True And x.CodBandeirasCartao = transacao.CodBandeirasCartao)

                                    'Escrevendo as parcelas no Array ListaParcelas
                                    Call Entidades.Serializacao(Of Entidades.ParcelasVenda).Serialize(ParcelasVenda, Entidades.Enumerados.pathArquivo.ParcelasVenda)
                                    ' The brand's TEF card installments were just removed and the
                                    ' file rewritten, so the installments built from the reply
                                    ' replace them instead of being added beside them.
                                    CarregaParcelas()

                                    quantidadeParcelasTef = retornoTef.QuantidadeParcelas
                                    valorTotalParcelasTef = modiPDV.RetornaZero(transacao.Valor)
                                    ' The amount is split into the installments the reply reports,
                                    ' each rounded to cents, with the last taking the remainder.
                                    ' Example: 100.00 in 3 gives 33.33, 33.33 and 100.00 - 66.66 =
                                    ' 33.34.
                                    Dim ValorParcela As Decimal = transacao.Valor / quantidadeParcelasTef
                                    ValorParcela = Format(ValorParcela, "0.00")
                                    Dim ValorSomado As Decimal = 0D
                                    Dim D_atual As Date = DateTime.Now

                                    Dim diasRecebimento As Integer = 0

                                    ' Receiving days come from the brand's credit or debit setting
                                    ' according to the card type in the reply, staying 0 for any
                                    ' other type.
                                    If retornoTef.TipoCartao = Jalritor.TEF.Enumerados.TipoCartao.Credito Then
                                        diasRecebimento = Convert.ToInt32(modiPDV.RetornaZero(modiPDV.PegaCampo("TAB_BandeirasCartao", "DiasRecebimentoCredito", ConversorHelper.Int(transacao.CodBandeirasCartao))))
                                    ElseIf retornoTef.TipoCartao = Jalritor.TEF.Enumerados.TipoCartao.Debito Then
                                        diasRecebimento = Convert.ToInt32(modiPDV.RetornaZero(modiPDV.PegaCampo("TAB_BandeirasCartao", "DiasRecebimentoDebito", ConversorHelper.Int(transacao.CodBandeirasCartao))))
                                    End If
                                    Dim naoConsiderarDiasUteis As Boolean = ConversorHelper.Bool(modiPDV.PegaCampo("TAB_BandeirasCartao", "NaoConsiderarDiasUteisGerarParcelas", ConversorHelper.Int(transacao.CodBandeirasCartao)))
                                    For I As Integer = 1 To quantidadeParcelasTef
                                        If I = quantidadeParcelasTef Then
                                            ValorParcela = transacao.Valor - ValorSomado
                                        End If

                                        D_atual = DateTime.Now.AddDays(diasRecebimento * I)
                                        If Not naoConsiderarDiasUteis Then
                                            D_atual = D_atual.AddDays(DateHelper.DiasCorridos(D_atual))
                                        End If

                                        Mensagem = modiPDV.GravaParcelas(CStr(D_atual.Date), ValorParcela, Entidades.Enumerados.FormasPagto.Cartão, transacao.CodBandeirasCartao, 0, "", CStr(retornoTef.DataTransacao.Date), FormatHelper.Hora(retornoTef.DataTransacao), retornoTef.IDTransacaoCartao, transacao.DescricaoBandeiraCartao, retornoTef.RedeArquirente, retornoTef.CodigoFinalizacaoTransacaoCartao, retornoTef.FirstVia, retornoTef.SecondVia, 0, transacao.TipoCartao, I, quantidadeParcelasTef, transacao.UtilizaTEF, 0, valorTotalParcelasTef, "", "", "", Nothing, False, retornoTef.NSUCartao)

                                        If InStr(Mensagem, "Erro") <> 0 Then
                                            MsgBox(Mensagem, MsgBoxStyle.Critical)
                                            modiPDV.HabilitaForm(Me)
                                            lblErrosVenda.Text = Mensagem
                                            Exit Sub
                                        End If

                                        ValorSomado += ValorParcela
                                    Next
                                    CarregaParcelas()
                                Next
                                ' After every group is charged the installments are reloaded from
                                ' their file and the grid refreshed, so the later checks and the
                                ' sale itself see the TEF results.
                                Call Entidades.Serializacao(Of Entidades.ParcelasVenda).Deserialize(ParcelasVenda, Entidades.Enumerados.pathArquivo.ParcelasVenda)
                                CarregaParcelas()
                            Else
                                MessageBox.Show("Atenção! Não sera possível concluir a venda, pois existem parcelas com forma de pagamento cartão não transacionadas! Verifique.", "Atenção!", MessageBoxButtons.OK, MessageBoxIcon.Error)
                                modiPDV.HabilitaForm(Me)
                                lblErrosVenda.Text = "Atenção! Não sera possível concluir a venda, pois existem parcelas com forma de pagamento cartão não transacionadas! Verifique."
                                Exit Sub
                            End If
                        End If
                    End If
                End If

                'verifica se há dispositivos POS configurados para o usuário, caso tenha, pega as parcelas de cartão ainda não transacionadas e solicita a transação pelo POS

                Dim dispositivosPOS As List(Of ParametrosSolicitarPagamento) = modiPOS.RetornaDispositivosPOS(modiPDV.Configuracao.CodUsuarioLogado)

                ' POS devices configured for the logged-in user enable this step; with none, card
                ' installments flagged for POS stay as they are.
                If Not IsNothing(dispositivosPOS) AndAlso dispositivosPOS.Any Then

                    'Verificar existem parcelas com cartão e que elas não tem codigos de finalização do Pagamento por POS
                    Dim ParcelasTransacaoCartaoNaoRealizadas = ParcelasVenda.Where(Function(b) b.CodFormasPagamento = Entidades.Enumerados.FormasPagto.Cartão And b.IDTransacaoCartao = String.Empty And b.CodigoFinalizacaoTransacaoCartao = String.Empty And b.UtilizaPos) _
                            .GroupBy(Function(b) New With {Key .CodBandeirasCartao = b.CodBandeirasCartao, Key .DescricaoBandeiraCartao = b.DescricaoBandeiraCartao, Key .UtilizaPos = b.UtilizaPos, Key .TipoCartao = b.TipoCartao},
                                Function(b, e) New With {.CodBandeirasCartao = b.CodBandeirasCartao, .DescricaoBandeiraCartao = b.DescricaoBandeiraCartao, .Valor = e.Sum(Function(x) x.Valor), .UtilizaStone = b.UtilizaPos, .TipoCartao = b.TipoCartao, .NumParcelas = e.Count}).ToList

                    ' Pending here means card, POS flag, and both transaction ID and finalization
                    ' code empty. Groups use the same keys as the TEF step and also count their
                    ' installments in NumParcelas.
                    If ParcelasTransacaoCartaoNaoRealizadas.Count > 0 Then
                        Dim resultado As DialogResult = MessageBox.Show("Existem parcelas com forma de pagamento cartão não transacionadas com POS! Deseja fazer a transação?", "Atenção!", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
                        If resultado = DialogResult.Yes Then
                            Dim cnpjEstabelecimento As String = modiPDV.PegaCampo("TAB_Empresas", "CNPJ", modiPDV.Configuracao.CodEmpresas)

                            For Each transacao In ParcelasTransacaoCartaoNaoRealizadas
                                ' The device used is the first one whose TipoPOS matches the
                                ' brand's POS type; a group with no matching device is skipped and
                                ' keeps its pending installments.
                                Dim tipoPos = modiPOS.BuscaTipoPOSBandeiraCartao(transacao.CodBandeirasCartao)

                                Dim dispositivoPOS As ParametrosSolicitarPagamento = dispositivosPOS.FirstOrDefault(Function(x) x.TipoPOS = tipoPos)

                                If IsNothing(dispositivoPOS) Then
                                    Continue For
                                End If

                                dispositivoPOS.MerchantDocumentNumber = cnpjEstabelecimento
                                dispositivoPOS.TipoPOS = modiPOS.BuscaTipoPOSBandeiraCartao(transacao.CodBandeirasCartao)
                                dispositivoPOS.ValorPagamento = Convert.ToDecimal(transacao.Valor)
                                dispositivoPOS.TipoCartao = transacao.TipoCartao
                                ' TipoCartao 0 sends the grouped installment count to the
                                ' terminal; any other card type is sent as a single payment.
                                If dispositivoPOS.TipoCartao = 0 Then
                                    dispositivoPOS.Parcelas = transacao.NumParcelas
                                Else
                                    dispositivoPOS.Parcelas = 1
                                End If

                                dispositivoPOS.DescricaoBandeira = transacao.DescricaoBandeiraCartao

                                Dim retornoPOS As RetornoTransacaoPOS = modiPOS.asParametros(dispositivoPOS, True).SolicitarPagamento()

                                ' On error the form is re-enabled and the sale stops; groups
                                ' processed before this one keep their replaced installments.
                                If retornoPOS.OcorreuErro Then
                                    modiPDV.HabilitaForm(Me)
                                    Exit Sub
                                Else
                                    'Remove as parcelas de cartão da venda caso obtenha sucesso no pagamento pelo POS.
                                    ParcelasVenda.RemoveAll(Function(x) x.CodFormasPagamento = Entidades.Enumerados.FormasPagto.Cartão And x.UtilizaPos = True And x.CodBandeirasCartao = transacao.CodBandeirasCartao)

                                    'Escrevendo as parcelas no Array ListaParcelas
                                    Call Entidades.Serializacao(Of Entidades.ParcelasVenda).Serialize(ParcelasVenda, Entidades.Enumerados.pathArquivo.ParcelasVenda)

                                    ' On success the brand's POS card installments have been
                                    ' removed and are replaced by NumParcelas new ones split as in
                                    ' the TEF step, due one month apart starting a month from
                                    ' today, carrying the POS transaction ID and the TEF flag
                                    ' False.
                                    Dim quantidadeParcelasTef As Integer = transacao.NumParcelas
                                    Dim valorTotalParcelasTef As Decimal = modiPDV.RetornaZero(transacao.Valor)

                                    Dim valorParcela As Decimal = transacao.Valor / quantidadeParcelasTef
                                    valorParcela = Format(valorParcela, "0.00")

                                    Dim valorSomado As Decimal = 0D

                                    For i As Integer = 1 To quantidadeParcelasTef
                                        If i = quantidadeParcelasTef Then
                                            valorParcela = transacao.Valor - valorSomado
                                        End If

                                        'Passando 0 no banco pois o pagamento por cartão não verifica o codBanco
                                        Mensagem = modiPDV.GravaParcelas(CStr(Now.AddMonths(i).Date), valorParcela, Entidades.Enumerados.FormasPagto.Cartão, transacao.CodBandeirasCartao, 0, "", "", "", retornoPOS.IDTransacao, transacao.DescricaoBandeiraCartao, "", "", "", "", 0, transacao.TipoCartao, i, quantidadeParcelasTef, False, 0, valorTotalParcelasTef, "", "", "", Nothing, False, "")

                                        If InStr(Mensagem, "Erro") <> 0 Then
                                            MsgBox(Mensagem, MsgBoxStyle.Critical)
                                            modiPDV.HabilitaForm(Me)
                                            Exit Sub
                                        End If

                                        valorSomado += valorParcela
                                    Next
                                    Call Entidades.Serializacao(Of Entidades.ParcelasVenda).Deserialize(ParcelasVenda, Entidades.Enumerados.pathArquivo.ParcelasVenda)
                                End If
                            Next
                            Call Entidades.Serializacao(Of Entidades.ParcelasVenda).Deserialize(ParcelasVenda, Entidades.Enumerados.pathArquivo.ParcelasVenda)
                            CarregaParcelas()
                        Else
                            MessageBox.Show("Atenção! Não sera possível concluir a venda, pois existem parcelas com forma de pagamento cartão não transacionadas! Verifique.", "Atenção!", MessageBoxButtons.OK, MessageBoxIcon.Error)
                            modiPDV.HabilitaForm(Me)
                            Exit Sub
                        End If
                    End If
                End If

                ' Verifica se tem cliente
                If ParcelasVenda.Count > 0 Then 'Verifica o crédito do cliente.
                    ' Credit or advance installments are refused for the final-consumer code.
                    Dim Credito = modiPDV.RetornaZero(ParcelasVenda.Where(Function(x) x.CodFormasPagamento = Entidades.Enumerados.FormasPagto.Credito).Sum(Function(x) x.Valor))

                    If Credito > 0 Then 'Se tiver crédito com o cliente, 
                        'Se for consumidor final 
                        If modiPDV.Configuracao.CodClientesConsumidorFinal = Val(txtCodClientes.Text) Then
                            'Não pode finalizar venda.
                            MessageBox.Show("Atenção! Não é permitida venda para consumidor final, com crédito/adiantamento! Verifique.", "Atenção!", MessageBoxButtons.OK, MessageBoxIcon.Error)
                            modiPDV.HabilitaForm(Me)
                            lblErrosVenda.Text = "Atenção! Não é permitida venda para consumidor final, com crédito/adiantamento! Verifique."
                            Exit Sub
                        End If
                    End If
                End If

                'Venda a prazo
                If fiado = True Then
                    'Não permite venda para consumidor final a prazo
                    If modiPDV.Configuracao.CodClientesConsumidorFinal = Val(txtCodClientes.Text) Then
                        ' Term sales are never allowed for the final-consumer code.
                        MessageBox.Show("Atenção! Venda a Prazo não é permitida para consumidor final, verifique!", "Atenção!", MessageBoxButtons.OK, MessageBoxIcon.Error)
                        modiPDV.HabilitaForm(Me)
                        lblErrosVenda.Text = "Atenção! Venda a Prazo não é permitida para consumidor final, verifique!"
                        Exit Sub
                    End If
                    If validouFormaPagamento Then
                        'Teste de Total
                        If Not modiPDV.Configuracao.PreVenda = 1 Then
                            ' With a validated payment form and PreVenda other than 1,
                            ' installments minus change must equal the net value exactly.
                            If modiPDV.RetornaZero(ParcelasVenda.Sum(Function(x) x.Valor)) - modiPDV.RetornaZero(lblValorTroco.Text) <> modiPDV.RetornaZero(lblValorLiquido.Text) Then
                                MessageBox.Show("Atenção! Valor líquido da venda difere do valor das forma de pagamento.", "Atenção!", MessageBoxButtons.OK, MessageBoxIcon.Error)
                                modiPDV.HabilitaForm(Me)
                                lblErrosVenda.Text = "Atenção! Valor líquido da venda difere do valor das forma de pagamento."
                                Exit Sub
                            End If
                        End If
                    End If
                End If
            End If

            ' Credit limit check for sales with cheque, exchange or term values; a LimiteCredito
            ' setting of 0 turns it off. The web call runs with a 20-second timeout and the large
            ' default is restored afterwards.
            Dim ValorLimiteCredito As Decimal = 0
            If (ValorCartao > 0) AndAlso Not GerarApenasPreVenda Then
                'Verificação do limite de Crédito do CLiente
                If modiPDV.Configuracao.LimiteCredito = 0 Then
                    'Não checa
                Else
                    Try
                        modiPDV.WS.Timeout = 20000
                        'Verifica o Limite de Credito.
                        ValorLimiteCredito = modiPDV.RetornaLimiteCredito(Val(txtCodClientes.Text), ValorCartao)
                    Catch ex As Exception
                        ' A failed query counts as limit -1 with acessoWebServiceErro set, which
                        ' sends setting 2 to the password prompt instead of a plain refusal.
                        ValorLimiteCredito = -1 'Limite de credito com erro.
                        acessoWebServiceErro = True
                    End Try
                    modiPDV.WS.Timeout = 9999999
                    Dim ValorLimiteCreditoExcedido As Decimal = 0D
                    If ValorLimiteCredito < 0 Then
                        ' A negative result is the balance left after the sale; the figure shown
                        ' is the sale total minus its absolute value. Example: total 500.00 and
                        ' result -120.00 show 380.00.
                        ValorLimiteCreditoExcedido = modiPDV.RetornaZero(lblValorTotalVenda.Text) - (ValorLimiteCredito * -1)
                    End If

                    ' ValorLiberadoLimiteCredito holds the last approved balance, so a new
                    ' approval is needed only when the balance falls below it. Example: approved
                    ' at -120.00, a later -100.00 passes and -150.00 asks again. Setting 1 only
                    ' warns, 2 refuses unless the query failed, 3 always asks for a password.
                    If ValorLimiteCredito < 0 AndAlso ValorLimiteCredito < ValorLiberadoLimiteCredito Then
                        'Cliente com saldo de limite de crédito negativo e VALOR não liberado ainda.

                        Select Case modiPDV.Configuracao.LimiteCredito
                            Case 1
                                'So avisar se ficar negativo 
                                MessageBox.Show("ATENÇÃO! Saldo do limite de crédito excedido." + " Saldo: R$ " + Format(ValorLimiteCreditoExcedido, "###,##0.00"), "Limite de Crédito!", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)

                            Case 2
                                'Não permitir FECHAR venda 
                                If acessoWebServiceErro Then
                                    Dim frmLibCreditoErro As frmSenhaLiberacao = Nothing
                                    If IsNothing(frmLibCreditoErro) Then
                                        frmLibCreditoErro = New frmSenhaLiberacao("Não foi possível consultar o limite de crédito. Para liberar a venda, informe a senha de liberação!", Size.Width, Size.Height, Left, Top, Nothing)
                                        frmLibCreditoErro.ShowDialog()
                                        If frmLibCreditoErro.Liberado = False Then
                                            modiPDV.HabilitaForm(Me)
                                            lblErrosVenda.Text = "Liberação cancelada."
                                            Exit Sub
                                        End If
                                        'Registra o Usuário de Liberação da Faixa de desconto
                                        UsuarioLiberacaoLimiteCredito = frmLibCreditoErro.UsuarioLiberacao
                                        'Armazena o valor que usuário que autorizou
                                        ValorLiberadoLimiteCredito = ValorLimiteCredito
                                    End If
                                Else
                                    MessageBox.Show("ATENÇÃO! Saldo do limite de crédito excedido." + " Saldo: R$ " + Format(ValorLimiteCreditoExcedido, "###,##0.00") + ". Venda não permitida.", "Limite de Crédito!", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)

                                    modiPDV.HabilitaForm(Me)
                                    lblErrosVenda.Text = "ATENÇÃO! Saldo do limite de crédito excedido." + " Saldo: R$ " + Format(ValorLimiteCreditoExcedido, "###,##0.00") + ". Venda não permitida."
                                    Exit Sub
                                End If

                            Case 3
                                Dim frmLibCredito As frmSenhaLiberacao = Nothing
                                If IsNothing(frmLibCredito) Then
                                    'Senha
                                    frmLibCredito = New frmSenhaLiberacao("", 0D, 0D, 0D, 0D, Nothing)
                                    frmLibCredito.ShowDialog()
                                    If frmLibCredito.Liberado = False Then
                                        modiPDV.HabilitaForm(Me)
                                        lblErrosVenda.Text = "Venda não permitida."
                                        Exit Sub
                                    End If
                                    UsuarioLiberacaoLimiteCredito = frmLibCredito.UsuarioLiberacao

                                    'Armazena o valor que usuário que autorizou
                                    ValorLiberadoLimiteCredito = ValorLimiteCredito
                                End If
                        End Select
                    End If
                End If
            End If

            'Faz o teste da Rede 
            If modiPDV.Configuracao.Rede = Entidades.Enumerados.TipoRede.Cliente Then
                ' Overdue-debt check for Cliente mode; since GerarApenasPreVenda is False on this
                ' path, the BloquearVendaClienteDevedor setting and fiado alone decide whether it
                ' runs.
                If Not GerarApenasPreVenda Then
                    Dim BloqueiaClientesDevedores = Convert.ToInt32(modiPDV.RetornaZero(modiPDV.PegaCampo("TAB_ConfiguradorGeral", "BloquearVendaClienteDevedor", 1))) '0 é nao bloquear (nao verifica), 1 é somente bloquear se a venda foi Fiado, 2 verifica sempre.
                    If BloqueiaClientesDevedores > 0 Then
                        If BloqueiaClientesDevedores = 2 Or (BloqueiaClientesDevedores = 1 And fiado = True) Then
                            'Verifica os títulos atrasados
                            'Verifica se tem algum título pendente com esse cliente e pedindo senha caso sim
                            Dim sql = String.Empty

                            'Primeiro pega o campo de ToleranciaAtrasoTitulos no cliente
                            sql =
                                " Select isnull(ToleranciaAtrazoTitulos, 0) as ToleranciaAtrazoTitulos, isnull(tipoDiasToleranciaAtrasoTitulos, 0) as tipoDiasToleranciaAtrasoTitulos"
                            sql += " From TAB_Clientes "
                            sql += " Where Cod = " & modiPDV.RetornaZero(txtCodClientes.Text)

                            ' The customer's own overdue tolerance and its day type come first; a
                            ' tolerance of 0 falls back to general configuration row 1, and the
                            ' resulting pair goes to RetornaSaldoDevedor.
                            Dim tab As DataTable = modiDB.GeraTabela(sql)
                            Dim ToleranciaAtrasoTitulos As Integer = 0
                            Dim tipoDiasToleranciaAtrasoTitulos As Integer = 0
                            If tab.Rows.Count > 0 Then
                                ToleranciaAtrasoTitulos = tab.Rows(0).Item("ToleranciaAtrazoTitulos")
                                tipoDiasToleranciaAtrasoTitulos = tab.Rows(0).Item("tipoDiasToleranciaAtrasoTitulos")
                            End If

                            'Se o cliente nao tiver percentual de tolerancia, vai pro configurdorgeral
                            If ToleranciaAtrasoTitulos = 0 Then
                                sql =
                                    "Select isnull(ToleranciaAtrazoTitulos, 0) as ToleranciaAtrazoTitulos, "
                                sql += " isnull(tipoDiasToleranciaAtrasoTitulos, 0) as tipoDiasToleranciaAtrasoTitulos "
                                sql += " From TAB_ConfiguradorGeral "
                                sql += " Where Cod = 1 "

                                tab = modiDB.GeraTabela(sql)
                                If tab.Rows.Count > 0 Then
                                    ToleranciaAtrasoTitulos = tab.Rows(0).Item("ToleranciaAtrazoTitulos")
                                    tipoDiasToleranciaAtrasoTitulos = tab.Rows(0).Item("tipoDiasToleranciaAtrasoTitulos")
                                End If
                            End If

                            Dim saldoDevedor As Decimal = 0
                            Try
                                modiPDV.WS.Timeout = 20000
                                ' Any positive balance blocks the sale. When the query failed,
                                ' saldoDevedor stays 0, so a password release is asked instead,
                                ' and the releasing user is kept for the pre-sale.
                                saldoDevedor = modiPDV.RetornaSaldoDevedor(Convert.ToInt32(modiPDV.RetornaZero(txtCodClientes.Text)), ToleranciaAtrasoTitulos, tipoDiasToleranciaAtrasoTitulos)
                            Catch ex As Exception
                                acessoWebServiceErro = True
                            End Try
                            modiPDV.WS.Timeout = 9999999

                            If saldoDevedor > 0 Then
                                MessageBox.Show("ATENÇÃO! O Cliente Possui títulos ou cheques vencidos, não é permitida a realização da venda nesse caso.", "Títulos Atrasados!", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                                modiPDV.HabilitaForm(Me)
                                lblErrosVenda.Text = "ATENÇÃO! O Cliente Possui títulos ou cheques vencidos, não é permitida a realização da venda nesse caso."
                                Exit Sub
                            Else
                                If acessoWebServiceErro Then
                                    Dim frmLibSaldoDevedorErro As frmSenhaLiberacao = Nothing
                                    If IsNothing(frmLibSaldoDevedorErro) Then
                                        frmLibSaldoDevedorErro = New frmSenhaLiberacao("Não foi possível consultar o saldo devedor do cliente. Para liberar a venda, informe a senha de liberação!", Size.Width, Size.Height, Left, Top, Nothing)

                                        frmLibSaldoDevedorErro.ShowDialog()
                                        If frmLibSaldoDevedorErro.Liberado = False Then
                                            modiPDV.HabilitaForm(Me)
                                            lblErrosVenda.Text = "Liberação cancelada."
                                            Exit Sub
                                        End If
                                        UsuarioLiberacaoSaldoDevedor = frmLibSaldoDevedorErro.UsuarioLiberacao
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
            End If

            'verifica se tera descontos concedidos
            'Se o Percentual for maior que zero é bloqueada a venda
            If modiPDV.Configuracao.PercentualDescontoMaximoDinheiro > 0 Then
                ' With a maximum cash discount percentage set, any discount requires every
                ' installment to be cash and may not exceed that share of the total. Example:
                ' total 200.00 at 5 percent allows 10.00; 12.00 stops the sale.
                If modiPDV.RetornaZero(lblTotalDescontos.Text) > 0 Then
                    'Verifica se tem desconto nas parcelas.                
                    If modiPDV.RetornaZero(ParcelasVenda.Where(Function(x) Not x.CodFormasPagamento = Entidades.Enumerados.FormasPagto.Dinheiro).Sum(Function(x) x.Valor)) > 0 Then ' Se tiver desconto, só deicha se tiver apenas parcelas de DINHEIRO
                        MessageBox.Show("Atenção! Não é permitido desconto em vendas que possuem formas de pagamento diferente de DINHEIRO! Verifique.", "Atenção!", MessageBoxButtons.OK, MessageBoxIcon.Error)
                        modiPDV.HabilitaForm(Me)
                        lblErrosVenda.Text = "Atenção! Não é permitido desconto em vendas que possuem formas de pagamento diferente de DINHEIRO! Verifique."
                        Exit Sub
                    Else
                        Dim VlDisp As Decimal = modiPDV.FormataValor((modiPDV.RetornaZero(lblValorTotalVenda.Text) * modiPDV.Configuracao.PercentualDescontoMaximoDinheiro) / 100, False)
                        If modiPDV.RetornaZero(lblTotalDescontos.Text) > VlDisp Then
                            MessageBox.Show("Atenção! Valor de desconto maior que o permitido. Percentual permitido " & modiPDV.FormataValor(modiPDV.Configuracao.PercentualDescontoMaximoDinheiro, False) & "%! Verifique.", "Atenção!", MessageBoxButtons.OK, MessageBoxIcon.Error)
                            modiPDV.HabilitaForm(Me)
                            lblErrosVenda.Text = "Atenção! Valor de desconto maior que o permitido. Percentual permitido " & modiPDV.FormataValor(modiPDV.Configuracao.PercentualDescontoMaximoDinheiro, False) & "%! Verifique."
                            Exit Sub
                        End If
                    End If
                End If
            End If

            Try
                ' In Servidor mode a passing billing-rule check turns off item quantity validation
                ' for this run; AplicarRegras then applies the promotions when ValidaRegraPromocao
                ' allows it.
                Dim Regras As New MOD_RegrasPromocoes

                If modiPDV.Configuracao.Rede = Entidades.Enumerados.TipoRede.Servidor Then
                    If Regras.ValidaRegraPromocaoFaturamento(Venda) Then
                        validarQuantidadeItensRegraPromocoes = Evvavex.RegrasPromocoes.Util.Enumerados.ValidarQuantidadeItens.NaoVerificar
                    End If
                End If

                If Regras.ValidaRegraPromocao Then
                    Regras.AplicarRegras(validarQuantidadeItensRegraPromocoes)
                End If
            Catch ex0 As Jalritor.Util.Forms.Menssagens.RegraDeNegocioException
                ' A promotion left out because of quantities offers a choice. No runs
                ' FinalizaVenda again with quantity validation set to Nao and ends this call, so
                ' every check above is repeated; Yes shows the notice and closes this form. Any
                ' other business-rule error keeps the form open.
                If ex0.Message.Contains("Promoção não aplicada, altere a quantidade caso desejar aplicar a promoção") Then
                    Dim messagemSplit = ex0.Message.Split("#")
                    Dim perguntaUsuario = MessageBox.Show(messagemSplit(0) + vbNewLine + "(Para alterar a quantidade clique em SIM, ou clique em NÃO para confirmar a venda)", "Confirmação", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2)
                    If perguntaUsuario = DialogResult.No Then
                        FinalizaVenda(validarQuantidadeItensRegraPromocoes:=Evvavex.RegrasPromocoes.Util.Enumerados.ValidarQuantidadeItens.Nao, testaVendaTEF:=testaVendaTEF)

                        Exit Sub
                    Else
                        Dim notificator As New Jalritor.Util.Forms.Menssagens.Notificator()
                        notificator.asButtonOK.notification(ex0)
                        Close()
                        lblErrosVenda.Text = ex0.Message
                        Exit Sub
                    End If
                Else
                    Dim notificator As New Jalritor.Util.Forms.Menssagens.Notificator()
                    notificator.asButtonOK.notification(ex0)

                    modiPDV.HabilitaForm(Me)
                    lblErrosVenda.Text = ex0.Message
                    Exit Sub
                End If
            End Try

            'Verificação de preço De venda abaixo do preço de custo
            If modiPDV.Configuracao.Rede = Entidades.Enumerados.TipoRede.Cliente Then
                ' Cliente mode checks each item's net unit price and, with
                ' SomentePermitirTabelaPrecosPadraoCliente on, its price table. Problems are
                ' collected and shown together, zero-price ones before table ones.
                Dim str As String = String.Empty
                Dim strProduto As String = String.Empty
                Dim validarListaDePrecos As Boolean = ConversorHelper.Bool(modiPDV.PegaCampo("TAB_ConfiguradorGeral", "SomentePermitirTabelaPrecosPadraoCliente", 1))

                For Each itemVenda In ItensVenda
                    ' The general discount is shared by the item's part of the total, then divided
                    ' per unit. Example: discounts 10.00, item total 50.00 of a 200.00 sale and
                    ' quantity 5 give 10.00 x 0.25 / 5 = 0.50; a unit of 10.00 with no other
                    ' discount nets 9.50. A net of 0 or less is reported.
                    Dim rateioDescontoGeral = modiPDV.RetornaZero(lblTotalDescontos.Text) * (itemVenda.ValorTotal / modiPDV.RetornaZero(lblValorTotalVenda.Text)) / itemVenda.Quantidade
                    Dim precoUnitarioLiquido = itemVenda.ValorUnitario - itemVenda.ValorDescontoUnitario - itemVenda.ValorDescontoUnitarioRegraPromocao - rateioDescontoGeral

                    If precoUnitarioLiquido <= 0 Then
                        If Not str = String.Empty Then
                            str = $"{str}{vbNewLine}"
                        End If

                        str &= $"O valor unitário não pode ser zero! Verifique. Produto Cod [{itemVenda.CodProdutos}], item [{itemVenda.Item}]"
                    End If

                    If ConversorHelper.Int(txtCodClientes.Text) > 0 AndAlso validarListaDePrecos Then
                        Dim sb As New StringBuilder

                        sb.AppendLine(" Select ")
                        sb.AppendLine(" isnull(cli.CodProdutosPrecosTipos, 0) as CodTabelaCliente ")
                        sb.AppendLine(" From TAB_Clientes cli ")
                        sb.AppendLine(" Left Join TAB_ProdutosPrecos pp on cli.CodProdutosPrecosTipos = pp.CodProdutosPrecosTipos ")
                        sb.AppendLine($" Where cli.Cod = {ConversorHelper.Int(txtCodClientes.Text)} ")

                        Dim tab = modiDB.GeraTabela(sb.ToString())

                        If tab.Rows.Count > 0 Then
                            ' A customer table of 0 allows any table; otherwise every item must
                            ' use exactly the customer's table.
                            Dim codTabela = ConversorHelper.Int(tab.Rows(0).Item("CodTabelaCliente"))
                            If codTabela > 0 AndAlso Not codTabela = itemVenda.CodProdutosPrecosTipos Then
                                strProduto += $"Erro: Não é permitido o uso dessa tabela de preços para esse cliente. Somente será permitida a tabela [{codTabela}] no produto [{itemVenda.CodProdutos}]."
                            End If
                        End If
                    End If
                Next

                If str <> String.Empty Then
                    MessageBox.Show(str, "atenção!", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    modiPDV.HabilitaForm(Me)
                    lblErrosVenda.Text = str
                    Exit Sub
                End If

                If Not String.IsNullOrWhiteSpace(strProduto) Then
                    MessageBox.Show(strProduto, "atenção!", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    modiPDV.HabilitaForm(Me)
                    lblErrosVenda.Text = strProduto
                    Exit Sub
                End If
            End If

            ' Defaults are number 0, no series and species CF. Issuing natures take the configured
            ' series, falling back to the nature's, and in Servidor mode the nature's species when
            ' it is not empty. Non-issuing natures use Serie2 for both series and species, with
            ' the same series fallback; no series at all stops the sale.
            Dim NotaNum As String = "0"
            Dim Serie As String = ""
            Dim Especie As String = "CF"
            If EmiteNota = True Then

                'Pega a Serie se a Empresa tiver configurada sera apresentada 
                Serie = modiPDV.Configuracao.Serie
                If Serie = "" Then
                    Serie = ConversorHelper.[String](Natureza.Rows(0).Item("Serie"))
                End If

                If modiPDV.Configuracao.Rede = Entidades.Enumerados.TipoRede.Servidor Then
                    Especie = Natureza.Rows(0).Item("Especie")
                    If Especie = "" Then
                        Especie = "CF"
                    End If
                End If
            Else
                Serie = modiPDV.Configuracao.Serie2
                Especie = modiPDV.Configuracao.Serie2
                If Serie = "" Then
                    Serie = ConversorHelper.[String](Natureza.Rows(0).Item("Serie"))
                End If
            End If

            If Serie = "" Then
                MessageBox.Show("Atenção! Série para emissão do Cupom não configurada! Verifique.", "Atenção!", MessageBoxButtons.OK, MessageBoxIcon.Error)

                modiPDV.HabilitaForm(Me)
                lblErrosVenda.Text = "Atenção! Série para emissão do Cupom não configurada! Verifique."
                Exit Sub
            End If

            ' The document model is read from TAB_ConfiguradorNumeracoes for the company and
            ' series; "65" and "59" pick the generators and printers below, and any other value
            ' skips both generators.
            Dim modelo As String = modiPDV.PegaCampo("", "Modelo", 1, "SELECT Modelo FROM TAB_ConfiguradorNumeracoes WHERE CodEmpresas = " & modiPDV.Configuracao.CodEmpresas & " AND Serie = '" & Serie & "'")

            Dim jaRetornouBuscaIE As Boolean = False
            ' For model 65 with SolicitarEnvioCpfSefaz on, a customer other than the final
            ' consumer is asked in a real sale whether to send the CPF; No sets jaRetornouBuscaIE,
            ' which is passed on to the web service or the pre-sale.
            If modiPDV.Configuracao.SolicitarEnvioCpfSefaz AndAlso modelo = "65" AndAlso Not Val(txtCodClientes.Text) = modiPDV.Configuracao.CodClientesConsumidorFinal AndAlso Not GerarApenasPreVenda AndAlso Not testaVendaTEF Then
                Dim resp = MessageBox.Show("Deseja informar o CPF na Venda?", "Atenção!", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
                modiPDV.HabilitaForm(Me)

                If resp = DialogResult.No Then
                    jaRetornouBuscaIE = True
                End If
            End If

            If modelo = "65" Then
                ' Model 65 is refused when RetornaDentroUF reports the customer outside the
                ' company's state.
                Dim DentroUF As Boolean = modiNFCe31.RetornaDentroUF(CInt(txtCodClientes.Text), modiPDV.Configuracao.CodEmpresas, 0)

                If Not DentroUF Then
                    MessageBox.Show("Atenção! Não é permitido emitir NFC-e para clientes de outra UF.", "Atenção!", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    modiPDV.HabilitaForm(Me)
                    lblErrosVenda.Text = "Atenção! Não é permitido emitir NFC-e para clientes de outra UF."
                    Exit Sub
                End If
            End If

            '### GERANDO OBSERVAÇÕES DA NF ###'
            Dim Observacao_NF As String = Trim(txtObservacoes.Text)
            ' Note remarks are built in order: the change line on top, then the operator's text,
            ' then MensagemCupom and the nature's message, each on its own line. Example: change
            ' 7.50 with operator text X gives the change line followed by X.
            If modiPDV.RetornaZero(lblValorTroco.Text) > 0 Then
                Observacao_NF = $"Troco: R${Format(CDec(lblValorTroco.Text), "##,##0.00")}" & vbNewLine & Observacao_NF
            End If

            If Not String.IsNullOrEmpty(modiPDV.Configuracao.MensagemCupom) Then
                If Not String.IsNullOrEmpty(Observacao_NF) Then Observacao_NF &= vbNewLine

                Observacao_NF &= modiPDV.Configuracao.MensagemCupom
            End If

            Dim observacoesNatureza As String = ConversorHelper.[String](Natureza.Rows(0).Item("Mensagem"))
            If Not String.IsNullOrEmpty(observacoesNatureza) Then
                If Not String.IsNullOrEmpty(Observacao_NF) Then Observacao_NF &= vbNewLine
                Observacao_NF &= observacoesNatureza & vbNewLine
            End If
            '### FIM DA GERAÇÃO DE OBSERVAÇÕES DA NF ###'

            Dim NFCe = New Jalritor.NF_e.Entidade.NFe

            ' This MOD_TEF instance confirms the pending TEF transaction only after the note is
            ' accepted or finally rejected, and prints the TEF receipts later on.
            Dim tefVenda = New MOD_TEF

            ' Servidor mode sends the sale to GravaCupomNFCe as three datasets: items without the
            ' Lotes column, their lots on their own, and the installments.
            If modiPDV.Configuracao.Rede = Entidades.Enumerados.TipoRede.Servidor Then

                Dim ItensVendaXml As DataSet = New DataSet
                Dim ParcelasVendaXml As DataSet = New DataSet
                Dim LotesVendaXml As DataSet = New DataSet

                ' Sales of origin PD or with no origin have each item's ValorDescontoUnitario set
                ' to 0 before sending.
                If Venda.Origem = "PD" Or Venda.Origem = Nothing Then
                    For Each item In ItensVenda
                        item.ValorDescontoUnitario = 0
                    Next
                End If

                ItensVendaXml.Tables.Add(modiPDV.ConvertToDataTable(ItensVenda))
                If ItensVendaXml.Tables(0).Columns.Contains("Lotes") Then
                    ItensVendaXml.Tables(0).Columns.Remove("Lotes")
                End If
                LotesVendaXml.Tables.Add(modiPDV.ConvertTabelaLotes(ItensVenda))
                ParcelasVendaXml.Tables.Add(modiPDV.ConvertToDataTable(ParcelasVenda))

                Dim NomeCliente As String = String.Empty
                Dim DocumentoCliente As String = String.Empty

                ' Name and document are filled only for the final-consumer code, an empty name
                ' becoming Consumidor Final; other customers go with both empty, and
                ' SomenteNumeros keeps only the digits of the document.
                If Val(txtCodClientes.Text) = modiPDV.Configuracao.CodClientesConsumidorFinal Then
                    If txtNome.Text = String.Empty Then
                        NomeCliente = "Consumidor Final"
                    Else
                        NomeCliente = txtNome.Text
                    End If

                    DocumentoCliente = txtCPFCNPJ.Text
                End If

                DocumentoCliente = modiPDV.SomenteNumeros(DocumentoCliente)

                'Formata data para ser passada pro webservice, assim evitando erros de conversão
                Dim dataVenda As String = Format(Now, "dd/MM/yyyy")
                Dim horaVenda As String = Format(Now, "HH:mm:ss")

                ' The call runs with a 60-second timeout, and every handler restores the large
                ' default. A timeout is handled apart because the timeout form can report a note
                ' that already exists through CodNotas.
                Try
                    'Aumenta o tempo para carregar o WebService, para que a consulta carregue.
                    modiPDV.WS.Timeout = 60000
                    Mensagem = modiPDV.WS.GravaCupomNFCe(modiPDV.Configuracao.CodEmpresas, Val(txtCodClientes.Text), NomeCliente, DocumentoCliente, dataVenda, horaVenda, "", Serie, cmbNatureza.SelectedValue, Format(Now, "dd/MM/yyyy"), Format(Now, "HH:mm:ss"), Especie, cmbVendedores.SelectedValue, CalculaValorDesconto(False), CalculaValorAcrescimo(False), Observacao_NF, modiPDV.Configuracao.CodTerminal, CStr(Venda.Cod), ItensVendaXml, ParcelasVendaXml, Venda.Origem, Format(Now, "dd/MM/yyyy"), Format(Now, "dd/MM/yyyy"), Format(Now, "dd/MM/yyyy"), True, "", "", "", "", "", "", "", "", LotesVendaXml, False, modiPDV.Configuracao.NaoBloquearVendaClienteTitulosAtrasados, modiPDV.RetornaZero(lblTotalFrete.Text), modiPDV.RetornaBranco(txtTransportador.Text), solicitarSenhaDesconto, False, txtIDValePresente.Text, False, 0, 0, chkEnviarEmail.Checked, 0, Convert.ToInt32(modiPDV.RetornaZero(cmbCodCondicaoPagamento.SelectedValue)), jaRetornouBuscaIE, 0, validarQuantidadeItensRegraPromocoes, Convert.ToInt32(modiPDV.RetornaZero(cmbVendedoresAuxiliar.SelectedValue)), False, 0, testaVendaTEF)
                    modiPDV.WS.Timeout = 9999999
                Catch ex As WebException
                    'Aumenta o tempo para carregar o WebService, para que a consulta carregue.
                    modiPDV.WS.Timeout = 9999999

                    If testaVendaTEF Then
                        modiPDV.HabilitaForm(Me)
                        lblErrosVenda.Text = "Excedeu o tempo de comunicação com o servidor. não foi possível validar."
                        Exit Sub
                    End If

                    ' On the first timeout frmVendaFechamentoTimeOut decides: a note found and not
                    ' marked to finish again is retransmitted, and its reply is handled below like
                    ' a normal answer; otherwise FinalizaVenda runs again with
                    ' acessouFinalizaVenda True and this form closes. A timeout on that retry only
                    ' reports the failure, so it cannot loop.
                    If ex.Status = WebExceptionStatus.Timeout Then
                        If acessouFinalizaVenda = False Then
                            Dim frmFechamentoTimeout As frmVendaFechamentoTimeOut = Nothing
                            If IsNothing(frmFechamentoTimeout) Then
                                frmFechamentoTimeout = New frmVendaFechamentoTimeOut(ConversorHelper.Int(txtCodClientes.Text))
                                Dim resultado As DialogResult = frmFechamentoTimeout.ShowDialog()
                                If resultado = DialogResult.OK Then
                                    If frmFechamentoTimeout.CodNotas > 0 AndAlso Not frmFechamentoTimeout.FinalizarNovamente Then
                                        'retransmite.
                                        Mensagem = modiPDV.TransmiteNFCePendente(frmFechamentoTimeout.CodNotas, True, False)
                                    Else
                                        FinalizaVenda(True, validarQuantidadeItensRegraPromocoes:=Evvavex.RegrasPromocoes.Util.Enumerados.ValidarQuantidadeItens.Sim, testaVendaTEF:=testaVendaTEF)
                                        Me.Close()
                                        Exit Sub
                                    End If
                                Else
                                    modiPDV.HabilitaForm(Me)
                                    lblErrosVenda.Text = "Venda cancelada."
                                    Exit Sub
                                End If
                            End If
                        Else
                            MessageBox.Show("Excedeu o tempo de comunicação com o servidor, por esse motivo a nota atual não foi finalizada.", "Erro", MessageBoxButtons.OK, MessageBoxIcon.Error)
                            modiPDV.HabilitaForm(Me)
                            lblErrosVenda.Text = "Excedeu o tempo de comunicação com o servidor, por esse motivo a nota atual não foi finalizada."
                            Exit Sub
                        End If
                    Else
                        ' Other web errors, like any other exception below, show the message and
                        ' close the form with DialogResult OK.
                        MessageBox.Show(ex.Message, "Erro", MessageBoxButtons.OK, MessageBoxIcon.Error)
                        modiPDV.HabilitaForm(Me)
                        Me.DialogResult = DialogResult.OK
                        Me.Close()
                        lblErrosVenda.Text = ex.Message
                        Exit Sub
                    End If
                Catch ex As Exception
                    'Aumenta o tempo para carregar o WebService, para que a consulta carregue.
                    modiPDV.WS.Timeout = 9999999

                    MessageBox.Show(ex.Message, "Erro", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    modiPDV.HabilitaForm(Me)
                    Me.DialogResult = DialogResult.OK
                    Me.Close()
                    lblErrosVenda.Text = ex.Message
                    Exit Sub
                End Try

                Try
                    ' In test mode only a reply containing Erro: is shown, and the call ends
                    ' either way without printing.
                    If testaVendaTEF Then
                        'Verifica se retornou erro, por exemplo: produto não cadastrado, o e-mail já esta enviado no método de TestaVendaProduto
                        If InStr(Mensagem, "Erro:") > 0 Then
                            MessageBox.Show(Mensagem, "Erro", MessageBoxButtons.OK, MessageBoxIcon.Error)
                            modiPDV.HabilitaForm(Me)
                            lblErrosVenda.Text = Mensagem
                        End If
                        Exit Sub
                    Else
                        ' A numeric reply carries only the note number, so NFCe stays an empty
                        ' object. Empty Ide_ModeloDocumento then sends printing to ImprimirNFe
                        ' below, and NFCe.Ide_NumeroNF is empty.
                        If Microsoft.VisualBasic.IsNumeric(Mensagem) Then
                            NotaNum = Mensagem
                            tefVenda.ConfirmaTransacaoPendenteTEF()
                        Else
                            'Deserializa objeto
                            NFCe = Jalritor.NF_e.UtilNFe.Serializacao.XMLParaClasse(Of Jalritor.NF_e.Entidade.NFe)(Mensagem)

                            NotaNum = modiPDV.RetornaZero(NFCe.Ide_NumeroNF)

                            'Verifica se retornou erro, por exemplo: produto não cadastrado, o e-mail já esta enviado no método de TestaVendaProduto
                            If InStr(NFCe.ErroRetornoPDV, "Erro:") > 0 Then
                                MessageBox.Show(NFCe.ErroRetornoPDV, "Erro", MessageBoxButtons.OK, MessageBoxIcon.Error)
                                modiPDV.HabilitaForm(Me)
                                If Not String.IsNullOrEmpty(NFCe.cStat) Then
                                    Me.DialogResult = DialogResult.OK
                                End If
                                Me.Close()
                                lblErrosVenda.Text = NFCe.ErroRetornoPDV
                                Exit Sub
                            ElseIf InStr(NFCe.Motivo, "Erro:") > 0 Then
                                tefVenda.ConfirmaTransacaoPendenteTEF()
                                MessageBox.Show(NFCe.Motivo, "Erro", MessageBoxButtons.OK, MessageBoxIcon.Error)

                                'No caso do Tef, se a nota retornar rejeição, a transação já foi confirmada, então é impresso apenas o comprovante do TEF.
                                If modiPDV.Configuracao.UtilizaTef And (modiPDV.Configuracao.TipoTEF = Jalritor.TEF.Enumerados.TipoTEF.TEFDual Or modiPDV.Configuracao.TipoTEF = Jalritor.TEF.Enumerados.TipoTEF.Ciotef Or
                                    modiPDV.Configuracao.TipoTEF = Jalritor.TEF.Enumerados.TipoTEF.ZooP Or modiPDV.Configuracao.TipoTEF = 4) Then
                                    Dim valorParcelas = modiPDV.RetornaZero(ParcelasVenda.Where(Function(x) x.CodFormasPagamento = Entidades.Enumerados.FormasPagto.Cartão And x.UtilizaTef = True).Sum(Function(x) x.Valor))
                                    If valorParcelas > 0 Then
                                        'Mensagem para usuários
                                        MessageBox.Show("Transação do TEF foi confirmada! Será impresso o comprovante apenas do TEF.", "Erro", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                        tefVenda.ImprimirTransacaoTEF(False)
                                    End If
                                End If

                                If File.Exists(Entidades.Serializacao(Of Entidades.ParcelasVenda).CarregaPathArquivo(Entidades.Enumerados.pathArquivo.ParcelasVenda)) Then
                                    Kill(Entidades.Serializacao(Of Entidades.ParcelasVenda).CarregaPathArquivo(Entidades.Enumerados.pathArquivo.ParcelasVenda))
                                End If

                                modiPDV.HabilitaForm(Me)

                                Exit Sub
                            End If

                            ' An accepted note goes through EnviarCfe, and only then is the
                            ' pending TEF transaction confirmed.
                            EnviarCfe(NFCe)

                            tefVenda.ConfirmaTransacaoPendenteTEF()
                        End If
                    End If
                Catch ex As Exception
                    MessageBox.Show(Mensagem, "Erro", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    modiPDV.HabilitaForm(Me)
                    Me.DialogResult = DialogResult.OK
                    Me.Close()
                    lblErrosVenda.Text = Mensagem
                    Exit Sub
                End Try
            Else
                'Não esta em rede e precisa criar a pré-venda.
                Mensagem = GravaPreVenda(UsuarioLiberacaoLimiteCredito, UsuarioLiberacaoSaldoDevedor, GerarApenasPreVenda, jaRetornouBuscaIE)

                ' Cliente mode writes the pre-sale with the users who released the credit limit
                ' and the overdue debt; an Erro reply also frees the table locks, and a good one
                ' is split at # into code and link as in the pre-sale path.
                If InStr(Mensagem, "Erro") <> 0 Then
                    MessageBox.Show(Mensagem, "Erro", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    modiPDV.HabilitaForm(Me)
                    modiDB.LiberarTabelas(modiPDV.Configuracao.CodTerminal)
                    Exit Sub
                End If
                CodPreVenda = Convert.ToInt32(modiPDV.RetornaZero(Split(Mensagem, "#")(0)))
                LinkHTML = modiPDV.RetornaBranco(Split(Mensagem, "#")(1))

                'Aqui começo a processar a NFCe.
                Mensagem = modiNFCe31.CalculaImpostos(CodPreVenda, Val(cmbNatureza.SelectedValue), modiPDV.Configuracao.CodEmpresas, Val(txtCodClientes.Text), CalculaValorDesconto(False), modiPDV.RetornaZero(lblTotalAcrescimo.Text), modiPDV.RetornaZero(lblTotalFrete.Text))


                ' CalculaImpostos computes the pre-sale taxes with discount, surcharge and
                ' freight; an Erro reply stops the sale before any number is reserved.
                If InStr(Mensagem, "Erro") <> 0 Then
                    MsgBox(Mensagem, MsgBoxStyle.Critical, "Atenção!")
                    modiPDV.HabilitaForm(Me)
                    Exit Sub
                Else
                    ' TAB_ConfiguradorNumeracoes is reserved for this terminal while the next
                    ' number is taken and stored; each exit from here on calls LiberarTabelas, and
                    ' it is called once more before the document is generated.
                    Dim tabelasUsadas As New ArrayList
                    tabelasUsadas.Add("TAB_ConfiguradorNumeracoes")
                    modiDB.UsarTabelas(tabelasUsadas, modiPDV.Configuracao.CodTerminal)

                    ' The next number is the last offline number for the company and series plus
                    ' one.
                    NotaNum = modiPDV.PegaNumeroNotaOffLine(modiPDV.Configuracao.CodEmpresas, Serie) + 1

                    Dim gerador As New Random()
                    ' Random.Next excludes its upper bound, so the numeric code lies from NotaNum
                    ' + 1 up to 99999998. Example: NotaNum 41 gives a code from 42 to 99999998.
                    Dim CodNumericoChaveAcesso As String = gerador.Next(CInt(Val(NotaNum) + 1), 99999999)

                    ' The pre-sale is stamped with series, number, billing time read in style 103,
                    ' discount including promotions, surcharge, species, model, remarks with
                    ' quotes doubled, freight, carrier and numeric code, plus the open cash
                    ' account when cash closing control is on.
                    Dim Sql As String = "Update TAB_PreVenda set Serie = '" & Serie & "' "
                    Sql = Sql & " , NumeroCupom = '" & NotaNum & "' "
                    Sql = Sql & " , DataHoraFaturamento = convert(datetime,'" & Format(Now, "dd/MM/yyyy HH:mm:ss") & "',103) "
                    Sql = Sql & " , DescontoValor = " & modiPDV.Ponto(CalculaValorDesconto(True) + modiPDV.RetornaZero(lblTotalDescPromocoes.Text))
                    Sql = Sql & " , AcrescimoValor = " & modiPDV.Ponto(CalculaValorAcrescimo(False))
                    Sql = Sql & " , Especie = '" & Especie & "' "
                    Sql = Sql & " , Modelo = '" & modelo & "' "
                    Sql = Sql & " , Observacoes = '" & Observacao_NF.Replace("'", "''") & "' "
                    Sql = Sql & " , ValorFrete = " & modiPDV.Ponto(modiPDV.RetornaZero(lblTotalFrete.Text))
                    Sql = Sql & " , DescricaoTransportador = '" & modiPDV.RetornaBranco(txtTransportador.Text).Replace("'", "''") & "' "

                    Sql = Sql & " , CodNumericoChaveAcesso = " & CodNumericoChaveAcesso

                    If modiPDV.modiCaixa.UsarControleFechamentoCaixa = True Then
                        Sql = Sql & ", CodFinanceiroBancosCaixaFechamento = " & modiPDV.Configuracao.CodBancosCaixaAberto
                    End If

                    Sql = Sql & " Where cod = " & CodPreVenda

                    Mensagem = modiDB.ExecutaSQLDBLocal(Sql)

                    If InStr(Mensagem, "Erro") <> 0 Then
                        MsgBox(Mensagem & vbNewLine & "Venda ficou pendente para ser faturada.", MsgBoxStyle.Critical, "Atenção!")
                        modiPDV.HabilitaForm(Me)
                        modiDB.LiberarTabelas(modiPDV.Configuracao.CodTerminal)
                        Exit Sub
                    End If

                    '### GRAVANDO NOTA DE SAIDA ###
                    Mensagem = modiPDV.GravaNumeroNota(modiPDV.Configuracao.CodEmpresas, Serie, NotaNum)

                    ' GravaNumeroNota returns a SQL statement that is then run on the local
                    ' database; a reply containing Erro: at either step stops the sale.
                    If InStr(Mensagem, "Erro: ") <> 0 Then
                        MsgBox(Mensagem, MsgBoxStyle.Critical, "Atenção!")
                        modiPDV.HabilitaForm(Me)
                        modiDB.LiberarTabelas(modiPDV.Configuracao.CodTerminal)
                        Exit Sub
                    Else
                        Mensagem = modiDB.ExecutaSQLDBLocal(Mensagem)
                        If InStr(Mensagem, "Erro: ") <> 0 Then
                            MsgBox(Mensagem, MsgBoxStyle.Critical, "Atenção!")
                            modiPDV.HabilitaForm(Me)
                            modiDB.LiberarTabelas(modiPDV.Configuracao.CodTerminal)
                            Exit Sub
                        End If
                    End If

                    modiDB.LiberarTabelas(modiPDV.Configuracao.CodTerminal)

                    ' Model 65 generates the NFC-e and 59 the CF-e, which then goes through
                    ' EnviarCfe. A generation error closes the form with DialogResult Yes, after
                    ' the number has already been stored.
                    If modelo = "65" Then 'NFCe
                        Mensagem = modiNFCe31.GerarNFCe(NFCe, CodPreVenda, False, chkEnviarEmail.Checked)

                        If InStr(Mensagem, "Erro") <> 0 Then
                            MsgBox(Mensagem, MsgBoxStyle.Critical, "Atenção!")
                            modiPDV.HabilitaForm(Me)
                            Me.DialogResult = DialogResult.Yes
                            Me.Close()
                            Exit Sub
                        End If
                    ElseIf modelo = "59" Then 'SAT
                        Mensagem = modiNFCe31.GerarCFe(NFCe, CodPreVenda, False)

                        If InStr(Mensagem, "Erro") <> 0 Then
                            MsgBox(Mensagem, MsgBoxStyle.Critical, "Atenção!")
                            modiPDV.HabilitaForm(Me)
                            Me.DialogResult = DialogResult.Yes
                            Me.Close()
                            Exit Sub
                        End If

                        EnviarCfe(NFCe)
                    End If

                    ' TEF is confirmed only after the document step, then the pre-sale is set to
                    ' emitted; an error there closes the form.
                    tefVenda.ConfirmaTransacaoPendenteTEF()

                    'Alterar a Situação da Venda (PreVenda) para Emitido 
                    Mensagem = modiPDV.SetaStatusEmitido(CodPreVenda)

                    If InStr(Mensagem, "Erro") <> 0 Then
                        MsgBox(Mensagem, MsgBoxStyle.Critical, "Atenção!")
                        modiPDV.HabilitaForm(Me)
                        Me.Close()
                        Exit Sub
                    End If
                End If
            End If

            ' A rejection reason in the NFe object is shown as a warning but does not stop
            ' printing.
            If Not String.IsNullOrEmpty(NFCe.MotivoRejeicao) Then
                MessageBox.Show(NFCe.MotivoRejeicao, "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End If

            ' The cash drawer opens only with AbriGavetaFinalizaVeda on, some cash, cheque or card
            ' amount, and the custom thermal printer model.
            If modiPDV.Configuracao.AbriGavetaFinalizaVeda Then
                Dim ValorDinheiro = modiPDV.RetornaZero(ParcelasVenda.Where(Function(x) x.CodFormasPagamento = Entidades.Enumerados.FormasPagto.Dinheiro).Sum(Function(x) x.Valor))
                Dim ValorCheques = modiPDV.RetornaZero(ParcelasVenda.Where(Function(x) x.CodFormasPagamento = Entidades.Enumerados.FormasPagto.Cheque).Sum(Function(x) x.Valor))
                Dim ValorCartoes = modiPDV.RetornaZero(ParcelasVenda.Where(Function(x) x.CodFormasPagamento = Entidades.Enumerados.FormasPagto.Cartão).Sum(Function(x) x.Valor))

                If ValorDinheiro > 0 Or ValorCheques > 0 Or ValorCartoes > 0 Then
                    'abre a gaveta
                    If modiPDV.Configuracao.ModeloImpressora = Jalritor.NF_e.ModeloImpressora_NFCE.ComandosPersonalizados_Termica Then
                        Jalritor.Util.Forms.RawPrinterHelper.ComandosImpTermica.abrirGaveta(modiPDV.Configuracao.ImpressoraNFCe)
                    End If
                End If
            End If

            Dim TermalPar As New List(Of String)

            ' For the two thermal models, TEF receipt lines are gathered into TermalPar to print
            ' together with the document below, and the installments file is deleted; other
            ' printers print the TEF receipts separately after the document.
            If modiPDV.Configuracao.ModeloImpressora = Jalritor.NF_e.ModeloImpressora_NFCE.ComandosPersonalizados_Termica Or modiPDV.Configuracao.ModeloImpressora = Jalritor.NF_e.ModeloImpressora_NFCE.Epson_T70ii Then
                'TEF NO CASO DE TEF ULTIMA PARCELA (Via Cliente)
                'Verifica se é necessário imprimir o Termo Cliente do TEF
                If modiPDV.Configuracao.UtilizaTef Then
                    'ControlID
                    If modiPDV.Configuracao.TipoTEF = Jalritor.TEF.Enumerados.TipoTEF.ControlID Then
                        Dim valorParcelas = modiPDV.RetornaZero(ParcelasVenda.Where(Function(x) x.CodFormasPagamento = Entidades.Enumerados.FormasPagto.Cartão And x.UtilizaTef = True).Sum(Function(x) x.Valor))
                        If valorParcelas > 0 Then
                            '<---Impressão VIA TEF TEF --->'

                            Dim TefVTCli As New MOD_TEFAccipiens

                            TermalPar = TefVTCli.ConfirmaTransacao(Venda, ParcelasVenda, True)

                            If File.Exists(Entidades.Serializacao(Of Entidades.ParcelasVenda).CarregaPathArquivo(Entidades.Enumerados.pathArquivo.ParcelasVenda)) Then
                                Kill(Entidades.Serializacao(Of Entidades.ParcelasVenda).CarregaPathArquivo(Entidades.Enumerados.pathArquivo.ParcelasVenda))
                            End If
                        End If
                    Else
                        'TEF Dual, Ciot, ZooP e Shipay
                        TermalPar = tefVenda.ImprimirTransacaoTEF(True)

                        If File.Exists(Entidades.Serializacao(Of Entidades.ParcelasVenda).CarregaPathArquivo(Entidades.Enumerados.pathArquivo.ParcelasVenda)) Then
                            Kill(Entidades.Serializacao(Of Entidades.ParcelasVenda).CarregaPathArquivo(Entidades.Enumerados.pathArquivo.ParcelasVenda))
                        End If
                    End If
                End If
            End If

            Dim DadosNotas As DataSet = Nothing

            ' Issuing natures print by model: 59 through MOD_SAT with the printer model set on the
            ' object, any other model through ImprimeNFCe, with TermalPar in both cases.
            If EmiteNota = True Then
                If NFCe.Ide_ModeloDocumento = "59" Then
                    Dim _sat As MOD_SAT = New MOD_SAT
                    NFCe.modeloImpressora_NFCE = modiPDV.Configuracao.ModeloImpressora
                    _sat.ImprimirCfe(NFCe, TermalPar)
                Else
                    Mensagem = modiNFCe31.ImprimeNFCe(NFCe, TermalPar)

                    If modiPDV.VerificaErro(Mensagem) <> "" Then
                        MessageBox.Show(Mensagem, "Atenção", MessageBoxButtons.OK)
                    End If
                End If
            Else
                ' Non-issuing natures look up the note by its number and print the sale receipt
                ' with the TEF lines; Rows(0) assumes the lookup found the note.
                DadosNotas = modiPDV.RetornaNFCeConsulta(CInt(NotaNum))
                Dim CodNotas As Integer = ConversorHelper.Int(DadosNotas.Tables(0).Rows(0).Item("Cod"))

                Dim impressor = New Impressao.ComprovanteVenda
                impressor.Imprimir(CodNotas, TermalPar)
            End If

            'aqui tenho que ir um por um para poder imprimir o comprovante de cada cartão, com nome da loja, cnpj, CPF, etc...
            If modiPDV.Configuracao.Rede = Entidades.Enumerados.TipoRede.Servidor Then
                ' Servidor mode reuses the note lookup if one was made and prints by note code:
                ' ImprimirNFe for an empty model followed by the TEF lines as a separate receipt,
                ' the gift voucher when the nature generates one, the pickup receipt always, and
                ' the checking list when configured.
                If IsNothing(DadosNotas) Then
                    DadosNotas = modiPDV.RetornaNFCeConsulta(CInt(NotaNum))
                End If

                Dim CodNotas As Integer = ConversorHelper.Int(DadosNotas.Tables(0).Rows(0).Item("Cod"))

                If EmiteNota Then
                    If String.IsNullOrEmpty(NFCe.Ide_ModeloDocumento) Then
                        Mensagem = modiPDV.ImprimirNFe(CodNotas, True, False)

                        'Adicionado isso dia 29/02/2024 por alguma falha na impressão no modelo de impressora Zebra L2-Tec;
                        Dim comprovante As String = String.Empty
                        For Each linha In TermalPar
                            comprovante &= linha
                        Next

                        Dim documentoAuxiliar As New Impressao.Comprovante
                        documentoAuxiliar.Imprimir(comprovante, False)
                        If modiPDV.VerificaErro(Mensagem) <> "" Then
                            MessageBox.Show(Mensagem, "Atenção", MessageBoxButtons.OK)
                        End If
                    End If
                End If

                If ConversorHelper.Bool(Natureza.Rows(0)("GerarValePresente")) Then
                    modiPDV.ImprimirValePresente(CodNotas)
                End If
                modiPDV.ImprimirReciboRetirada(CodNotas)

                If modiPDV.Configuracao.ImprimirListagemConferencia Then
                    modiPDV.ImprimirListagemConferencia(CodNotas)
                End If
            End If

            ' The exchange ticket needs the box both checked and visible, and at least one note
            ' row from the lookup.
            If chkImprimirTicketTroca.Checked AndAlso chkImprimirTicketTroca.Visible Then
                If IsNothing(DadosNotas) Then
                    DadosNotas = modiPDV.RetornaNFCeConsulta(CInt(NotaNum))
                End If

                If DadosNotas.Tables IsNot Nothing AndAlso DadosNotas.Tables.Count > 0 AndAlso DadosNotas.Tables(0).Rows.Count > 0 Then
                    modiPDV.ImprimirTicketTroca(ConversorHelper.Int(DadosNotas.Tables(0).Rows(0)("Cod")))
                End If
            End If

            ' Printers other than the two thermal models print the TEF receipts here, after the
            ' document, and then delete the installments file.
            If Not modiPDV.Configuracao.ModeloImpressora = Jalritor.NF_e.ModeloImpressora_NFCE.ComandosPersonalizados_Termica And Not modiPDV.Configuracao.ModeloImpressora = Jalritor.NF_e.ModeloImpressora_NFCE.Epson_T70ii Then
                'TEF NO CASO DE TEF ULTIMA PARCELA (Via Cliente)
                'Verifica se é necessário imprimir o Termo Cliente do TEF
                If modiPDV.Configuracao.UtilizaTef Then
                    'ControlID
                    If modiPDV.Configuracao.TipoTEF = Jalritor.TEF.Enumerados.TipoTEF.ControlID Then
                        Dim valorParcelas = modiPDV.RetornaZero(ParcelasVenda.Where(Function(x) x.CodFormasPagamento = Entidades.Enumerados.FormasPagto.Cartão And x.UtilizaTef = True).Sum(Function(x) x.Valor))
                        If valorParcelas > 0 Then
                            '<---Impressão VIA TEF TEF --->'
                            Dim TefVTCli As New MOD_TEFAccipiens
                            TefVTCli.ConfirmaTransacao(Venda, ParcelasVenda, False)

                            If File.Exists(Entidades.Serializacao(Of Entidades.ParcelasVenda).CarregaPathArquivo(Entidades.Enumerados.pathArquivo.ParcelasVenda)) Then
                                Kill(Entidades.Serializacao(Of Entidades.ParcelasVenda).CarregaPathArquivo(Entidades.Enumerados.pathArquivo.ParcelasVenda))
                            End If
                        End If
                    Else
                        'TEF Dual, Ciot e ZooP
                        tefVenda.ImprimirTransacaoTEF(False)
                        If File.Exists(Entidades.Serializacao(Of Entidades.ParcelasVenda).CarregaPathArquivo(Entidades.Enumerados.pathArquivo.ParcelasVenda)) Then
                            Kill(Entidades.Serializacao(Of Entidades.ParcelasVenda).CarregaPathArquivo(Entidades.Enumerados.pathArquivo.ParcelasVenda))
                        End If
                    End If
                End If
            End If

            'Inicia a impressão do carnê com as parcelas a prazo
            If chkImprimirCarne.Checked = True Then

                ' The booklet covers only term installments and is built only when they total more
                ' than zero.
                Dim ValorCrediario = modiPDV.RetornaZero(ParcelasVenda.Where(Function(x) x.CodFormasPagamento = Entidades.Enumerados.FormasPagto.aPrazo).Sum(Function(x) x.Valor))
                If ValorCrediario > 0 Then
                    Dim carne As New clsCarne

                    Dim p As clsCarne.Parcela

                    Dim cod As Integer = 0

                    'Carrega os itens da Grid com os dados necessários para impressão do carne
                    Dim totalParcelasAPrazo = ParcelasVenda.Where(Function(x) x.CodFormasPagamento = Entidades.Enumerados.FormasPagto.aPrazo).Count()
                    For Each parcela In ParcelasVenda.Where(Function(x) x.CodFormasPagamento = Entidades.Enumerados.FormasPagto.aPrazo)

                        p = New clsCarne.Parcela
                        'Aqui será carregado os dados da Empresa Junto com o endereço
                        Dim SqlEmpresa As String = String.Empty
                        ' {0} is replaced by the column to read, so one query text gives both the
                        ' city name and the state of the company.
                        SqlEmpresa = "  Select Top 1 cid.{0} as Campo "
                        SqlEmpresa += " From TAB_Cidades cid "
                        SqlEmpresa += " Where cid.Cod in (Select Top 1 emp.CodCidades "
                        SqlEmpresa += "                   From TAB_Empresas emp "
                        SqlEmpresa += "                   Where emp.Cod = " & modiPDV.Configuracao.CodEmpresas & ") "

                        p.EmpresaCidade = modiPDV.PegaCampo("", "Campo", 1, String.Format(SqlEmpresa, "Descricao"))
                        p.EmpresaUF = modiPDV.PegaCampo("", "Campo", 1, String.Format(SqlEmpresa, "Estado"))
                        p.CodClientes = txtCodClientes.Text 'Codigo do Cliente
                        p.Cliente = txtDescricaoClientes.Text 'Nome do Cliente

                        If Not txtCPFCNPJ.Text = String.Empty Then
                            p.CPFCNPJ = txtCPFCNPJ.Text
                            ' A document longer than 11 characters takes the state registration,
                            ' otherwise the RG; a missing document or registration prints as an
                            ' underscore line instead.
                            If txtCPFCNPJ.Text.Length > 11 Then
                                p.RGIE = modiPDV.RetornaBranco(modiPDV.PegaCampo("TAB_Clientes", "InscricaoEstadual", Val(txtCodClientes.Text)))
                            Else
                                p.RGIE = modiPDV.RetornaBranco(modiPDV.PegaCampo("TAB_Clientes", "RG", Val(txtCodClientes.Text)))
                            End If
                        Else
                            p.CPFCNPJ = "____________________"
                        End If
                        If String.IsNullOrEmpty(modiPDV.RetornaBranco(p.RGIE)) Then
                            p.RGIE = "____________________"
                        End If

                        p.Documento = NotaNum

                        ' pb numbers the booklet pages. Example: the second of three term
                        ' installments shows "02 de 03". ValorTotal sums every installment of the
                        ' sale, not only the term ones.
                        p.pb = String.Concat(Format(cod + 1, "00"), " de ", Format(totalParcelasAPrazo, "00"))
                        p.Vencimento = parcela.Data
                        p.Valor = parcela.Valor

                        p.ValorTotal = modiPDV.RetornaZero(ParcelasVenda.Sum(Function(x) x.Valor))
                        'Carrega os dados direto da Empresa
                        p.Empresa = modiPDV.Configuracao.DescricaoEmpresa
                        'Mensagem que aparecerá na primeira Via do Carne
                        p.Mensagem = modiPDV.Configuracao.CarneMensagem
                        p.TaxaJuros = modiPDV.Configuracao.CarneTaxaJuros

                        carne.Parcelas.ADD(p)

                        cod = cod + 1
                    Next
                    carne.GerarCarne()
                End If
            End If

            ' The delivery order opens only with ImprimirOrdemEntrega on, Servidor mode and a
            ' nature that emits one. The service file name is cut from the upper-cased web service
            ' address, the note code is found by number, company and series, and the report page
            ' is opened through Process.Start.
            If modiPDV.Configuracao.ImprimirOrdemEntrega Then
                If modiPDV.Configuracao.Rede = Entidades.Enumerados.TipoRede.Servidor Then
                    If ConversorHelper.Bool(modiPDV.PegaCampo("TAB_NaturezaOperacao", "EmiteOrdemEntrega", Val(cmbNatureza.SelectedValue))) Then
                        Dim URL As String = modiPDV.Configuracao.URLWebService.ToUpper()
                        URL = URL.Replace("WS_ALVOLIN.ASMX", "")

                        Dim sqlOrdem As String = "Select Cod From TAB_Notas Where NumeroNota = " & NotaNum & " and CodEmpresas = " & modiPDV.Configuracao.CodEmpresas & " and Serie = '" & Serie & "'"
                        Dim ordem As Integer = Convert.ToInt32(modiPDV.RetornaZero(modiPDV.PegaCampo("TAB_Notas", "Cod", 0, sqlOrdem)))


                        URL &= "RL_Visualizacao.aspx?OrdemEntrega=1&CodEmpresas=" & modiPDV.Configuracao.CodEmpresas & "&CodNotas=" & ordem
                        Process.Start(URL)

                    End If
                End If
            End If
        End If

        ' Pre-sale printing runs when ImprimirPreVenda is on and only a pre-sale was generated.
        ' Cliente mode always uses layout 0 and Servidor mode reads RetornaLayoutPreVenda; layout
        ' 0 opens LinkHTML next to the web service, any other value opens the report page for the
        ' pre-sale code and the logged-in user.
        If modiPDV.Configuracao.ImprimirPreVenda = True And GerarApenasPreVenda = True Then
            'Emite o Pedido
            Dim PDVOff As Integer
            If modiPDV.Configuracao.Rede = Entidades.Enumerados.TipoRede.Cliente Then
                PDVOff = 0
            Else
                'Layout não precisa montar verificar o que esta gravado no banco
                PDVOff = modiPDV.RetornaLayoutPreVenda
            End If

            If PDVOff = 0 Then
                Dim endereco As String = modiPDV.Configuracao.URLWebService
                Dim s() As String = Split(endereco, "/")
                ' The last path segment of the service address is cut off at its first occurrence.
                ' Example: a/b/c.asmx keeps a/b/, to which LinkHTML is appended.
                endereco = Mid(endereco, 1, InStr(endereco, s(s.Length - 1)) - 1)

                Dim MHTML As New MOD_Impressao
                MHTML.AbreHTML(endereco + LinkHTML)
            Else
                Dim URL As String = modiPDV.Configuracao.URLWebService.ToUpper
                URL = URL.Replace("WS_ALVOLIN.ASMX", "")

                URL &= "RL_Visualizacao.aspx?PreVenda=1&CodEmpresas=" & modiPDV.Configuracao.CodEmpresas & "&CodPreVenda=" & CodPreVenda & "&CodUsuarioLogado=" & modiPDV.Configuracao.CodUsuarioLogado
                Process.Start(URL)
            End If
        End If

        ' Shared ending of the pre-sale and full sale paths: DialogResult OK marks the sale as
        ' closed, and DoEvents lets the form finish closing.
        Me.DialogResult = DialogResult.OK
        Me.Close()
        Application.DoEvents()
    End Sub

#End Region

End Class
