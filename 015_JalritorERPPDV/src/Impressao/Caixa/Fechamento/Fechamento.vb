' Builds the cash-register closing report as PDF bytes for one closing record identified by a
' filter. GerarBytes stores the filter, then GerarReportViewer loads the embedded report
' definition, calls CarregarDados and binds the class's lists as named data sources before
' rendering. CarregarDados runs three loaders in a fixed order: the header, then the
' sangria/suprimento launches, then the sales and payment titles. That order matters because the
' sales loader's blind-count branch reads the sangria and suprimento lists filled by the second
' loader, and CarregarDados then derives the balance lines from all of them. All state lives in
' the list properties and the stored filter, which each call rebuilds, while the single report
' viewer field is reused with its data sources cleared each time.
Imports Jalritor.ERP.PDV.Impressao.Caixa.Fechamento.ModelView
Imports Jalritor.NF_e
Imports Jalritor.Util
Imports System.IO
Imports Evvavex.RegrasPromocoes
Imports Jalritor.Util.Forms
Imports Jalritor.Util.UI
Imports Microsoft.Reporting.WebForms
Imports Evvavex.Util
Namespace Impressao.Caixa.Fechamento
''' <summary>
''' Each list property is recreated by the loaders on every GerarBytes call, so one instance can
''' render different closings one after another; only the report viewer and the helper objects
''' persist between calls.
''' </summary>
Public Class Fechamento

    ''' <summary>
    ''' Supplies the printer model, the logo path and the blind-count setting read by the loaders.
    ''' </summary>
    Dim _modiPDV As New MOD_PDV
    ''' <summary>
    ''' Runs the SQL text built by each loader and returns the result as a DataTable.
    ''' </summary>
    Dim _modiDB As New MOD_DB
    ''' <summary>
    ''' Replaced by GerarBytes before any loader runs; every query filters by its
    ''' CodFinanceiroBancosCaixaFechamento.
    ''' </summary>
    Dim _filtrosFechamento As New FiltrosFechamento
    ''' <summary>
    ''' A single viewer is reused for every render; GerarReportViewer clears its data sources before
    ''' rebinding, so sources from an earlier closing do not accumulate.
    ''' </summary>
    Friend WithEvents _rptViewer As New Microsoft.Reporting.WebForms.ReportViewer
    ''' <summary>
    ''' Holds exactly one row, the header of the closing, built by CarregarInformacoesCaixa.
    ''' </summary>
    Private Property listFechamento As List(Of MV_Fechamento)
    ''' <summary>
    ''' Holds per-title rows for codes 1 to 5, one aggregate row for code 6, and zero-valued rows
    ''' added so that payment forms appear even without titles.
    ''' </summary>
    Private Property listFormasPagamento As List(Of MV_FormasPagamento)
    ''' <summary>
    ''' Holds comparison rows that pair an expected or sold value with the amount the user typed in
    ''' the blind count.
    ''' </summary>
    Private Property listFormasPagamentoConferenciaCaixa As List(Of MV_FormasPagamentoConferenciaCaixa)
    ''' <summary>
    ''' Built last by CarregarDados from the totals of the other lists.
    ''' </summary>
    Private Property listSaldo As List(Of ModelView.MV_Saldo)
    ''' <summary>
    ''' Sangria and suprimento rows both come from the same launches query, split by
    ''' TipoSangriaSuprimento.
    ''' </summary>
    Private Property listSangria As List(Of MV_Sangria)
    Private Property listSuprimento As List(Of MV_Suprimento)
    ''' <summary>
    ''' Holds one row per title of each pre-sale whose status is 2 (Situacao C).
    ''' </summary>
    Private Property listVendasCancelada As List(Of MV_VendaCancelada)
    Private Property listCreditoAdiantamento As List(Of MV_CreditoAdiantamento)
    ''' <summary>
    ''' Each of these lists receives the non-cancelled titles of one payment code: dinheiro 1,
    ''' cheque 2, cartão 3 (Pix included), boleto 4, a prazo 5, crédito/adiantamento 6 and
    ''' vale-presente 8.
    ''' </summary>
    Private Property listVendasDinheiro As List(Of MV_VendaDinheiro)
    Private Property listVendasCheque As List(Of MV_VendaCheque)
    Private Property listVendasCartao As List(Of MV_VendaCartao)
    Private Property listVendasBoleto As List(Of MV_VendaBoleto)
    Private Property listVendasAPrazo As List(Of MV_VendaAPrazo)
    Private Property listValePresente As List(Of MV_ValePresente)


    ''' <summary>
    ''' Returns the rendered PDF, or Nothing when no printer is configured, so callers must handle a
    ''' Nothing result. The filter must name an existing closing, because the header loader reads
    ''' its first row unconditionally.
    ''' </summary>
    Function GerarBytes(filtrosFechamento As FiltrosFechamento) As Byte()

        ' When this returns early, neither the filter field nor the database is touched.
        If _modiPDV.Configuracao.ModeloImpressora = ModeloImpressora_NFCE.NenhumaImpressora Then

            Return Nothing

        End If

        ' Must be stored before GerarReportViewer runs, because the loaders read this field rather
        ' than taking the filter as a parameter.
        _filtrosFechamento = filtrosFechamento

        Dim rptViewer As Microsoft.Reporting.WebForms.ReportViewer = GerarReportViewer()

        ' Render fills these ByRef values; only the returned bytes are used.
        Dim deviceInfo As String
        Dim mimeType As String = String.Empty
        Dim encoding As String = String.Empty
        Dim extension As String = String.Empty
        Dim warnings As Warning() = Nothing
        Dim streams As String() = Nothing

        ' Seeds the VB random generator from the system timer, so the number below varies between
        ' runs.
        Randomize()

        ' Rnd returns a value in [0,1), so after CInt rounding the number ranges from 0 to 1000;
        ' for example, 0.4567 becomes 457.
        Dim numRand As Integer = CInt(Rnd() * 1000)

        ' Produces the random number, an underscore and today's date in day/month/year form.
        rptViewer.LocalReport.DisplayName = numRand & "_" & Date.Now.ToString("dd/MM/yyyy")

        ' Only the page height is overridden for the PDF renderer; other page settings come from
        ' the report definition.
        deviceInfo =
                "<DeviceInfo>" +
                "<PageHeight>29.7cm</PageHeight>" +
                "</DeviceInfo>"

        ' Rendering runs the report against the data sources bound in GerarReportViewer.
        Return rptViewer.LocalReport.Render("PDF", deviceInfo, mimeType, encoding, extension, streams, warnings)

    End Function

    ''' <summary>
    ''' Loads the layout from an embedded resource, refreshes the data lists and binds seven of them
    ''' under dataset names. Each dataset in the definition needs a source with exactly its name, so
    ''' renaming one side alone makes rendering fail.
    ''' </summary>
    Private Function GerarReportViewer() As Microsoft.Reporting.WebForms.ReportViewer

        _rptViewer.Visible = True

        ' The resource bytes are wrapped in a MemoryStream because LoadReportDefinition reads from
        ' a stream.
        Dim fileDefinicaoRel As Object = New MemoryStream(My.Resources.Rec_Fechamento.Fechamento_80mm)

        _rptViewer.LocalReport.LoadReportDefinition(fileDefinicaoRel)

        ' Clearing is needed because the viewer field persists; without it, a second call would
        ' add sources whose names are already present.
        _rptViewer.LocalReport.DataSources.Clear()

        ' Must run before the Add calls: the loaders assign new list instances, and each data
        ' source holds the instance it was given at Add time.
        CarregarDados()

        _rptViewer.LocalReport.DataSources.Add(New Microsoft.Reporting.WebForms.ReportDataSource("MV_Fechamento", listFechamento))

        _rptViewer.LocalReport.DataSources.Add(New Microsoft.Reporting.WebForms.ReportDataSource("MV_FormasPagamento", listFormasPagamento))

        _rptViewer.LocalReport.DataSources.Add(New Microsoft.Reporting.WebForms.ReportDataSource("MV_FormasPagamentoConferenciaCaixa", listFormasPagamentoConferenciaCaixa))

        _rptViewer.LocalReport.DataSources.Add(New Microsoft.Reporting.WebForms.ReportDataSource("MV_Saldo", listSaldo))

        _rptViewer.LocalReport.DataSources.Add(New Microsoft.Reporting.WebForms.ReportDataSource("MV_Sangria", listSangria))

        _rptViewer.LocalReport.DataSources.Add(New Microsoft.Reporting.WebForms.ReportDataSource("MV_Suprimento", listSuprimento))

        ' The dataset name is plural here, unlike the model type, and it must match the report
        ' definition rather than the class name.
        _rptViewer.LocalReport.DataSources.Add(New Microsoft.Reporting.WebForms.ReportDataSource("MV_VendaCanceladas", listVendasCancelada))

        _rptViewer.LocalReport.Refresh()

        Return _rptViewer

    End Function

    ''' <summary>
    ''' Order is fixed: the header comes first, then the launches, then the sales.
    ''' CarregarVendas_e_FormasPagamento reads listSangria and listSuprimento in blind-count mode,
    ''' and the totals below need all three loaders to have run.
    ''' </summary>
    Private Sub CarregarDados()

        CarregarInformacoesCaixa()

        CarregarSangriaSuprimento()

        CarregarVendas_e_FormasPagamento()

        ' These totals are local; the sales loader keeps its own separate copies for the
        ' blind-count rows.
        Dim ValorSuprimentoDinheiro As Decimal = 0
        Dim ValorSuprimentoCheque As Decimal = 0
        Dim ValorSangriaDinheiro As Decimal = 0
        Dim ValorSangriaCheque As Decimal = 0
        Dim TotalVendaDinheiro As Decimal = 0
        Dim TotalVendaCheque As Decimal = 0
        Dim totalCreditoAdiantamento As Decimal = 0
        Dim totalVendasComValePresente As Decimal = 0

        ' The Count guards are only shortcuts: every list was recreated by the loaders, and Sum
        ' over an empty sequence gives 0 anyway.
        If listSuprimento.Count > 0 Then

            ' TipoLancamento 0 is cash and 1 is cheque, matching the SQL CASE in
            ' CarregarSangriaSuprimento. A launch with any other value is labelled Cheque there
            ' but counted in neither sum here.
            ValorSuprimentoDinheiro = listSuprimento.Where(Function(x) x.TipoLancamento = 0).Sum(Function(x) x.Valor)
            ValorSuprimentoCheque = listSuprimento.Where(Function(x) x.TipoLancamento = 1).Sum(Function(x) x.Valor)

        End If

        If listSangria.Count > 0 Then

            ValorSangriaDinheiro = listSangria.Where(Function(x) x.TipoLancamento = 0).Sum(Function(x) x.Valor)
            ValorSangriaCheque = listSangria.Where(Function(x) x.TipoLancamento = 1).Sum(Function(x) x.Valor)

        End If

        ' Each cash-sale row is one payment title, so a pre-sale paid with two cash titles
        ' contributes both amounts.
        If listVendasDinheiro.Count > 0 Then

            TotalVendaDinheiro = listVendasDinheiro.Sum(Function(x) x.Valor)

        End If

        If listVendasCheque.Count > 0 Then

            TotalVendaCheque = listVendasCheque.Sum(Function(x) x.Valor)

        End If

        If listCreditoAdiantamento.Count > 0 Then

            totalCreditoAdiantamento = listCreditoAdiantamento.Sum(Function(x) x.Valor)

        End If

        ' Vale-presente is shown as line (8) but enters neither available-balance formula below.
        If listValePresente.Count > 0 Then

            totalVendasComValePresente = listValePresente.Sum(Function(x) x.Valor)

        End If


        '====================MOVIMENTO/SALDO====================

        listSaldo = New List(Of ModelView.MV_Saldo)

        ' Lines (1) to (8) carry the raw totals; the numbers in their descriptions are the ones
        ' referenced by the two bold formulas that follow.
        listSaldo.Add(New ModelView.MV_Saldo With {.Descricao = "(1) Suprimentos Dinheiro", .Valor = ValorSuprimentoDinheiro})

        listSaldo.Add(New ModelView.MV_Saldo With {.Descricao = "(2) Suprimentos Cheque", .Valor = ValorSuprimentoCheque})

        listSaldo.Add(New ModelView.MV_Saldo With {.Descricao = "(3) Sangrias Dinheiro", .Valor = ValorSangriaDinheiro})

        listSaldo.Add(New ModelView.MV_Saldo With {.Descricao = "(4) Sangrias Cheque", .Valor = ValorSangriaCheque})

        listSaldo.Add(New ModelView.MV_Saldo With {.Descricao = "(5) Vendas em Dinheiro", .Valor = TotalVendaDinheiro})

        listSaldo.Add(New ModelView.MV_Saldo With {.Descricao = "(6) Vendas em Cheque", .Valor = TotalVendaCheque})

        listSaldo.Add(New ModelView.MV_Saldo With {.Descricao = "(7) Vendas em Crédito/Adiantamento", .Valor = totalCreditoAdiantamento})

        listSaldo.Add(New ModelView.MV_Saldo With {.Descricao = "(8) Vendas com Vale-presente", .Valor = totalVendasComValePresente})

        ' For example, suprimento 100, vendas dinheiro 250, crédito/adiantamento 20 and sangria 30
        ' give 100 - 30 + 250 + 20 = 340; cheque totals are not mixed in.
        listSaldo.Add(New ModelView.MV_Saldo With {.Descricao = "Saldo Disponível Dinheiro (1+5+7-3)", .Valor = ValorSuprimentoDinheiro - ValorSangriaDinheiro + TotalVendaDinheiro + totalCreditoAdiantamento, .Negrito = True})

        ' For example, suprimento cheque 50, vendas cheque 80 and sangria cheque 10 give 50 + 80 -
        ' 10 = 120.
        listSaldo.Add(New ModelView.MV_Saldo With {.Descricao = "Saldo Disponível Cheque (2+6-4)", .Valor = ValorSuprimentoCheque + TotalVendaCheque - ValorSangriaCheque, .Negrito = True})

    End Sub
    ''' <summary>
    ''' Reads the closing's header with the user and bank names and builds the single MV_Fechamento
    ''' row, with the logo as JPEG bytes when the file exists.
    ''' </summary>
    Private Sub CarregarInformacoesCaixa()

        listFechamento = New List(Of MV_Fechamento)

        Dim sql As String

        ' Left joins keep the closing row even when no user or bank row matches.
        sql = "Select fc.DataAbertura, "
        sql += " fc.HoraAbertura, "
        ' Style 103 renders the date as dd/mm/yyyy; a closing with no end date or time gets empty
        ' strings instead of NULL.
        sql += " isnull(convert(varchar, fc.DataFechamento, 103), '') as DataFechamento, "
        sql += " isnull(fc.HoraFechamento, '') as HoraFechamento, "
        sql += " us.Descricao as UsuarioCriacao, "
        sql += " ban.Descricao as Banco, "
        ' Any status other than 1, 2 or 3 falls through the CASE and yields NULL.
        sql += " Case When fc.Status = 1 Then 'Aberto' When fc.Status = 2 Then 'Fechado' When fc.Status = 3 Then 'Aguardando Conferência' End as Status "
        sql += " From TAB_FinanceiroBancosCaixaFechamento fc "
        sql += " Left Outer Join TAB_Usuarios us on us.Cod = fc.CodUsuariosCriacao  "
        sql += " Left Outer Join TAB_Bancos ban on ban.Cod = fc.CodBancos "
        ' The code from _filtrosFechamento is concatenated into the text, and one row is expected
        ' back.
        sql += " Where fc.Cod = " & _filtrosFechamento.CodFinanceiroBancosCaixaFechamento

        Dim dtResult As DataTable = _modiDB.GeraTabela(sql, "tab")

        ' Only the first row is read, so if no closing matches, Rows(0) raises an exception. Date
        ' and time are joined with a space before FormatHelper.DataHora formats them to hour and
        ' minute. MostrarConferenciaCaixa copies the blind-count setting into the header row.
        Dim ModelView As New MV_Fechamento With {.DataAbertura = FormatHelper.DataHora($"{FormatHelper.Data(dtResult.Rows(0)("DataAbertura"))} {dtResult.Rows(0)("HoraAbertura")}", FormatHelper.FormatHoraMinuto.HoraMinuto),
                                                 .DataFechamento = FormatHelper.DataHora($"{FormatHelper.Data(dtResult.Rows(0)("DataFechamento"))} {dtResult.Rows(0)("HoraFechamento")}", FormatHelper.FormatHoraMinuto.HoraMinuto),
                                                 .Usuario = dtResult.Rows(0)("UsuarioCriacao"),
                                                 .Banco = dtResult.Rows(0)("Banco"),
                                                 .MostrarConferenciaCaixa = _modiPDV.modiCaixa.ControlaFechamentoCaixaCego,
                                                 .StatusCaixa = dtResult.Rows(0)("Status")}

        ' Without a file at the configured path, the Logo property is left unset.
        If File.Exists(_modiPDV.Configuracao.Logomarca) Then

            ' The image is re-encoded as JPEG into memory; the Using blocks release the file and
            ' the stream once ToArray has copied the bytes.
            Using img As Drawing.Image = Drawing.Image.FromFile(_modiPDV.Configuracao.Logomarca)
            Using ms As New MemoryStream()
            img.Save(ms, System.Drawing.Imaging.ImageFormat.Jpeg)
            ModelView.Logo = ms.ToArray
            End Using
            End Using

        End If

        listFechamento.Add(ModelView)

    End Sub

    ''' <summary>
    ''' One query returns every launch of the closing, and the rows are then split in memory:
    ''' TipoSangriaSuprimento 1 goes to sangria, 0 to suprimento, and rows with any other value are
    ''' dropped.
    ''' </summary>
    Private Sub CarregarSangriaSuprimento()

        listSangria = New List(Of MV_Sangria)
        listSuprimento = New List(Of MV_Suprimento)

        Dim ln As String = Environment.NewLine

        Dim sql As String = "Select bcfl.Data, " & ln
        sql += " bcf.CodBancos, " & ln
        sql += " bcf.CodEmpresas, " & ln
        sql += " bcfl.CodFinanceiroBancosCaixaFechamento, " & ln
        sql += " bcfl.Valor, " & ln
        sql += " bcfl.Observacao, " & ln
        sql += " bcfl.TipoSangriaSuprimento, " & ln
        sql += " bcfl.TipoLancamento, " & ln
        ' A NULL TipoLancamento is described as Dinheiro, and every non-zero value as Cheque.
        sql += " Case isnull(bcfl.TipoLancamento,0) When 0 Then 'Dinheiro' " & ln
        sql += "                        Else 'Cheque' " & ln
        sql += " End as DescricaoTipoLancamento " & ln
        sql += " From TAB_FinanceiroBancosCaixaFechamentoLancamento bcfl " & ln
        sql += " Inner Join TAB_FinanceiroBancosCaixaFechamento bcf on bcfl.CodFinanceiroBancosCaixaFechamento = bcf.Cod " & ln
        sql += " Where bcfl.CodFinanceiroBancosCaixaFechamento = " & _filtrosFechamento.CodFinanceiroBancosCaixaFechamento

        Dim dtResult As DataTable = _modiDB.GeraTabela(sql, "tab")

        ' With no launches, both lists stay empty, which the totals in CarregarDados treat as
        ' zero.
        If dtResult.Rows.Count > 0 Then

            '========================SANGRIAS========================

            Dim drSangrias As DataRow() = dtResult.Select("TipoSangriaSuprimento = 1")

            ' The sangria rows were selected just above with TipoSangriaSuprimento = 1.
            If drSangrias.Count > 0 Then

                For Each drSangria As DataRow In drSangrias

                    listSangria.Add(New ModelView.MV_Sangria With {.DescricaoTipoLancamento = drSangria("DescricaoTipoLancamento"),
                                                                   .TipoLancamento = drSangria("TipoLancamento"),
                                                                   .Observacao = drSangria("Observacao"),
                                                                   .Valor = drSangria("Valor")})

                Next

            End If

            '========================SUPRIMENTOS========================

            drSangrias = dtResult.Select("TipoSangriaSuprimento = 0")

            ' The same array variable now holds the suprimento rows, selected with
            ' TipoSangriaSuprimento = 0.
            If drSangrias.Count > 0 Then

                For Each drSangria As DataRow In drSangrias

                    listSuprimento.Add(New ModelView.MV_Suprimento With {.DescricaoTipoLancamento = drSangria("DescricaoTipoLancamento"),
                                                                         .TipoLancamento = drSangria("TipoLancamento"),
                                                                         .Observacao = drSangria("Observacao"),
                                                                         .Valor = drSangria("Valor")})

                Next

            End If

        End If

    End Sub

    ''' <summary>
    ''' Fills the per-form sale lists, the cancelled list and the two payment-form summaries from
    ''' one query of payment titles, plus the user's blind-count amounts from a second query. All
    ''' lists are reset first, so with no titles they stay empty and no Pix or zero rows are added.
    ''' </summary>
    Private Sub CarregarVendas_e_FormasPagamento()

        listVendasDinheiro = New List(Of MV_VendaDinheiro)
        listVendasCheque = New List(Of MV_VendaCheque)
        listVendasCartao = New List(Of MV_VendaCartao)
        listVendasBoleto = New List(Of MV_VendaBoleto)
        listVendasAPrazo = New List(Of MV_VendaAPrazo)
        listValePresente = New List(Of MV_ValePresente)
        listCreditoAdiantamento = New List(Of MV_CreditoAdiantamento)
        listFormasPagamento = New List(Of MV_FormasPagamento)
        listFormasPagamentoConferenciaCaixa = New List(Of MV_FormasPagamentoConferenciaCaixa)
        listVendasCancelada = New List(Of MV_VendaCancelada)

        Dim sql As String
        Dim ln As String = Environment.NewLine
        ' TAB_PreVendaTitulos is inner-joined, so the query yields one row per payment title of
        ' each pre-sale in the closing, and a pre-sale split across two forms appears twice.
        ' Pre-sales lacking a title, client or natureza row are left out.
        sql = " Select isnull(nt.CodFinanceiroBancosCaixaFechamento, 0) as CodFinanceiroBancosCaixaFechamento, " & ln
        ' Status 2 marks the pre-sale as cancelled, and all its titles then go only to the
        ' cancelled list, whatever their form.
        sql += " CASE WHEN nt.status = 2 " & ln
        sql += "    THEN 'C' " & ln
        sql += "    ELSE 'N' " & ln
        sql += " END Situacao, " & ln
        sql += " nt.CodEmpresas, " & ln
        sql += " Convert(varchar, nt.NumeroCupom) as Documento, " & ln
        sql += " isnull(ban.Cod,0) as CodBancos, " & ln
        ' Cheque titles get the literal bank name Cheque; other titles get the bank description,
        ' falling back to 0 when no bank is linked.
        sql += " Case isnull(fp.CodFormasPagamento,0)  " & ln
        sql += " " & vbTab & "When 2 Then 'Cheque' " & ln
        sql += " " & vbTab & "Else isnull(ban.Descricao,0) " & ln
        sql += " End as Banco, " & ln
        sql += " nt.CodClientes, " & ln
        sql += " cli.Descricao as Cliente, " & ln
        sql += " nt.Data as DataEmissao, " & ln
        sql += " isnull(fp.CodFormasPagamento, 0) as FormaPagamento, " & ln
        ' The Pix test comes before the credit and debit tests, so a card title whose brand
        ' description contains PIX is labelled Pix regardless of TipoCartao. Codes 6 and 8 match
        ' no branch and get a NULL description.
        sql += " Case When isnull(fp.CodFormasPagamento, 0) = 1 Then 'Dinheiro' " & ln
        sql += "    When isnull(fp.CodFormasPagamento, 0) = 3 and upper(isnull(car.Descricao, '')) like '%PIX%' then 'Pix' " & ln
        sql += "    When isnull(fp.CodFormasPagamento, 0) = 2 Then 'Cheque' " & ln
        sql += "    When isnull(fp.CodFormasPagamento, 0) = 3 and fp.TipoCartao = 0 Then 'Cartão de Crédito' " & ln
        sql += "    When isnull(fp.CodFormasPagamento, 0) = 3 and fp.TipoCartao = 1 Then 'Cartão de Débito' " & ln
        sql += "    When isnull(fp.CodFormasPagamento, 0) = 4 Then 'Boleto' " & ln
        sql += "    When isnull(fp.CodFormasPagamento, 0) = 5 Then 'A Prazo' " & ln
        sql += " End FormaPagamentoDescricao, " & ln
        ' A constant zero, so per-title rows carry no typed amount; typed amounts come only from
        ' the blind-count query.
        sql += " 0.00 as UsuarioValorCaixaCego, " & ln
        sql += " isnull(fp.Data, '') as FormaPagamentoData, " & ln
        sql += " isnull(car.Cod, 0) as CodBandeiraCartao, " & ln
        sql += " isnull(car.Descricao, '') as BandeiraCartao, " & ln
        sql += " isnull(fp.ChequeNumero, '') as ChequeNumero, " & ln
        sql += " isnull(fp.TipoCartao, 0) as TipoCartao, " & ln
        sql += " fp.Valor " & ln
        sql += " From TAB_PreVenda nt " & ln
        sql += " Inner Join TAB_Clientes cli on cli.Cod = nt.CodClientes " & ln
        sql += " Inner Join TAB_NaturezaOperacao nat on nat.Cod = nt.CodNaturezaOperacao " & ln
        sql += " Inner Join TAB_PreVendaTitulos fp on nt.Cod = fp.CodPreVenda " & ln
        sql += " Left Outer Join TAB_BandeirasCartao car on car.Cod = fp.CodBandeirasCartao " & ln
        sql += " Left Outer Join TAB_Bancos ban on ban.Cod = fp.CodBancos " & ln
        sql += " Where nt.CodFinanceiroBancosCaixaFechamento = " & _filtrosFechamento.CodFinanceiroBancosCaixaFechamento & ln

        Dim dtResult As DataTable = _modiDB.GeraTabela(sql, "tab")

        ' This query reads the amounts the user typed per form. Only its first row is used below,
        ' and when it returns no row every typed amount becomes 0.
        sql = " Select Cod, " & ln
        sql += vbTab & "CodUsuarios, " & ln
        sql += vbTab & "CodFinanceiroBancosCaixaFechamento, " & ln
        sql += vbTab & "CodBancos, " & ln
        sql += vbTab & "CodEmpresas, " & ln
        sql += vbTab & "ValorDinheiro, " & ln
        sql += vbTab & "valorCheque, " & ln
        sql += vbTab & "ValorCartaoCredito, " & ln
        sql += vbTab & "ValorcartaoDebito, " & ln
        sql += vbTab & "ValorAPrazo, " & ln
        sql += vbTab & "ValorPix " & ln
        sql += " From TAB_FinanceiroBancosCaixaCego " & ln
        sql += " Where CodFinanceiroBancosCaixaFechamento = " & _filtrosFechamento.CodFinanceiroBancosCaixaFechamento

        Dim dtUsuarioValorCego As DataTable = _modiDB.GeraTabela(sql, "tab")

        ' Nothing below runs when the closing has no titles, which leaves even the conferência
        ' list empty.
        If dtResult.Rows.Count > 0 Then

            ' These are separate from the totals in CarregarDados; here they only build the
            ' expected values of the blind-count rows.
            Dim ValorSuprimentoDinheiro As Decimal = 0
            Dim ValorSuprimentoCheque As Decimal = 0
            Dim ValorSangriaDinheiro As Decimal = 0
            Dim ValorSangriaCheque As Decimal = 0
            Dim totalVendasComValePresente As Decimal = 0
            Dim totalCreditoAdiantamento As Decimal = 0

            ' Selects the dinheiro rows: code 1 titles of non-cancelled pre-sales.
            Dim drFechamento As DataRow() = dtResult.Select("Situacao = 'N' And FormaPagamento = 1")

            If drFechamento.Count > 0 Then

                For Each drventas As DataRow In drFechamento

                    listVendasDinheiro.Add(New ModelView.MV_VendaDinheiro With {.Documento = drventas("Documento"),
                                                                                .CodBancos = drventas("CodBancos"),
                                                                                .Banco = drventas("Banco"),
                                                                                .CodClientes = drventas("CodClientes"),
                                                                                .Cliente = drventas("Cliente"),
                                                                                .DataEmissao = drventas("DataEmissao"),
                                                                                .Valor = drventas("Valor")})

                Next

            End If

            '================================================================= A VISTA CHEQUE  =================================================================

            drFechamento = dtResult.Select("Situacao = 'N' And FormaPagamento = 2")

            ' Cheque rows, code 2, carry the cheque number and the title date instead of the bank
            ' and emission date.
            If drFechamento.Count > 0 Then

                For Each drventas As DataRow In drFechamento

                    listVendasCheque.Add(New ModelView.MV_VendaCheque With {.Documento = drventas("Documento"),
                                                                            .ChequeNumero = drventas("ChequeNumero"),
                                                                            .CodClientes = drventas("CodClientes"),
                                                                            .Cliente = drventas("Cliente"),
                                                                            .FormaPagamentoData = drventas("FormaPagamentoData"),
                                                                            .Valor = drventas("Valor")})

                Next

            End If

            '=================================================================CARTÃO  =================================================================

            drFechamento = dtResult.Select("situacao = 'n' and formapagamento = 3")

            ' DataTable.Select matches column names, and with the table's default CaseSensitive of
            ' False also string values, without regard to case. This lowercase filter therefore
            ' selects code 3 rows like the others, Pix titles included.
            If drFechamento.Count > 0 Then

                For Each drventas As DataRow In drFechamento

                    listVendasCartao.Add(New ModelView.MV_VendaCartao With {.Documento = drventas("Documento"),
                                                                            .CodBandeiraCartao = drventas("CodBandeiraCartao"),
                                                                            .BandeiraCartao = drventas("BandeiraCartao"),
                                                                            .CodClientes = drventas("CodClientes"),
                                                                            .Cliente = drventas("Cliente"),
                                                                            .FormaPagamentoData = drventas("FormaPagamentoData"),
                                                                            .Valor = drventas("Valor"),
                                                                            .TipoCartao = drventas("TipoCartao")})

                Next

            End If

            '================================================================= BOLETO  =================================================================

            drFechamento = dtResult.Select("Situacao = 'N' And FormaPagamento = 4")

            ' Boleto rows, code 4.
            If drFechamento.Count > 0 Then

                For Each drventas As DataRow In drFechamento

                    listVendasBoleto.Add(New ModelView.MV_VendaBoleto With {.Documento = drventas("Documento"),
                                                                            .CodClientes = drventas("CodClientes"),
                                                                            .Cliente = drventas("Cliente"),
                                                                            .FormaPagamentoData = drventas("FormaPagamentoData"),
                                                                            .Valor = drventas("Valor")})

                Next

            End If

            '================================================================= A PRAZO  =================================================================

            drFechamento = dtResult.Select("Situacao = 'N' And FormaPagamento = 5")

            ' A prazo rows, code 5.
            If drFechamento.Count > 0 Then

                For Each drventas As DataRow In drFechamento

                    listVendasAPrazo.Add(New ModelView.MV_VendaAPrazo With {.Documento = drventas("Documento"),
                                                                            .CodClientes = drventas("CodClientes"),
                                                                            .Cliente = drventas("Cliente"),
                                                                            .FormaPagamentoData = drventas("FormaPagamentoData"),
                                                                            .Valor = drventas("Valor")})

                Next

            End If

            '================================================================= CREDITO ADIANTAMENTO  =================================================================

            drFechamento = dtResult.Select("Situacao = 'N' And FormaPagamento = 6")

            ' Crédito/adiantamento rows, code 6; this list also feeds the aggregate row and the
            ' dinheiro expected value below.
            If drFechamento.Count > 0 Then

                For Each drventas As DataRow In drFechamento

                    listCreditoAdiantamento.Add(New ModelView.MV_CreditoAdiantamento With {.Documento = drventas("Documento"),
                                                                                           .CodClientes = drventas("CodClientes"),
                                                                                           .Cliente = drventas("Cliente"),
                                                                                           .FormaPagamentoData = drventas("FormaPagamentoData"),
                                                                                           .Valor = drventas("Valor")})

                Next

            End If

            '================================================================= VALE PRESENTE  =================================================================

            drFechamento = dtResult.Select("Situacao = 'N' And FormaPagamento = 8")

            ' Vale-presente rows, code 8; they get no row in the payment-form summary.
            If drFechamento.Count > 0 Then

                For Each drventas As DataRow In drFechamento

                    listValePresente.Add(New ModelView.MV_ValePresente With {.Documento = drventas("Documento"),
                                                                             .CodClientes = drventas("CodClientes"),
                                                                             .Cliente = drventas("Cliente"),
                                                                             .FormaPagamentoData = drventas("FormaPagamentoData"),
                                                                             .Valor = drventas("Valor")})

                Next

            End If

            '================================================================= CANCELAMENTOS  =================================================================

            drFechamento = dtResult.Select("Situacao = 'C'")

            ' Cancelled pre-sales of every form, one row per title.
            If drFechamento.Count > 0 Then

                For Each drventas As DataRow In drFechamento

                    listVendasCancelada.Add(New ModelView.MV_VendaCancelada With {.Documento = drventas("Documento"),
                                                                                  .CodBancos = drventas("CodBancos"),
                                                                                  .Banco = drventas("Banco"),
                                                                                  .CodClientes = drventas("CodClientes"),
                                                                                  .Cliente = drventas("Cliente"),
                                                                                  .DataEmissao = drventas("DataEmissao"),
                                                                                  .Valor = drventas("Valor")})

                Next

            End If

            '================================================================= FORMAS PAGAMENTO  =================================================================

            drFechamento = dtResult.Select("Situacao = 'N' And FormaPagamento in (1, 2, 3, 4, 5) ")

            ' Rows are not grouped here: three cash titles give three rows with code 1.
            For Each drFormaPagamento As DataRow In drFechamento

                listFormasPagamento.Add(New MV_FormasPagamento With {.FormaPagamento = drFormaPagamento("FormaPagamento"),
                                                                     .FormaPagamentoDescricao = drFormaPagamento("FormaPagamentoDescricao"),
                                                                     .Valor = drFormaPagamento("Valor"),
                                                                     .BandeiraCartao = drFormaPagamento("BandeiraCartao"),
                                                                     .UsuarioValorCaixaCego = drFormaPagamento("UsuarioValorCaixaCego")})

            Next

            ' Code 6 is added as one aggregate row rather than per title. Compute only runs when
            ' the list is non-empty, and the list came from the same filter, so the sum covers at
            ' least one row; for example, titles of 15 and 25 give 40.
            If listCreditoAdiantamento.Count() <> 0 Then

                listFormasPagamento.Add(New MV_FormasPagamento With {.FormaPagamento = 6,
                                                                     .FormaPagamentoDescricao = "Crédito/Adiantamento",
                                                                     .Valor = dtResult.Compute("Sum(Valor)", "FormaPagamento = 6 and Situacao = 'N'")})

            End If

            ' Holds the distinct codes already present, so that non-blind mode adds a zero row
            ' only for forms that have no titles.
            Dim lstFormPagtoId As List(Of Integer) = listFormasPagamento.Select(Function(x) x.FormaPagamento).Distinct.ToList
            ' Read once before the loop; it decides between the zero-row branch and the
            ' blind-count branch.
            Dim ControlaFechamentoCaixaCego As Boolean = _modiPDV.modiCaixa.ControlaFechamentoCaixaCego()
            ' Iterates every value of the FormaPagamento enum; the branch taken depends on the
            ' value and on the blind-count setting.
            Dim lstEnum As Integer() = [Enum].GetValues(GetType(FormaPagamento))

            For Each FormaPagamento As FormaPagamento In lstEnum

                ' Card always gets two zero-valued rows, crédito and débito, in both modes, each
                ' carrying its typed blind amount or 0. They go into listFormasPagamento and are
                ' copied to the conferência list later.
                If FormaPagamento = FormaPagamento.Cartao Then

                    Dim objFormaPgto As New MV_FormasPagamento

                    objFormaPgto.FormaPagamento = EnumHelper.RetornaIdDoEnumerado(Of FormaPagamento)(FormaPagamento)
                    objFormaPgto.FormaPagamentoDescricao = EnumHelper.RetornaDescricaoDoEnumerado(FormaPagamento, True) & " de Crédito"
                    objFormaPgto.Valor = 0

                    If dtUsuarioValorCego.Rows.Count > 0 Then
                        objFormaPgto.UsuarioValorCaixaCego = dtUsuarioValorCego.Rows(0)("ValorCartaoCredito")
                    Else
                        objFormaPgto.UsuarioValorCaixaCego = 0.0
                    End If

                    listFormasPagamento.Add(objFormaPgto)

                    objFormaPgto = New MV_FormasPagamento

                    objFormaPgto.FormaPagamento = EnumHelper.RetornaIdDoEnumerado(Of FormaPagamento)(FormaPagamento)
                    objFormaPgto.FormaPagamentoDescricao = EnumHelper.RetornaDescricaoDoEnumerado(FormaPagamento, True) & " de Débito"
                    objFormaPgto.Valor = 0

                    If dtUsuarioValorCego.Rows.Count > 0 Then
                        objFormaPgto.UsuarioValorCaixaCego = dtUsuarioValorCego.Rows(0)("ValorCartaoDebito")
                    Else
                        objFormaPgto.UsuarioValorCaixaCego = 0.0
                    End If
                    listFormasPagamento.Add(objFormaPgto)

                ElseIf Not ControlaFechamentoCaixaCego Then

                    ' Non-blind mode: a form with no titles gets a zero row, so the summary lists
                    ' every form.
                    If Not lstFormPagtoId.Contains(CInt(FormaPagamento)) Then

                        listFormasPagamento.Add(New MV_FormasPagamento With {.FormaPagamento = EnumHelper.RetornaIdDoEnumerado(Of FormaPagamento)(FormaPagamento),
                                                                             .FormaPagamentoDescricao = EnumHelper.RetornaDescricaoDoEnumerado(FormaPagamento, True),
                                                                             .Valor = 0.0})


                    End If

                Else

                    ' Blind mode: each non-card form gets a conferência row whose Valor is an
                    ' expected amount and whose typed amount comes from the blind-count record.
                    Dim objFormaPagtoFechamentoCego As New MV_FormasPagamentoConferenciaCaixa

                    objFormaPagtoFechamentoCego.FormaPagamento = FormaPagamento
                    objFormaPagtoFechamentoCego.FormaPagamentoDescricao = EnumHelper.RetornaDescricaoDoEnumerado(FormaPagamento, True)
                    objFormaPagtoFechamentoCego.Valor = 0

                    If FormaPagamento = FormaPagamento.Dinheiro Then

                        If dtUsuarioValorCego.Rows.Count > 0 Then
                            objFormaPagtoFechamentoCego.UsuarioValorCaixaCego = dtUsuarioValorCego.Rows(0)("ValorDinheiro")
                        Else
                            objFormaPagtoFechamentoCego.UsuarioValorCaixaCego = 0.0
                        End If

                        If listSuprimento.Count > 0 Then

                            ValorSuprimentoDinheiro = listSuprimento.Where(Function(x) x.TipoLancamento = 0).Sum(Function(x) x.Valor)

                        End If

                        If listSangria.Count > 0 Then

                            ValorSangriaDinheiro = listSangria.Where(Function(x) x.TipoLancamento = 0).Sum(Function(x) x.Valor)

                        End If

                        If listCreditoAdiantamento.Count > 0 Then

                            totalCreditoAdiantamento = listCreditoAdiantamento.Sum(Function(x) x.Valor)

                        End If

                        ' The expected cash here covers only suprimento, crédito/adiantamento and
                        ' sangria; cash sales arrive as their own rows in the copy loop below. For
                        ' example, suprimento 100, crédito 20 and sangria 30 give 90.
                        objFormaPagtoFechamentoCego.Valor = ValorSuprimentoDinheiro + totalCreditoAdiantamento - ValorSangriaDinheiro

                    ElseIf FormaPagamento = FormaPagamento.Cheque Then

                        If dtUsuarioValorCego.Rows.Count > 0 Then
                            objFormaPagtoFechamentoCego.UsuarioValorCaixaCego = dtUsuarioValorCego.Rows(0)("ValorCheque")
                        Else
                            objFormaPagtoFechamentoCego.UsuarioValorCaixaCego = 0.0
                        End If

                        If listSuprimento.Count > 0 Then

                            ValorSuprimentoCheque = listSuprimento.Where(Function(x) x.TipoLancamento = 1).Sum(Function(x) x.Valor)

                        End If

                        If listSangria.Count > 0 Then

                            ValorSangriaCheque = listSangria.Where(Function(x) x.TipoLancamento = 1).Sum(Function(x) x.Valor)

                        End If

                        ' For example, suprimento cheque 50 and sangria cheque 10 give 40; cheque
                        ' sales are likewise copied in below as separate rows.
                        objFormaPagtoFechamentoCego.Valor = ValorSuprimentoCheque - ValorSangriaCheque

                    ElseIf FormaPagamento = FormaPagamento.APrazo Then

                        ' A prazo keeps Valor 0 and carries only the typed amount.
                        If dtUsuarioValorCego.Rows.Count > 0 Then
                            objFormaPagtoFechamentoCego.UsuarioValorCaixaCego = dtUsuarioValorCego.Rows(0)("ValorAPrazo")
                        Else
                            objFormaPagtoFechamentoCego.UsuarioValorCaixaCego = 0.0
                        End If

                    Else
                        ' Other forms get neither an expected value nor a typed amount here.
                        objFormaPagtoFechamentoCego.UsuarioValorCaixaCego = 0.0
                    End If

                    listFormasPagamentoConferenciaCaixa.Add(objFormaPagtoFechamentoCego)

                End If
            Next

            ' Runs after the enum loop, so the card rows and, in non-blind mode, the zero rows are
            ' copied too. Code 6 is skipped; in blind mode, crédito/adiantamento enters this list
            ' only through the dinheiro expected value.
            For Each objFormaPagto As MV_FormasPagamento In listFormasPagamento

                If objFormaPagto.FormaPagamento <> 6 Then

                    listFormasPagamentoConferenciaCaixa.Add(New MV_FormasPagamentoConferenciaCaixa With {.BandeiraCartao = objFormaPagto.BandeiraCartao,
                                                                                                         .FormaPagamento = objFormaPagto.FormaPagamento,
                                                                                                         .FormaPagamentoDescricao = objFormaPagto.FormaPagamentoDescricao,
                                                                                                         .UsuarioValorCaixaCego = objFormaPagto.UsuarioValorCaixaCego,
                                                                                                         .Valor = objFormaPagto.Valor})
                End If

            Next

            ' Whenever the closing has titles, a Pix line with code 7 and Valor 0 is appended
            ' last, carrying the typed Pix amount or 0; Pix titles themselves reach this list as
            ' code 3 rows copied above.
            listFormasPagamentoConferenciaCaixa.Add(New MV_FormasPagamentoConferenciaCaixa With {.BandeiraCartao = String.Empty,
                                                                                                .FormaPagamento = 7,
                                                                                                .FormaPagamentoDescricao = "Pix",
                                                                                                .UsuarioValorCaixaCego = If(dtUsuarioValorCego.Rows.Count > 0, dtUsuarioValorCego.Rows(0)("ValorPix"), 0),
                                                                                                .Valor = 0.0})

        End If

    End Sub

End Class
End Namespace
