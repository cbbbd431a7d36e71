' Runs a tray-resident form that gathers ERP data for six exports (companies, clients, products,
' sales, stock and purchases), either once a day after a configured time or on demand for a typed
' date range. A one-minute timer drives the daily run, and the manual button pauses that timer
' while it works. Both paths go through GerarArquivos, which has one GeraRelatorio builder fill
' each export object with a header and detail records, and only then calls Gerar on each object.
' The builders share the modi configuration (output directory, company lists, supplier lists) and
' the DataCorrente and DataMovimento fields, which every entry point refreshes before generating.
' Option Compare Text makes every string comparison in the file case-insensitive, including the
' "Erro" checks and the Situacao = "C" test.
Option Compare Text

Imports Jalritor.Util.API
Imports Jalritor.Util.Forms
Imports Jalritor.Util.Forms.Menssagens

''' <summary>
''' Each GeraRelatorio method fills the object it receives, and the matching SQL builder supplies
''' its rows. An automatic run covers the 30 days ending yesterday; a manual run covers the dates
''' typed in txtDataInicial and txtDataFinal.
''' </summary>
Public Class frmRalsarexAccera

    ''' <summary>
    ''' Holds the configuration read by every builder. It is replaced with a new instance after the
    ''' settings dialog returns OK and after each automatic run saves, so later reads go through a
    ''' fresh object.
    ''' </summary>
    Private modi As New MOD_Modulo
    ''' <summary>
    ''' Used only for its RetornaBranco and RetornaBoolean helpers, which normalise database values
    ''' before they are tested or copied.
    ''' </summary>
    Private modiDB As New MOD_DB

    ''' <summary>
    ''' Holds the text returned by ValidaData or GerarArquivos. Callers treat any message containing
    ''' "Erro" (in any letter case, because of Option Compare Text) as a failure.
    ''' </summary>
    Private mensagem As String

    ''' <summary>
    ''' The run date, with no time part. Every output file name and the DataArquivo header fields
    ''' are built from it.
    ''' </summary>
    Private DataCorrente As Date
    ''' <summary>
    ''' The last day of the automatic window. It is yesterday on load and on each tick; the manual
    ''' button sets it to today, but manual queries use the text boxes instead.
    ''' </summary>
    Private DataMovimento As Date
    ''' <summary>
    ''' Set only after the user confirms the close prompt, so the Disposed handler ends the whole
    ''' application only on a confirmed close.
    ''' </summary>
    Private flgFechar As Boolean = False

    ''' <summary>
    ''' Returns True when more than one process shares this executable's name. GetProcessesByName
    ''' includes the current process, so with two copies running the array has two entries, UBound
    ''' is 1, and the result is True.
    ''' </summary>
    Public Function PrevInstance() As Boolean
        If UBound(Diagnostics.Process.GetProcessesByName(Diagnostics.Process.GetCurrentProcess.ProcessName)) > 0 Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Runs after FormClosing; flgFechar tells whether that close was confirmed.
    ''' </summary>
    Private Sub frmRalsarexAccera_Disposed(sender As Object, e As EventArgs) Handles Me.Disposed
        If flgFechar Then
            Application.Exit()
        End If
    End Sub

    ''' <summary>
    ''' Every close request, whatever its source, must pass this Yes/No prompt. Answering No cancels
    ''' the close and leaves flgFechar False.
    ''' </summary>
    Private Sub Form1_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        If MsgBox("Confirma fechamento da aplicação?", MsgBoxStyle.YesNo, "Atenção") = vbYes Then
            e.Cancel = False
            flgFechar = True
        Else
            e.Cancel = True
        End If
    End Sub

    Private Sub frmRalsarexAccera_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        ' Formatting Now as dd/MM/yyyy and assigning it back to a Date drops the time of day. The
        ' text is converted back by the current culture, so the result is today's date at midnight
        ' only where the culture reads day-first dates.
        DataCorrente = Format(Now(), "dd/MM/yyyy")
        ' Yesterday is the end of the automatic window. For example, on the 31st of a 31-day month
        ' DataMovimento is the 30th, and the builders subtract 29 more days, so the window starts
        ' on the 1st.
        DataMovimento = DataCorrente.AddDays(-1)

        Try
            ' The manual button stays hidden unless the module check below succeeds, so manual
            ' generation is offered only where the timer also runs.
            btnGerar.Visible = False
            If ModuloAtivoERP(64) Then
                tmrRalsarexAccera.Enabled = True
                ' 60000 ms gives one tick per minute. Each tick only checks whether the daily run
                ' is due, so a run starts within about a minute after the configured time.
                tmrRalsarexAccera.Interval = 60000
                msn.Text = "Serviço Em Operação..."
                msn.ForeColor = Color.Green
                btnGerar.Visible = True

            Else
                tmrRalsarexAccera.Enabled = False
                msn.Text = "Módulo não contratado! Entre em contato com o suporte."
                msn.ForeColor = Color.Red
            End If
        Catch ex As RegraDeNegocioException
            Call New Notificator().asButtonOK().notification(ex)
        End Try

    End Sub

    ''' <summary>
    ''' Every resize keeps the tray icon visible with the form's caption as its tooltip and balloon
    ''' text. Minimizing hides the form, so the tray icon becomes the only way back to it.
    ''' </summary>
    Private Sub frmRalsarexAccera_Resize(sender As Object, e As EventArgs) Handles MyBase.Resize
        NotifyIcon1.Visible = True
        NotifyIcon1.Text = Me.Text
        NotifyIcon1.BalloonTipTitle = Me.Text
        NotifyIcon1.BalloonTipText = Me.Text

        If Me.WindowState = FormWindowState.Minimized Then
            Me.Hide()
        End If
    End Sub

    ''' <summary>
    ''' Restores the form hidden on minimize, returns it to normal size and hides the tray icon
    ''' again until the next minimize.
    ''' </summary>
    Private Sub NotifyIcon1_MouseDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles NotifyIcon1.MouseDoubleClick
        If Me.WindowState = FormWindowState.Minimized Then
            Me.Show()
        End If

        NotifyIcon1.Visible = False
        Me.WindowState = FormWindowState.Normal
        Me.ShowInTaskbar = True
    End Sub

    ''' <summary>
    ''' Fires every minute while the timer is enabled and starts an automatic generation at most
    ''' once per calendar day.
    ''' </summary>
    Private Sub tmrRalsarexAccera_Tick(sender As Object, e As EventArgs) Handles tmrRalsarexAccera.Tick
        Dim UltimaGeracao As String

        ' The dates are recomputed on every tick, so a service left running past midnight moves
        ' its window to the new day.
        DataCorrente = Format(Now(), "dd/MM/yyyy")
        DataMovimento = DataCorrente.AddDays(-1)

        ' Ticks stop while this one works. The Finally block turns the timer back on even when
        ' generation throws or the error branch leaves through Exit Sub.
        tmrRalsarexAccera.Enabled = False
        Try

        UltimaGeracao = modi.Configuracao.HorarioSalvar
        ' An empty configured time falls back to 00:50.
        If UltimaGeracao = "" Then UltimaGeracao = "00:50"

        Dim DataUltimaGeracao As Date = modi.Configuracao.DataUltimaGeracao

        ' Both parts must hold. The HH:mm strings are zero-padded 24-hour text, so comparing them
        ' as text follows clock order ("09:05" < "10:00"). The date part compares today at
        ' midnight with the saved last-generation timestamp. For example, if the last run was
        ' saved yesterday at 00:51:10, today at midnight is later and the run is allowed; once
        ' today's run saves today at 00:51:10, today at midnight is earlier, so later ticks skip
        ' until tomorrow. Because And is used, both sides are evaluated, so a HorarioSalvar that
        ' CDate cannot parse throws every tick.
        If (Format(Now(), "HH:mm") > Format(CDate(UltimaGeracao), "HH:mm")) And (CDate(Format(Now(), "dd/MM/yyyy")) > DataUltimaGeracao) Then


            mensagem = Me.GerarArquivos(False)
            ' On an error message the status label turns red and Exit Sub leaves at once. The
            ' Finally block still re-enables the timer.
            If InStr(mensagem, "Erro", CompareMethod.Text) > 0 Then
                msn.Text = mensagem
                msn.ForeColor = Color.Red
                Exit Sub
            Else
                msn.Text = "Serviço Em Operação..."
                msn.Text += vbNewLine & "Arquivos Gerados Com Sucesso!! "
                msn.Text += vbNewLine & Now
                msn.ForeColor = Color.Green
            End If
        End If

        Catch ex As Exception
            ' Any exception from the configuration reads or from generation is shown in the status
            ' label instead of being raised. The timer keeps running, so the next tick tries again
            ' while the run is still due.
            msn.Text = ex.Message
            msn.ForeColor = Color.Red
        Finally
            tmrRalsarexAccera.Enabled = True
        End Try

    End Sub

    Private Sub picConfiguracao_Click(sender As Object, e As EventArgs) Handles picConfiguracao.Click

        ' The timer's previous state is saved and the timer is paused while the modal settings
        ' dialog is open, so no automatic run can start mid-edit. The saved state is restored
        ' afterwards.
        Dim timerAtivo As Boolean = tmrRalsarexAccera.Enabled
        tmrRalsarexAccera.Enabled = False

        Dim frm As frmConfiguracoes
        If IsNothing(frm) Then
            frm = New frmConfiguracoes
            If frm.ShowDialog = Windows.Forms.DialogResult.OK Then
                ' Only an OK result swaps in a new MOD_Modulo, so the builders read the settings
                ' through a fresh object; Cancel keeps the current instance.
                modi = New MOD_Modulo
            End If
            frm.Dispose()

        End If

        tmrRalsarexAccera.Enabled = timerAtivo

    End Sub

    ''' <summary>
    ''' Generates all six exports for a typed period without touching the saved last-generation
    ''' date, so the daily automatic run still happens.
    ''' </summary>
    Private Sub btnGerar_Click(sender As Object, e As EventArgs) Handles btnGerar.Click

        tmrRalsarexAccera.Enabled = False

        DataCorrente = Format(Now(), "dd/MM/yyyy")
        ' In manual mode DataMovimento is today, but the manual branches of the builders take
        ' their period from the text boxes. DataCorrente still names the files after today.
        DataMovimento = DataCorrente

        ' Both dates are required and checked with ValidaData before anything is queried. Each
        ' early exit turns the timer back on, because it was stopped at the top of this handler.
        If Not txtDataInicial.Text = "" Then
            mensagem = modi.ValidaData(txtDataInicial.Text)
            If InStr(mensagem, "Erro", CompareMethod.Text) > 0 Then
                MsgBox(mensagem)
                tmrRalsarexAccera.Enabled = True
                Exit Sub
            End If
        Else
            MsgBox("Erro: Para gerar é necessário informar a data inicial. Verifique")
            tmrRalsarexAccera.Enabled = True
            Exit Sub
        End If

        If Not txtDataFinal.Text = "" Then
            mensagem = modi.ValidaData(txtDataFinal.Text)
            If InStr(mensagem, "Erro", CompareMethod.Text) > 0 Then
                MsgBox(mensagem)
                tmrRalsarexAccera.Enabled = True
                Exit Sub
            End If
        Else
            MsgBox("Erro: Para gerar é necessário informar a data final. Verifique")
            tmrRalsarexAccera.Enabled = True
            Exit Sub
        End If

        ' Passing True makes the builders use the typed dates, makes the sales export skip its
        ' COPIA file, and keeps GerarArquivos from saving configuration.
        mensagem = Me.GerarArquivos(True)
        If InStr(mensagem, "Erro", CompareMethod.Text) > 0 Then
            msn.Text = mensagem
            msn.ForeColor = Color.Red
            tmrRalsarexAccera.Enabled = True
        Else
            MsgBox("Arquivos Gerados com Sucesso!")
            msn.Text = "Serviço Em Operação..."
            msn.Text += vbNewLine & "Arquivos Gerados Manualmente Com Sucesso!!"
            msn.Text += vbNewLine & Now
            msn.ForeColor = Color.Green
            tmrRalsarexAccera.Enabled = True
        End If

    End Sub

    ''' <summary>
    ''' Builds one object per export and fills all of them before any Gerar call. A query failure in
    ''' any builder therefore stops the run before Gerar runs for any export. Exceptions are not
    ''' caught here and reach the caller.
    ''' </summary>
    Private Function GerarArquivos(Manual As Boolean) As String
        Dim clsEmpresas As New clsRalsarexAcceraEmpresas
        Dim clsCliente As New clsRalsarexAcceraClientes
        Dim clsProduto As New clsRalsarexAcceraProdutos
        Dim clsVenda As New clsRalsarexAcceraVendas
        Dim clsEstoque As New clsRalsarexAcceraEstoques
        Dim clsCompra As New clsRalsarexAcceraCompras

        ' The builder order fixes the order of the queries; every builder first looks up the
        ' distributor CNPJ from the first code in CodEmpresasMatriz.
        Me.GeraRelatorioEmpresas(clsEmpresas, Manual)
        Me.GeraRelatorioClientes(clsCliente, Manual)
        Me.GeraRelatorioProdutos(clsProduto, Manual)
        Me.GeraRelatorioVendas(clsVenda, Manual)
        Me.GeraRelatorioEstoques(clsEstoque, Manual)
        Me.GeraRelatorioCompras(clsCompra, Manual)


        clsEmpresas.Gerar()
        clsCliente.Gerar()
        clsProduto.Gerar()
        clsVenda.Gerar()
        clsEstoque.Gerar()
        clsCompra.Gerar()


        ' Only automatic runs record that the day's generation happened and reset SeqArquivo to 1.
        ' This stamp is what the tick handler compares against to skip the rest of the day.
        If Not Manual Then
            ' The value is written as dd/MM/yyyy HH:mm:ss text with the time included. Keeping the
            ' time is why today at midnight is not later than today's own stamp in the tick check.
            modi.Configuracao.DataUltimaGeracao = Format(Now(), "dd/MM/yyyy HH:mm:ss")
            modi.Configuracao.SeqArquivo = 1
            modi.SalvaConfiguracao(modi.Configuracao)
            modi = New MOD_Modulo
        End If

        ' The empty string contains no "Erro", so both callers treat every return from this method
        ' as success. Failures surface only as exceptions.
        Return ""
    End Function

    ''' <summary>
    ''' Fills the purchases export with one H header and one V record per purchase or return note
    ''' found by SQLCompras, in the query's date-then-number order.
    ''' </summary>
    Private Sub GeraRelatorioCompras(ByRef clsCompras As clsRalsarexAcceraCompras, GeraManual As Boolean)
        Dim pArr1() As String

        pArr1 = modi.Configuracao.CodEmpresasMatriz.Split(",")


        ' CodEmpresasMatriz is split on commas, and only its first code is used; "3,5" looks up
        ' company 3. Rows(0) requires that company to exist, otherwise indexing the empty result
        ' throws.
        Dim cnpjDistribuidor As String = ConsultaSQLERP("Select CNPJ From TAB_Empresas Where Cod = " & pArr1(0)).Rows(0)("CNPJ")
        Dim dt As DataTable

        dt = ConsultaSQLERP(SQLCompras(GeraManual))

        Dim DataInicial As Date
        Dim DataFinal As Date

        ' The header period matches the SQLCompras filter: the 30 days ending on DataMovimento for
        ' automatic runs, or the typed dates converted from text to Date for manual runs.
        If GeraManual = False Then
            DataInicial = Format(DataMovimento.AddDays(-29), "dd/MM/yyyy")
            DataFinal = Format(DataMovimento, "dd/MM/yyyy")
        Else
            DataInicial = txtDataInicial.Text
            DataFinal = txtDataFinal.Text
        End If

        Dim cabeçalho As New clsRalsarexAcceraCompras.cCabecalho
        ' Diretorio is joined to the file name with no separator, so it must already end with one.
        ' The name is ACC_NFS_ followed by the run date as yyyyMMdd and .TXT.
        cabeçalho.Arquivo = modi.Configuracao.Diretorio & "ACC_NFS_" & Format(DataCorrente, "yyyyMMdd") & ".TXT"
        cabeçalho.TipoRegistro = "H"
        cabeçalho.CNPJDistribuidor = cnpjDistribuidor
        cabeçalho.DataInicial = Format(DataInicial, "yyyyMMdd")
        cabeçalho.DataFinal = Format(DataFinal, "yyyyMMdd")

        clsCompras.Cabecalho.ADD(cabeçalho)

        If Not dt Is Nothing Then
            If dt.Rows.Count > 0 Then
                For Each linha In dt.Rows
                    Dim Acao As String = ""
                    ' Purchase notes get action "E". A return flag sets "R" and overrides "E" when
                    ' both are set. A row with neither flag keeps an empty action.
                    If linha("CompraMercadorias") = True Then Acao = "E"
                    If linha("DevolucaoNotaOrigem") = True Or linha("DevolucaoRemessaEntregaFutura") = True Then Acao = "R"

                    Dim quantidade As Decimal = linha("Quantidade")
                    Dim valor As Decimal = linha("Valor")

                    ' Quantities are sent as integers with three implied decimals and values with
                    ' two, rounded by the "0" format; quantity 2.5 becomes "2500" and value 12.34
                    ' becomes "1234". Purchase quantities are not converted by packaging, unlike
                    ' sales and stock.
                    Dim qtdFormatada As String = Format((quantidade * 1000), "0")
                    Dim valorFormatado As String = Format((valor * 100), "0")

                    Dim Compra As New clsRalsarexAcceraCompras.cCompras
                    Compra.TipoRegistro = "V"
                    Compra.CNPJFornecedor = linha("CNPJFornecedor")
                    Compra.NumeroNota = linha("NumeroNota")
                    Compra.Acao = Acao
                    Compra.Valor = valorFormatado
                    Compra.Quantidade = qtdFormatada
                    Compra.DataAcao = Format(linha("DataEmissao"), "yyyyMMdd")
                    ' Both the action date and the entry date come from the note's DataEmissao.
                    Compra.DataEntrada = Format(linha("DataEmissao"), "yyyyMMdd")

                    clsCompras.Compras.ADD(Compra)

                Next
            End If
        End If

    End Sub

    ''' <summary>
    ''' Builds the purchases query. Automatic runs use the 30 days ending on DataMovimento; manual
    ''' runs use the text-box dates with single quotes doubled. Either way the dates are inserted as
    ''' dd/MM/yyyy literals, which convert style 103 parses day-first.
    ''' </summary>
    Private Function SQLCompras(GeraManual As Boolean) As String
        Dim DataInicial As String
        Dim DataFinal As String
        Dim CodEmpresas As String
        Dim CodFornecedores As String
        Dim sqlRetorno As String

        If GeraManual = False Then
            DataInicial = Format(DataMovimento.AddDays(-29), "dd/MM/yyyy")
            DataFinal = Format(DataMovimento, "dd/MM/yyyy")
        Else
            DataInicial = Replace(txtDataInicial.Text, "'", "''")
            DataFinal = Replace(txtDataFinal.Text, "'", "''")
        End If

        ' Both settings are pasted unquoted inside IN (...), so each must be a non-empty
        ' comma-separated list of numeric codes for the statement to parse.
        CodEmpresas = modi.Configuracao.CodEmpresas
        CodFornecedores = modi.Configuracao.CodFornecedores

        sqlRetorno = "select nt.CodClientes,"
        sqlRetorno &= " nt.NumeroNota,"
        sqlRetorno &= " nt.DataEmissao,"
        sqlRetorno &= " isnull(cli.cnpj ,0) as CNPJfornecedor,"
        ' The correlated subqueries total QuantidadeLiquida and ValorTotal over each note's items,
        ' so the result has one row per note. The supplier's CNPJ falls back to 0 when it is null.
        sqlRetorno &= "(select sum(QuantidadeLiquida) as qtd from TAB_NotasItens where CodNotas = nt.Cod) as Quantidade,"
        sqlRetorno &= "(select sum(ValorTotal) as valor from TAB_NotasItens where CodNotas = nt.Cod) as Valor,"
        sqlRetorno &= " CompraMercadorias,"
        sqlRetorno &= " DevolucaoNotaOrigem,"
        sqlRetorno &= " DevolucaoRemessaEntregaFutura "
        sqlRetorno &= " From TAB_Notas nt  "
        sqlRetorno &= " inner join TAB_NaturezaOperacao nat on nat.Cod = nt.CodNaturezaOperacao "
        sqlRetorno &= " inner join TAB_Clientes cli on cli.Cod = nt.CodClientes "
        sqlRetorno &= " Where nt.CodEmpresas in (" & CodEmpresas & ")"
        sqlRetorno &= " And nt.CodClientes in (" & CodFornecedores & ")"
        ' Only notes with Situacao 'N' that update the tax books are taken. Tipo 0 rows must be
        ' purchases and Tipo 1 rows must be returns; these are the same flags the builder maps to
        ' "E" and "R".
        sqlRetorno &= " And nt.Situacao = 'N' "
        sqlRetorno &= " And nat.AtualizaLivrosFiscais = 1"
        sqlRetorno &= " And ( "
        sqlRetorno &= " (nat.Tipo = 0 And nat.CompraMercadorias = 1) "
        sqlRetorno &= " OR (nat.Tipo = 1 And nat.DevolucaoNotaOrigem = 1) "
        sqlRetorno &= " OR (nat.Tipo = 1 And nat.DevolucaoRemessaEntregaFutura = 1) "
        sqlRetorno &= " ) "
        ' Both bounds are inclusive. With no time in the literal, each bound is midnight of its
        ' day.
        sqlRetorno &= " And nt.dataemissao >= convert(datetime,'" & DataInicial & "',103)"
        sqlRetorno &= " And nt.dataemissao <= convert(datetime,'" & DataFinal & "',103)"
        sqlRetorno &= " Order By nt.DataEmissao,nt.NumeroNota"

        Return sqlRetorno
    End Function

    ''' <summary>
    ''' Fills the stock export with one header and, for each configured company and each product
    ''' row, an "H" record for stock on hand plus a "C" record when there is a positive balance of
    ''' open orders or future-delivery sales.
    ''' </summary>
    Private Sub GeraRelatorioEstoques(ByRef clsEstoques As clsRalsarexAcceraEstoques, GeraManual As Boolean)

        Dim pArr1() As String
        Dim pArr2() As String

        pArr1 = modi.Configuracao.CodEmpresasMatriz.Split(",")
        pArr2 = modi.Configuracao.CodEmpresas.Split(",")

        Dim cnpjDistribuidor As String = ConsultaSQLERP("Select CNPJ From TAB_Empresas Where Cod = " & pArr1(0)).Rows(0)("CNPJ")

        Dim dataProcessamento As String

        ' Stock is reported as of a single day: yesterday for automatic runs, or the typed final
        ' date for manual runs. The header's initial and final dates are therefore equal.
        If GeraManual = False Then
            dataProcessamento = Format(DataMovimento, "dd/MM/yyyy")
        Else
            dataProcessamento = txtDataFinal.Text
        End If

        Dim cabeçalho As New clsRalsarexAcceraEstoques.cCabecalho
        cabeçalho.Arquivo = modi.Configuracao.Diretorio & "ACC_POSESTQ_" & Format(DataCorrente, "yyyyMMdd") & ".TXT"
        cabeçalho.TipoRegistro = "H"
        cabeçalho.CNPJDistribuidor = cnpjDistribuidor
        cabeçalho.DataInicial = Format(CDate(dataProcessamento), "yyyyMMdd")
        cabeçalho.DataFinal = Format(CDate(dataProcessamento), "yyyyMMdd")

        clsEstoques.Cabecalho.ADD(cabeçalho)

        ' One query runs per code in CodEmpresas, and p ranges from 0 to the last array index.
        ' Each code is passed to an Integer parameter, so a non-numeric entry throws.
        Dim qtd As Integer = pArr2.Length - 1

        For p = 0 To qtd
            Dim dt As DataTable
            Dim dr As DataRow

            dt = ConsultaSQLERP(SQLEstoquesProdutosRalsarex(pArr2(p).ToString, dataProcessamento))
            For Each dr In dt.Rows
                Dim quantidade As Decimal
                quantidade = dr("EstoqueAtual")

                Dim qtdFormatada As String

                qtdFormatada = Format((quantidade * 1000), "0")

                Dim Estoque As New clsRalsarexAcceraEstoques.cEstoques
                Estoque.TipoRegistro = "V"
                Estoque.CNPJEmpresa = dr("CNPJEmpresa")
                Estoque.CNPJFornecedor = dr("CNPJFornecedor")
                Estoque.CodigoBarra = dr("CodigoBarra")

                ' When the barcode reads as blank, the internal product code is sent in its place.
                ' The same fallback is used for the "C" record below.
                If modiDB.RetornaBranco(Estoque.CodigoBarra) = "" Then
                    Estoque.CodigoBarra = dr("CodProdutos")
                Else
                End If

                Estoque.DataEstoque = Format(CDate(dataProcessamento), "yyyyMMdd")

                ' Quantities are converted to packages when the product has a package size and
                ' conversion is not disabled: quantity × ConversorUnidadeVolumeEmbalagem ÷
                ' QuantidadeEmbalagem. For example, 24 units with converter 1 and package size 12
                ' give 2, sent as "2000". The SQL turns a null or zero converter into 1, so the
                ' product never becomes 0.
                If dr("QuantidadeEmbalagem") > 0 And dr("NaoConverterQuantidadeEmbalagem") = 0 Then
                    quantidade = (quantidade * dr("ConversorUnidadeVolumeEmbalagem")) / dr("QuantidadeEmbalagem")
                    qtdFormatada = Format((quantidade * 1000), "0")
                Else
                End If

                ' The formatted text is compared numerically. A negative balance such as -1.5
                ' (formatted "-1500") is reported as 0.
                If qtdFormatada > 0 Then
                    Estoque.QuantidadeEstoque = qtdFormatada
                Else
                    Estoque.QuantidadeEstoque = 0
                End If

                Estoque.Lote = ""
                Estoque.DataValidadeLote = ""
                Estoque.TipoEstoque = "H"

                clsEstoques.Estoques.ADD(Estoque)
                ' The committed quantity is the sum of SaldoPedidosVenda and
                ' SaldoVendaEntregaFutura, converted to packages by the same rule as stock on hand
                ' and clamped at 0.
                If dr("SaldoVendaEntregaFutura") > 0 Or dr("SaldoPedidosVenda") > 0 Then

                    quantidade = (dr("SaldoPedidosVenda") + dr("SaldoVendaEntregaFutura"))
                    qtdFormatada = Format(quantidade * 1000, "0")

                    If dr("QuantidadeEmbalagem") > 0 And dr("NaoConverterQuantidadeEmbalagem") = 0 Then
                        quantidade = (quantidade * dr("ConversorUnidadeVolumeEmbalagem")) / dr("QuantidadeEmbalagem")
                        qtdFormatada = Format(quantidade * 1000, "0")
                    Else

                    End If

                    If qtdFormatada < 0 Then
                        qtdFormatada = 0
                    End If

                    ' A new object is needed here because the "H" record was already added to the
                    ' list. Reusing it would overwrite that record instead of adding a second one.
                    Estoque = New clsRalsarexAcceraEstoques.cEstoques
                    Estoque.TipoRegistro = "V"
                    Estoque.CNPJEmpresa = dr("CNPJEmpresa")
                    Estoque.CNPJFornecedor = dr("CNPJFornecedor")
                    Estoque.CodigoBarra = dr("CodigoBarra")

                    If modiDB.RetornaBranco(Estoque.CodigoBarra) = "" Then
                        Estoque.CodigoBarra = dr("CodProdutos")
                    Else
                    End If

                    Estoque.DataEstoque = Format(CDate(dataProcessamento), "yyyyMMdd")
                    Estoque.QuantidadeEstoque = qtdFormatada
                    Estoque.Lote = ""
                    Estoque.DataValidadeLote = ""
                    Estoque.TipoEstoque = "C"

                    clsEstoques.Estoques.ADD(Estoque)

                End If
            Next
        Next

    End Sub

    ''' <summary>
    ''' Fills the sales export with one header and one record per document and product from
    ''' SQLVendas. A cancelled note also produces a second record with type "C".
    ''' </summary>
    Private Sub GeraRelatorioVendas(ByRef clsVendas As clsRalsarexAcceraVendas, GeraManual As Boolean)
        Dim pArr1() As String
        Dim CodEmpresas As String
        Dim CodFornecedores As String

        pArr1 = modi.Configuracao.CodEmpresasMatriz.Split(",")

        CodEmpresas = modi.Configuracao.CodEmpresas
        CodFornecedores = modi.Configuracao.CodFornecedores

        Dim cnpjDistribuidor As String = ConsultaSQLERP("Select CNPJ From TAB_Empresas Where Cod = " & pArr1(0)).Rows(0)("CNPJ")
        Dim dt As DataTable

        dt = ConsultaSQLERP(SQLVendas(GeraManual))

        Dim DataInicial As Date
        Dim DataFinal As Date

        If dt.Rows.Count > 0 Then
            DataInicial = dt.Rows(0)("DataEmissao")
            DataFinal = dt.Rows(dt.Rows.Count - 1)("DataEmissao")
        End If

        ' The header always shows the requested window (the automatic 30 days or the typed dates),
        ' regardless of the dates on the rows.
        If Not GeraManual Then
            DataInicial = Format(DataMovimento.AddDays(-29), "dd/MM/yyyy")
            DataFinal = Format(DataMovimento, "dd/MM/yyyy")
        Else
            DataInicial = txtDataInicial.Text
            DataFinal = txtDataFinal.Text
        End If

        Dim ArquivoCopia As String = ""

        Dim cabeçalho As New clsRalsarexAcceraVendas.cCabecalho
        cabeçalho.Arquivo = modi.Configuracao.Diretorio & "ACC_SELLOUT_" & Format(DataCorrente, "yyyyMMdd") & ".TXT"

        ' Only automatic runs set a copy path: a COPIA folder under Diretorio is created if
        ' missing, and the copy gets the same file name. Manual runs leave ArquivoCopia empty. The
        ' main path joins Diretorio with no separator, while the copy path adds one.
        If Not GeraManual Then
            ArquivoCopia = modi.Configuracao.Diretorio + "\" & "COPIA" & "\"
            If (Not System.IO.Directory.Exists(ArquivoCopia)) Then
                System.IO.Directory.CreateDirectory(ArquivoCopia)
            End If
            ArquivoCopia = ArquivoCopia & "ACC_SELLOUT_" & Format(DataCorrente, "yyyyMMdd") & ".TXT"
        End If

        cabeçalho.ArquivoCopia = ArquivoCopia
        cabeçalho.TipoRegistro = "H"
        cabeçalho.CNPJDistribuidor = cnpjDistribuidor
        cabeçalho.DataInicial = Format(DataInicial, "yyyyMMdd")
        cabeçalho.DataFinal = Format(DataFinal, "yyyyMMdd")

        clsVendas.Cabecalho.ADD(cabeçalho)

        If Not dt Is Nothing Then
            If dt.Rows.Count > 0 Then

                For Each linha In dt.Rows

                    Dim Venda As New clsRalsarexAcceraVendas.cVendas

                    ' The tests run in order and each match overwrites the previous type, so the
                    ' last matching flag wins. For example, an operation flagged both Bonificacao
                    ' and Transferencia ends as "T". Order rows (Origem "PD") become "P". A
                    ' future-delivery remittance whose Tipo is false (an entry operation in the
                    ' SQL filter) ends as "DV".
                    Dim tipoTransacao As String = ""
                    If modiDB.RetornaBoolean(linha("VendaMercadorias")) Then tipoTransacao = "V"
                    If modiDB.RetornaBoolean(linha("VendaEntregaFutura")) Then tipoTransacao = "VF"
                    If modiDB.RetornaBoolean(linha("RemessaEntregaFutura")) Then tipoTransacao = "SR"
                    If modiDB.RetornaBoolean(linha("Bonificacao")) Then tipoTransacao = "B"
                    If modiDB.RetornaBoolean(linha("DevolucaoNotaOrigem")) Or modiDB.RetornaBoolean(linha("DevolucaoRemessaEntregaFutura")) Or modiDB.RetornaBoolean(linha("DevolucaoCompraVendaEntregaFutura")) Then tipoTransacao = "DV"
                    If modiDB.RetornaBoolean(linha("Transferencia")) Then tipoTransacao = "T"
                    If modiDB.RetornaBranco(linha("Origem")) = "PD" Then tipoTransacao = "P"
                    If modiDB.RetornaBoolean(linha("RemessaEntregaFutura")) And Not modiDB.RetornaBoolean(linha("Tipo")) Then tipoTransacao = "DV"

                    ' Dots and commas are removed from CFOP, so "5.102" becomes "5102". Order rows
                    ' carry an empty CFOP.
                    Dim CFOP As String = Replace(linha("CFOP"), ".", "")
                    CFOP = Replace(CFOP, ",", "")
                    Dim quantidade As Decimal = linha("QuantidadeLiquida")
                    Dim valor As Decimal = linha("valorLiquido")

                    ' Only the quantity is converted to packages, by the same rule as stock. The
                    ' net value stays as summed by the query and is then scaled by 100.
                    If linha("QuantidadeEmbalagem") > 0 And linha("NaoConverterQuantidadeEmbalagem") = 0 Then
                        quantidade = (quantidade * linha("ConversorUnidadeVolumeEmbalagem")) / linha("QuantidadeEmbalagem")
                    End If

                    Dim qtdFormatada As String = Format((quantidade * 1000), "0")
                    Dim valorFormatado As String = Format((valor * 100), "0")


                    Venda.TipoRegistro = "V"
                    Venda.CNPJEmpresa = linha("CNPJEmpresa")
                    Venda.CNPJFornecedor = linha("CNPJFornecedor")
                    Venda.CodigoBarra = linha("CodigoBarra")
                    If modiDB.RetornaBranco(Venda.CodigoBarra) = "" Then
                        Venda.CodigoBarra = linha("CodProdutos")
                    Else
                    End If
                    Venda.Lote = ""
                    Venda.ValidadeLote = ""
                    Venda.Quantidade = qtdFormatada
                    Venda.ValorLiquido = valorFormatado
                    Venda.Moeda = "BRL"
                    Venda.NumeroDocumento = linha("NumeroDocumento")
                    Venda.Data = Format(linha("DataEmissao"), "yyyyMMdd")
                    Venda.TipoTransacao = tipoTransacao
                    Venda.CFOP = CFOP
                    Venda.TipoPessoa = linha("TipoPessoa")
                    Venda.DocumentoPessoa = linha("DocumentoPessoa")
                    ' Client names are cut to 60 characters. CEP keeps only digits and at most 8
                    ' of them.
                    Venda.Cliente = Mid(linha("NomeCliente"), 1, 60)
                    Venda.CEP = Mid(modi.SomenteNumeros(linha("CEP")), 1, 8)
                    Venda.Classificacao = ""
                    Venda.Vendedor = linha("CodVendedor") & "-" & linha("NomeVendedor")
                    Venda.NomeCampoLivre = ""
                    Venda.CampoLivre = ""

                    clsVendas.Vendas.ADD(Venda)

                    ' Cancelled notes are not filtered out by SQLVendas. Each one yields the
                    ' normal record above plus a second record with type "C" and the same quantity
                    ' and value. Order rows always have Situacao 'N', so they never reach this
                    ' branch.
                    If linha("Situacao") = "C" Then
                        tipoTransacao = "C"

                        ' A new instance is required because the first record is already in the
                        ' list; reusing it would change that record instead of adding another.
                        Venda = New clsRalsarexAcceraVendas.cVendas
                        Venda.TipoRegistro = "V"
                        Venda.CNPJEmpresa = linha("CNPJEmpresa")
                        Venda.CNPJFornecedor = linha("CNPJFornecedor")
                        Venda.CodigoBarra = linha("CodigoBarra")

                        If modiDB.RetornaBranco(Venda.CodigoBarra) = "" Then
                            Venda.CodigoBarra = linha("CodProdutos")
                        Else
                        End If

                        Venda.Lote = ""
                        Venda.ValidadeLote = ""
                        Venda.Quantidade = qtdFormatada
                        Venda.ValorLiquido = valorFormatado
                        Venda.Moeda = "BRL"
                        Venda.NumeroDocumento = linha("NumeroDocumento")
                        Venda.Data = Format(linha("DataEmissao"), "yyyyMMdd")
                        Venda.TipoTransacao = tipoTransacao
                        Venda.CFOP = CFOP
                        Venda.TipoPessoa = linha("TipoPessoa")
                        Venda.DocumentoPessoa = linha("DocumentoPessoa")
                        Venda.Cliente = Mid(linha("NomeCliente"), 1, 60)
                        Venda.CEP = Mid(modi.SomenteNumeros(linha("CEP")), 1, 8)
                        Venda.Classificacao = ""
                        Venda.Vendedor = linha("CodVendedor") & "-" & linha("NomeVendedor")
                        Venda.NomeCampoLivre = ""
                        Venda.CampoLivre = ""

                        clsVendas.Vendas.ADD(Venda)
                    End If

                Next
            End If
        End If

    End Sub

    ''' <summary>
    ''' Builds the stock query for one company code. It covers every active product linked to a
    ''' configured supplier and adds the stock, open-order and future-delivery balances as columns.
    ''' DISTINCT collapses the repeated rows that the LEFT JOIN on TAB_kardex produces, since no
    ''' kardex column is selected.
    ''' </summary>
    Private Function SQLEstoquesProdutosRalsarex(CodEmpresas As Integer, DataMovimentoInventario As String) As String
        Dim CodFornecedores As String
        Dim sqlRetorno As String

        CodFornecedores = modi.Configuracao.CodFornecedores

        sqlRetorno = "Select Distinct "
        sqlRetorno &= " prod.Cod as CodProdutos,"
        sqlRetorno &= " isnull(prod.NaoConverterQuantidadeEmbalagem,0) as NaoConverterQuantidadeEmbalagem,"
        sqlRetorno &= " isnull(QuantidadeProdutosEmbalagem,0) as QuantidadeEmbalagem,"
        ' nullif turns a stored zero into null, and the outer isnull turns null into 1. The
        ' converter is therefore never 0, and the division in the builders only needs
        ' QuantidadeEmbalagem > 0.
        sqlRetorno &= " isnull(nullif(isnull(prod.ConversorUnidadeVolumeEmbalagem,0),0),1) as ConversorUnidadeVolumeEmbalagem, "
        sqlRetorno &= " isnull((select top 1 CodigoBarra From TAB_ProdutosCodigoBarra Where CodProdutos = prod.Cod),0) as CodigoBarra,"
        sqlRetorno &= " (Select top 1 cli2.cnpj "
        sqlRetorno &= "   From TAB_Clientes cli2 "
        sqlRetorno &= "   Inner Join TAB_ProdutosFornecedores prdF on prdF.CodProdutos = prod.Cod "
        ' When a product has several configured suppliers, top 1 with no ORDER BY leaves the
        ' choice to the database. The same pattern picks CNPJFornecedor in the sales and products
        ' queries.
        sqlRetorno &= "   where cli2.cod = prdf.CodClientes And prdf.CodClientes in (" & CodFornecedores & ")) as CNPJFornecedor, "
        sqlRetorno &= " (select CNPJ from TAB_Empresas where Cod = " & CodEmpresas & ") as CNPJEmpresa,"
        ' The expressions returned by modi are placed in the select list with an alias, so each
        ' must be a scalar expression correlated to prod.Cod.
        sqlRetorno += modi.RetornaSQLKardex(CodEmpresas, DataMovimentoInventario, "") & " as EstoqueAtual,"
        sqlRetorno &= modi.SQLPedidosVenda(CodEmpresas, "prod.cod", 0, "", "") & " as SaldoPedidosVenda,"
        sqlRetorno &= modi.SQLVendaEntregaFutura(CodEmpresas, "prod.cod", "") & " as SaldoVendaEntregaFutura"
        sqlRetorno &= " From TAB_Produtos prod "
        sqlRetorno &= " Left Join TAB_kardex k on k.CodProdutos = prod.Cod "
        sqlRetorno &= " where exists (Select 1 From TAB_ProdutosFornecedores prdF where prdf.CodProdutos = prod.Cod And prdf.CodClientes in (" & CodFornecedores & ")) "
        sqlRetorno &= " And isnull(prod.Ativo,0) = 1 "

        Return sqlRetorno

    End Function

    ''' <summary>
    ''' Builds the sales query as a derived table TAB: one row per invoice and product, plus, unless
    ''' NaoEnviarPedidos is set, one row per sales order and product. Both parts are ordered
    ''' together by date and document number. The two SELECTs must list the same columns in the same
    ''' order for the UNION to work.
    ''' </summary>
    Private Function SQLVendas(GeraManual As Boolean) As String
        Dim DataInicial As String
        Dim DataFinal As String
        Dim CodEmpresas As String
        Dim CodFornecedores As String
        Dim sqlRetorno As String

        If GeraManual = False Then
            DataInicial = Format(DataMovimento.AddDays(-29), "dd/MM/yyyy")
            DataFinal = Format(DataMovimento, "dd/MM/yyyy")
        Else
            DataInicial = Replace(txtDataInicial.Text, "'", "''")
            DataFinal = Replace(txtDataFinal.Text, "'", "''")
        End If

        CodEmpresas = modi.Configuracao.CodEmpresas
        CodFornecedores = modi.Configuracao.CodFornecedores

        'ENVIO PRODUTO + NFe (SE NÃO SOLICITADO NÃO ENVIAR PEDIDOS)

        sqlRetorno = "Select Cod,"
        sqlRetorno &= " NumeroDocumento,"
        sqlRetorno &= " CodClientes,"
        sqlRetorno &= " NomeCliente,"
        sqlRetorno &= " DataEmissao,"
        sqlRetorno &= " Situacao,"
        sqlRetorno &= " VendaMercadorias,"
        sqlRetorno &= " VendaEntregaFutura,"
        sqlRetorno &= " Bonificacao,"
        sqlRetorno &= " DevolucaoNotaOrigem,"
        sqlRetorno &= " DevolucaoRemessaEntregaFutura,"
        sqlRetorno &= " DevolucaoCompraVendaEntregaFutura, "
        sqlRetorno &= " RemessaEntregaFutura,"
        sqlRetorno &= " Transferencia, "
        sqlRetorno &= " CFOP,"
        sqlRetorno &= " CodProdutos,"
        sqlRetorno &= " CNPJEmpresa,"
        sqlRetorno &= " CNPJFornecedor,"
        sqlRetorno &= " CodigoBarra,"
        sqlRetorno &= " QuantidadeEmbalagem,"
        sqlRetorno &= " DocumentoPessoa,"
        sqlRetorno &= " TipoPessoa,"
        sqlRetorno &= " CEP,"
        sqlRetorno &= " CodVendedor,"
        sqlRetorno &= " NomeVendedor,"
        sqlRetorno &= " QuantidadeLiquida,"
        sqlRetorno &= " ValorLiquido,"
        sqlRetorno &= " Origem,"
        sqlRetorno &= " Tipo,"
        sqlRetorno &= " NaoConverterQuantidadeEmbalagem, "
        sqlRetorno &= " ConversorUnidadeVolumeEmbalagem "
        sqlRetorno &= " From ("
        sqlRetorno &= " Select nt.Cod,"
        sqlRetorno &= " nt.NumeroNota as NumeroDocumento,"
        sqlRetorno &= " nt.CodClientes,"
        sqlRetorno &= " cli.Descricao as NomeCliente,"
        sqlRetorno &= " nt.DataEmissao,"
        sqlRetorno &= " nt.Situacao,"
        sqlRetorno &= " nat.VendaMercadorias,"
        sqlRetorno &= " nat.VendaEntregaFutura,"
        sqlRetorno &= " nat.Bonificacao,"
        sqlRetorno &= " nat.DevolucaoNotaOrigem,"
        sqlRetorno &= " nat.DevolucaoRemessaEntregaFutura,"
        sqlRetorno &= " nat.DevolucaoCompraVendaEntregaFutura, "
        sqlRetorno &= " nat.RemessaEntregaFutura,"
        sqlRetorno &= " nat.Transferencia, "
        sqlRetorno &= " it.CFOP,"
        sqlRetorno &= " it.CodProdutos,"
        sqlRetorno &= " emp.CNPJ as CNPJEmpresa,"
        sqlRetorno &= " (Select top 1 cli2.cnpj "
        sqlRetorno &= "   From TAB_Clientes cli2 "
        sqlRetorno &= "   Inner Join TAB_ProdutosFornecedores prdF on prdF.CodProdutos = it.CodProdutos "
        sqlRetorno &= "   where cli2.cod = prdf.CodClientes And prdf.CodClientes in (" & CodFornecedores & ")) as CNPJFornecedor, "
        sqlRetorno &= " isnull((select top 1 CodigoBarra From TAB_ProdutosCodigoBarra Where CodProdutos = it.CodProdutos),0) as CodigoBarra,"
        sqlRetorno &= " isnull(prod.QuantidadeProdutosEmbalagem,0) as QuantidadeEmbalagem,"
        sqlRetorno &= " isnull(nullif(isnull(prod.ConversorUnidadeVolumeEmbalagem,0),0),1) as ConversorUnidadeVolumeEmbalagem, "
        ' TipoPessoa 0 sends the CPF with type 1; any other value sends the CNPJ with type 2.
        sqlRetorno &= " DocumentoPessoa = case when cli.TipoPessoa = 0 Then cli.CPF Else cli.CNPJ END,"
        sqlRetorno &= " TipoPessoa = case when cli.TipoPessoa = 0 then 1 Else 2 END,"
        sqlRetorno &= " cli.CEP,"
        sqlRetorno &= " isnull(nt.CodVendedor,0) as CodVendedor,"
        sqlRetorno &= " isnull((select Descricao from TAB_Funcionarios where Cod = nt.Codvendedor),'') as NomeVendedor,"
        ' Quantities and values are summed per note and product. The value is net of item
        ' discounts, with a missing discount counted as 0.
        sqlRetorno &= " sum(it.QuantidadeLiquida) as QuantidadeLiquida,"
        sqlRetorno &= " sum(it.ValorTotal - isnull(it.ValorDesconto,0)) as ValorLiquido,"
        sqlRetorno &= " Origem = 'NF', "
        sqlRetorno &= " nat.Tipo,"
        sqlRetorno &= " isnull(prod.NaoConverterQuantidadeEmbalagem,0) as NaoConverterQuantidadeEmbalagem "
        sqlRetorno &= " From TAB_Notas nt "
        sqlRetorno &= " inner join TAB_NotasItens it on nt.Cod = it.CodNotas "
        sqlRetorno &= " Inner Join TAB_Produtos prod on prod.cod = it.CodProdutos "
        sqlRetorno &= " inner join TAB_NaturezaOperacao nat on nat.Cod = nt.CodNaturezaOperacao "
        sqlRetorno &= " inner join TAB_Empresas emp on emp.Cod = nt.CodEmpresas "
        sqlRetorno &= " inner join TAB_Clientes cli on cli.Cod = nt.Codclientes "
        ' Sales filter: the configured companies, products linked to a configured supplier, an
        ' inclusive date window and operations that update the tax books. Tipo 1 operations are
        ' sales, bonus, remittance or transfer. Tipo 0 operations are the return and remittance
        ' flags that the builder maps to "DV".
        sqlRetorno &= " Where nt.CodEmpresas in (" & CodEmpresas & ")"
        sqlRetorno &= " And exists (Select 1 From TAB_ProdutosFornecedores prdF where prdf.CodProdutos = it.CodProdutos and prdf.CodClientes in (" & CodFornecedores & ")) "
        sqlRetorno &= " And nt.DataEmissao >= convert(datetime,'" & DataInicial & "',103)"
        sqlRetorno &= " And nt.DataEmissao <= convert(datetime,'" & DataFinal & "',103)"
        sqlRetorno &= " And nat.AtualizaLivrosFiscais = 1 "
        sqlRetorno &= " And ( "
        sqlRetorno &= " (nat.Tipo = 1 And (nat.VendaMercadorias=1 Or nat.VendaEntregaFutura=1 Or nat.Bonificacao=1 Or nat.RemessaEntregaFutura=1 Or nat.Transferencia=1) )"
        sqlRetorno &= " Or (nat.Tipo = 0 And nat.DevolucaoNotaOrigem = 1) "
        sqlRetorno &= " Or (nat.Tipo = 0 And nat.DevolucaoRemessaEntregaFutura = 1) "
        sqlRetorno &= " Or (nat.Tipo = 0 And nat.DevolucaoCompraVendaEntregaFutura = 1) "
        sqlRetorno &= " Or (nat.Tipo = 0 And nat.RemessaEntregaFutura = 1) "
        sqlRetorno &= " ) "
        sqlRetorno &= " Group by nt.Cod,"
        sqlRetorno &= " nt.NumeroNota,"
        sqlRetorno &= " nt.CodClientes,"
        sqlRetorno &= " cli.Descricao,"
        sqlRetorno &= " nt.DataEmissao,"
        sqlRetorno &= " nt.CodVendedor,"
        sqlRetorno &= " nt.Situacao,"
        sqlRetorno &= " emp.CNPJ,"
        sqlRetorno &= " nat.VendaMercadorias,"
        sqlRetorno &= " nat.VendaEntregaFutura,"
        sqlRetorno &= " nat.Bonificacao,"
        sqlRetorno &= " nat.DevolucaoNotaOrigem,"
        sqlRetorno &= " nat.DevolucaoRemessaEntregaFutura,"
        sqlRetorno &= " nat.DevolucaoCompraVendaEntregaFutura,"
        sqlRetorno &= " nat.RemessaEntregaFutura,"
        sqlRetorno &= " nat.Transferencia, "
        sqlRetorno &= " cli.TipoPessoa,"
        sqlRetorno &= " cli.CPF,"
        sqlRetorno &= " cli.CNPJ,"
        sqlRetorno &= " cli.CEP,"
        sqlRetorno &= " nat.tipo, "
        sqlRetorno &= " it.CFOP,"
        sqlRetorno &= " it.CodProdutos,"
        sqlRetorno &= " prod.QuantidadeProdutosEmbalagem,"
        sqlRetorno &= " prod.NaoConverterQuantidadeEmbalagem,"
        sqlRetorno &= " prod.ConversorUnidadeVolumeEmbalagem "


        ' Order rows set every operation flag to 0 and Situacao to 'N', use the total value with
        ' no discount, and take Origem 'PD', which is what makes the builder label them "P". Only
        ' orders with Tipo 'V' are included. UNION rather than UNION ALL also drops exact
        ' duplicate rows.
        If Not modi.Configuracao.NaoEnviarPedidos Then
            'ENVIO PEDIDOS
            sqlRetorno &= " UNION "
            sqlRetorno &= " Select ped.Cod,"
            sqlRetorno &= " ped.Numero As NumeroDocumento,"
            sqlRetorno &= " ped.CodClientes,"
            sqlRetorno &= " cli.Descricao As NomeCliente,"
            sqlRetorno &= " ped.Data As DataEmissao,"
            sqlRetorno &= " Situacao ='N',"
            sqlRetorno &= " VendaMercadorias=0,"
            sqlRetorno &= " VendaEntregaFutura=0,"
            sqlRetorno &= " Bonificacao=0,"
            sqlRetorno &= " DevolucaoNotaOrigem=0,"
            sqlRetorno &= " DevolucaoRemessaEntregaFutura=0,"
            sqlRetorno &= " DevolucaoCompraVendaEntregaFutura=0,"
            sqlRetorno &= " RemessaEntregaFutura=0,"
            sqlRetorno &= " Transferencia=0,"
            sqlRetorno &= " CFOP='',"
            sqlRetorno &= " it.CodProdutos,"
            sqlRetorno &= " emp.CNPJ as CNPJEmpresa,"
            sqlRetorno &= " (Select top 1 cli2.cnpj "
            sqlRetorno &= "   From TAB_Clientes cli2 "
            sqlRetorno &= "   Inner Join TAB_ProdutosFornecedores prdF on prdF.CodProdutos = it.CodProdutos "
            sqlRetorno &= "   where cli2.cod = prdf.CodClientes and prdf.CodClientes in (" & CodFornecedores & ")) as CNPJFornecedor, "
            sqlRetorno &= " isnull((select top 1 CodigoBarra From TAB_ProdutosCodigoBarra Where CodProdutos = it.CodProdutos),0) as CodigoBarra,"
            sqlRetorno &= " isnull(prod.QuantidadeProdutosEmbalagem,0) as QuantidadeEmbalagem,"
            sqlRetorno &= " isnull(nullif(isnull(prod.ConversorUnidadeVolumeEmbalagem,0),0),1) as ConversorUnidadeVolumeEmbalagem, "
            sqlRetorno &= " DocumentoPessoa = case when cli.TipoPessoa = 0 then cli.CPF Else cli.CNPJ END,"
            sqlRetorno &= " TipoPessoa = case when cli.TipoPessoa = 0 then 1 Else 2 END,"
            sqlRetorno &= " cli.CEP,"
            sqlRetorno &= " isnull(ped.CodFuncionarios,0) as CodVendedor,"
            sqlRetorno &= " isnull((select Descricao from TAB_Funcionarios where Cod = ped.CodFuncionarios),'') as NomeVendedor,"
            sqlRetorno &= " Sum(it.Quantidade) as QuantidadeLiquida,"
            sqlRetorno &= " Sum(it.ValorTotal) as ValorLiquido,"
            sqlRetorno &= " 'PD' as Origem, "
            sqlRetorno &= " '1' as Tipo,"
            sqlRetorno &= " isnull(prod.NaoConverterQuantidadeEmbalagem,0) as NaoConverterQuantidadeEmbalagem "
            sqlRetorno &= " From TAB_Pedidos ped "
            sqlRetorno &= " Inner Join TAB_PedidosItens it on it.CodPedidos = ped.Cod "
            sqlRetorno &= " Inner Join TAB_Produtos prod on prod.cod = it.CodProdutos "
            sqlRetorno &= " Inner Join TAB_Empresas emp on emp.Cod = ped.CodEmpresas "
            sqlRetorno &= " Inner Join TAB_Clientes cli on cli.Cod = ped.Codclientes "
            sqlRetorno &= " Where ped.CodEmpresas in (" & CodEmpresas & ")"
            sqlRetorno &= " and exists (Select 1 From TAB_ProdutosFornecedores prdF where prdf.CodProdutos = it.CodProdutos and prdf.CodClientes in (" & CodFornecedores & ")) "
            sqlRetorno &= " And ped.Data >= convert(datetime,'" & DataInicial & "',103)"
            sqlRetorno &= " And ped.Data <= convert(datetime,'" & DataFinal & "',103)"
            sqlRetorno &= " And ped.Tipo = 'V' "
            sqlRetorno &= " Group by ped.Cod,"
            sqlRetorno &= " ped.Numero,"
            sqlRetorno &= " ped.CodClientes,"
            sqlRetorno &= " cli.Descricao,"
            sqlRetorno &= " ped.Data,"
            sqlRetorno &= " ped.CodFuncionarios,"
            sqlRetorno &= " emp.CNPJ,"
            sqlRetorno &= " cli.TipoPessoa,"
            sqlRetorno &= " cli.CPF,"
            sqlRetorno &= " cli.CNPJ,"
            sqlRetorno &= " cli.CEP,"
            sqlRetorno &= " Origem,"
            sqlRetorno &= " it.CodProdutos,"
            sqlRetorno &= " prod.QuantidadeProdutosEmbalagem,"
            sqlRetorno &= " prod.NaoConverterQuantidadeEmbalagem,"
            sqlRetorno &= " prod.ConversorUnidadeVolumeEmbalagem"
        End If
        sqlRetorno &= ") TAB "
        sqlRetorno &= " Order by DataEmissao,NumeroDocumento"

        Return sqlRetorno

    End Function

    ''' <summary>
    ''' Fills the companies export with one header dated on the run day and one record per active
    ''' company in CodEmpresas. A null Ativo counts as active in both the filter and the status
    ''' column.
    ''' </summary>
    Private Sub GeraRelatorioEmpresas(ByRef clsEmpresas As clsRalsarexAcceraEmpresas, GeraManual As Boolean)

        Dim pArr1() As String
        Dim arrEmpresas As String

        pArr1 = modi.Configuracao.CodEmpresasMatriz.Split(",")
        arrEmpresas = modi.Configuracao.CodEmpresas

        Dim cnpjDistribuidor As String = ConsultaSQLERP("Select CNPJ From TAB_Empresas Where Cod = " & pArr1(0)).Rows(0)("CNPJ")

        Dim cabeçalho As New clsRalsarexAcceraEmpresas.cCabecalho
        cabeçalho.Arquivo = modi.Configuracao.Diretorio & "ACC_CADSITE_" & Format(DataCorrente, "yyyyMMdd") & ".TXT"
        cabeçalho.TipoRegistro = "H"
        cabeçalho.CNPJDistribuidor = cnpjDistribuidor
        cabeçalho.DataArquivo = Format(DataCorrente, "yyyyMMdd")

        clsEmpresas.Cabecalho.ADD(cabeçalho)

        Dim sql As String
        sql = "Select emp.CNPJ,"
        sql &= " emp.RazaoSocial,"
        sql &= " emp.CEP,"
        sql &= " emp.Bairro,"
        sql &= " cid.Descricao as Cidade,"
        sql &= " cid.Estado,"
        sql &= " Case When isnull(Ativo,1) = 1 Then 'A' Else 'I' End As Ativo "
        sql &= " From TAB_Empresas Emp "
        sql &= " Inner Join TAB_Cidades cid On emp.CodCidades = cid.Cod "
        ' CodEmpresas is inserted unquoted into IN (...). A company with no matching TAB_Cidades
        ' row is dropped by the inner join.
        sql &= " Where emp.Cod in (" & arrEmpresas & ")"
        sql &= " And isnull(emp.Ativo,1) = 1"

        Dim dt As DataTable

        dt = ConsultaSQLERP(sql)

        If Not dt Is Nothing Then
            If dt.Rows.Count > 0 Then
                For Each linha In dt.Rows
                    Dim Empresa As New clsRalsarexAcceraEmpresas.cEmpresas
                    Empresa.TipoRegistro = "V"
                    Empresa.CNPJ = linha("CNPJ")
                    ' The company name is cut to 49 characters, and CEP is reduced to its digits.
                    Empresa.RazaoSocial = Mid(linha("RazaoSocial"), 1, 49)
                    Empresa.Estado = linha("Estado")
                    Empresa.Cidade = linha("Cidade")
                    Empresa.Bairro = linha("Bairro")
                    Empresa.CEP = modi.SomenteNumeros(linha("CEP"))
                    Empresa.Status = linha("Ativo")
                    clsEmpresas.Empresas.ADD(Empresa)
                Next
            End If
        End If

    End Sub

    ''' <summary>
    ''' Fills the products export with one header and one record per active product linked to a
    ''' configured supplier. Packaging fields are fixed to one unit per product, whatever is stored
    ''' in the database.
    ''' </summary>
    Private Sub GeraRelatorioProdutos(ByRef clsProdutos As clsRalsarexAcceraProdutos, GeraManual As Boolean)

        Dim pArr1() As String
        Dim arrFornecedores() As String

        pArr1 = modi.Configuracao.CodEmpresasMatriz.Split(",")
        arrFornecedores = modi.Configuracao.CodFornecedores.Split(",")
        Dim getFornecedor As Integer = Val(arrFornecedores(0).ToString)

        Dim cnpjDistribuidor As String = ConsultaSQLERP("Select CNPJ From TAB_Empresas Where Cod = " & pArr1(0)).Rows(0)("CNPJ")

        Dim cabeçalho As New clsRalsarexAcceraProdutos.cCabecalho
        cabeçalho.Arquivo = modi.Configuracao.Diretorio & "ACC_CADPROD_" & Format(DataCorrente, "yyyyMMdd") & ".TXT"
        cabeçalho.TipoRegistro = "H"
        cabeçalho.CNPJDistribuidor = cnpjDistribuidor
        cabeçalho.DataArquivo = Format(DataCorrente, "yyyyMMdd")

        clsProdutos.Cabecalho.ADD(cabeçalho)
        Dim sql As String
        sql = "Select prd.Cod as CodProdutos,"
        sql &= " Descricao,"
        sql &= " UnidadeVenda,"
        sql &= " prd.CodProdutosGrupos as CodGrupo,"
        sql &= " (select descricao from TAB_produtosGrupos niv where niv.Cod = prd.CodProdutosGrupos) as NomeGrupo,"
        sql &= " isnull((select top 1 CodigoBarra From TAB_ProdutosCodigoBarra Where CodProdutos = prd.Cod),0) as CodigoBarra,"
        sql &= " (Select top 1 cli2.cnpj "
        sql &= "   From TAB_Clientes cli2 "
        sql &= "   Inner Join TAB_ProdutosFornecedores prdF on prdF.CodProdutos = prd.Cod "
        sql &= "   where cli2.cod = prdf.CodClientes and prdf.CodClientes in (" & modi.Configuracao.CodFornecedores & ")) as CNPJFornecedor, "
        sql &= " (Select top 1 cli2.Descricao "
        sql &= "   From TAB_Clientes cli2 "
        sql &= "   Inner Join TAB_ProdutosFornecedores prdF on prdF.CodProdutos = prd.Cod "
        sql &= "   where cli2.cod = prdf.CodClientes and prdf.CodClientes in (" & modi.Configuracao.CodFornecedores & ")) as NomeFornecedor, "
        sql &= " (select top 1 Descricao From TAB_ProdutosUnidades where Sigla=prd.UnidadeVenda) as Embalagem,"
        ' A null DataCadastro is replaced in SQL by a fixed fallback date, so the CDate call in
        ' the loop always gets a value.
        sql &= " isnull(DataCadastro,'01/01/2000') as DataCadastro,"
        sql &= " case when isnull(Ativo,1) = 1 Then 'A' Else 'I' End as Ativo "
        sql &= " From TAB_Produtos prd "
        sql &= " Where exists (Select 1 From TAB_ProdutosFornecedores prdF where prdf.CodProdutos = prd.Cod and prdf.CodClientes in (" & modi.Configuracao.CodFornecedores & ")) "
        sql &= " And isnull(Ativo,1) = 1"

        Dim dt As DataTable = ConsultaSQLERP(sql)

        If Not dt Is Nothing Then
            If dt.Rows.Count > 0 Then
                For Each linha In dt.Rows
                    Dim produto As New clsRalsarexAcceraProdutos.cProdutos
                    produto.TipoRegistro = "V"
                    produto.CNPJFabricante = linha("CNPJFornecedor")
                    produto.RazaoSocial = linha("NomeFornecedor")
                    produto.CodigoProduto = linha("CodProdutos")
                    produto.DescricaoProduto = linha("Descricao")
                    produto.CodGrupo = modiDB.RetornaBranco(linha("CodGrupo"))
                    produto.NomeGrupo = modiDB.RetornaBranco(linha("NomeGrupo"))
                    produto.CodSubGrupo = String.Empty
                    produto.NomeSubGrupo = String.Empty
                    produto.CodDivisao = String.Empty
                    produto.NomeDivisao = String.Empty
                    produto.TipoCodigoBarra = "E"
                    produto.CodigoBarra = modiDB.RetornaBranco(linha("CodigoBarra"))
                    ' A blank barcode is replaced by the internal product code, as in the sales
                    ' and stock exports.
                    If modiDB.RetornaBranco(produto.CodigoBarra) = "" Then
                        produto.CodigoBarra = linha("CodProdutos")
                    End If
                    produto.Embalagem = "UNIDADE"
                    produto.UnidadeVenda = "UN"
                    ' Every product is reported as UNIDADE, UN and volume 1000, which matches the
                    ' three implied decimals used for quantities elsewhere.
                    produto.VolumeEmbalagem = 1000
                    produto.DataCadastro = Format(CDate(linha("DataCadastro")), "yyyyMMdd")
                    produto.Status = linha("Ativo")
                    clsProdutos.Produtos.ADD(produto)

                Next
            End If
        End If

    End Sub

    ''' <summary>
    ''' Fills the points-of-sale export with every record flagged as a client (null counts as not a
    ''' client), with no company filter. Missing fields get fixed placeholders so every record has a
    ''' value in each field.
    ''' </summary>
    Private Sub GeraRelatorioClientes(ByRef clsClientes As clsRalsarexAcceraClientes, GeraManual As Boolean)

        Dim pArr1() As String
        Dim pArr2() As String

        pArr1 = modi.Configuracao.CodEmpresas.Split(",")
        pArr2 = modi.Configuracao.CodEmpresasMatriz.Split(",")

        Dim cnpjDistribuidor As String = ConsultaSQLERP("Select CNPJ From TAB_Empresas Where Cod = " & pArr2(0)).Rows(0)("CNPJ")

        Dim cabeçalho As New clsRalsarexAcceraClientes.cCabecalho
        cabeçalho.Arquivo = modi.Configuracao.Diretorio & "ACC_PDVS_" & Format(DataCorrente, "yyyyMMdd") & ".TXT"
        cabeçalho.TipoRegistro = "H"
        cabeçalho.CNPJDistribuidor = cnpjDistribuidor
        cabeçalho.DataArquivo = Format(DataCorrente, "yyyyMMdd")

        clsClientes.Cabecalho.ADD(cabeçalho)

        Dim sql As String
        sql = "Select cli.Descricao,"
        sql &= " cli.NomeFantasia,"
        sql &= " Case When cli.TipoPessoa = 0 Then cli.CPF Else cli.CNPJ End as Documento,"
        ' The country is the first three letters of the IBGE country name; an empty or null name
        ' becomes '' here and then "BRA" in the loop.
        sql &= " isnull(substring(cid.NomePaisIBGE,1,3),'') as Pais,"
        sql &= " cid.Estado,"
        sql &= " cid.Descricao as Cidade,"
        sql &= " cli.Bairro,"
        sql &= " cli.Endereco,"
        sql &= " cli.DataCadastro,"
        sql &= " cli.CEP,"
        sql &= " dbo.FUN_EmailCliente(cli.Cod, 1) AS Email, "
        sql &= " isnull(cli.CodVendedores,0) as CodVendedores,"
        sql &= " isnull((select descricao from TAB_Funcionarios where cod = cli.CodVendedores),'Sem Vendedor') as NomeVendedor,"
        sql &= " case When isnull(cli.ativo,1) = 1 Then 'A' Else 'I' End as Ativo "
        sql &= " From TAB_Clientes cli "
        sql &= " Inner Join TAB_Cidades cid On cli.CodCidades = cid.Cod "
        sql &= " Where isnull(cli.Cliente,0) = 1"

        Dim dt As DataTable

        dt = ConsultaSQLERP(sql)

        If Not dt Is Nothing Then
            If dt.Rows.Count > 0 Then
                For Each linha In dt.Rows

                    Dim Pais As String = linha("Pais")
                    If Pais = "" Then
                        Pais = "BRA"
                    End If

                    Dim cliente As New clsRalsarexAcceraClientes.cClientes
                    cliente.TipoRegistro = "V"
                    cliente.Documento = modiDB.RetornaBranco(linha("Documento"))
                    ' Clients with no document get eleven zeros.
                    If cliente.Documento = "" Then cliente.Documento = "00000000000"
                    ' Names and addresses go through LimpaCaracterSeparador before the
                    ' 58-character cut, so the limit is applied after trimming.
                    cliente.RazaoSocial = Mid(LimpaCaracterSeparador(linha("Descricao")), 1, 58)
                    cliente.NomeFantasia = Mid(LimpaCaracterSeparador(modiDB.RetornaBranco(linha("NomeFantasia"))), 1, 58)
                    cliente.Pais = Pais
                    cliente.Regiao = ""
                    cliente.UF = linha("Estado")
                    cliente.Cidade = LimpaCaracterSeparador(linha("Cidade"))
                    cliente.Bairro = LimpaCaracterSeparador(modiDB.RetornaBranco(linha("Bairro")))
                    If cliente.Bairro = "" Then cliente.Bairro = "Sem Bairro Cadastrado"
                    cliente.Endereco = LimpaCaracterSeparador(modiDB.RetornaBranco(linha("Endereco")))
                    If modiDB.RetornaBranco(cliente.Endereco) = "" Then cliente.Endereco = "Sem Endereco Cadastrado"
                    cliente.GrupoRede = ""
                    cliente.Classificacao = ""
                    cliente.Vendedor = linha("CodVendedores") & "-" & linha("NomeVendedor")
                    ' If DataCadastro cannot be formatted, today's date is used instead of failing
                    ' the whole export.
                    Try
                        cliente.DataCadastro = Format(linha("DataCadastro"), "yyyyMMdd")
                    Catch ex As Exception
                        cliente.DataCadastro = Format(Now, "yyyyMMdd")
                    End Try

                    cliente.CEP = modi.SomenteNumeros(modiDB.RetornaBranco(linha("CEP")))
                    If modiDB.RetornaBranco(cliente.CEP) = "" Then cliente.CEP = "00000000"

                    ' FUN_EmailCliente may return several addresses joined by ";". Only the first
                    ' is kept, cut to 60 characters, and cleaned by modi's helpers. An empty first
                    ' entry leaves Contato unset.
                    Dim ArrayEmails() As String = Split(linha("email"), ";", , vbTextCompare)
                    Dim Contato As String = ""

                    Contato = ArrayEmails(0).ToString
                    If Not Contato = "" Then
                        cliente.Contato = modi.TiraEntrer(modi.RetiraCaracteresEspeciais(Mid(Contato, 1, 60), 0, "")).ToString.Trim
                    End If

                    cliente.Status = linha("Ativo")

                    clsClientes.Clientes.ADD(cliente)
                Next
            End If
        End If

    End Sub

    ''' <summary>
    ''' Trims the text and replaces each ";" with a space, one character at a time; " A;B " becomes
    ''' "A B". Other characters pass through unchanged, and an empty input returns "".
    ''' </summary>
    Private Function LimpaCaracterSeparador(Campo As String) As String
        Campo = Trim(Campo)
        Dim Saida As String = ""
        For i = 1 To Len(Campo)
            Saida = Saida + Replace(Mid(Campo, i, 1), ";", " ")
        Next
        Return Saida
    End Function

End Class
