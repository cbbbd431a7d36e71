' A tray-resident form that exports sales, stock and conversion data to text files. It runs either
' on demand for a typed date range or automatically once a day after a configured time. Loading
' tests the database connection and, on success, starts a timer. Both the timer ticks and the
' Gerar button go through GerarArquivos, which fills three report objects from SQL queries and
' then calls Gerar on each. Results travel as strings, and any message containing "Erro" counts as
' failure; Option Compare Text makes those InStr checks and the time string comparisons text
' comparisons.
Option Compare Text

Public Class frmRedBul
    ''' <summary>
    ''' Source of Configuration for every report method. It is replaced with a fresh instance after
    ''' each successful generation and after the configuration dialog is accepted.
    ''' </summary>
    Private modi As New MOD_Modulo
    Private modiDB As New MOD_DB
    ''' <summary>
    ''' Shared result string written by the connection test, date validation and generation. Callers
    ''' look for "Erro" in it to detect failure.
    ''' </summary>
    Private mensagem As String
    Private Sub frmRedBul_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' An empty string from TestaConexoes means success. Otherwise the message is shown in red
        ' and the timer is not started, so automatic runs wait until a manual generation succeeds
        ' and switches it on.
        mensagem = modi.TestaConexoes(True, False, False)
        If mensagem <> String.Empty Then
            msn.Text = mensagem
            msn.ForeColor = Color.Red
        Else
            tmrRedBul.Enabled = True
            ' 600000 ms gives ten minutes between checks of the scheduled time.
            tmrRedBul.Interval = 600000
            msn.Text = "Em Operação."
            msn.ForeColor = Color.Green
        End If
    End Sub

    Private Sub frmRedBul_Resize(sender As Object, e As EventArgs) Handles Me.Resize
        ' The tray icon is set up on every resize, and minimizing hides the form so only the icon
        ' remains. The double-click handler below reverses this.
        NotifyIcon1.Visible = True
        NotifyIcon1.Text = Text
        NotifyIcon1.BalloonTipTitle = Text
        NotifyIcon1.BalloonTipText = Text
        If WindowState = FormWindowState.Minimized Then Hide()
    End Sub

    Private Sub frmRedBul_MouseDoubleClick(sender As Object, e As MouseEventArgs) Handles NotifyIcon1.MouseDoubleClick
        If WindowState = FormWindowState.Minimized Then Show()
        NotifyIcon1.Visible = False
        Me.WindowState = FormWindowState.Normal
        Me.ShowInTaskbar = True
    End Sub

    Private Sub frmRedBul_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        ' Closing the form ends the whole application rather than leaving it running in the tray.
        Application.Exit()
    End Sub

    Private Sub picConfiguracao_Click(sender As Object, e As EventArgs) Handles picConfiguracao.Click
        ' The timer is paused while the configuration dialog is open.
        Dim timerAtivo As Boolean = tmrRedBul.Enabled
        tmrRedBul.Enabled = False
        Dim modiForm As frmConfiguracoes
        If IsNothing(modiForm) Then
            modiForm = New frmConfiguracoes
            If modiForm.ShowDialog = DialogResult.OK Then
                ' Accepting the dialog replaces modi so that later runs use a new instance.
                modi = New MOD_Modulo
            End If
            modiForm.Dispose()
        End If
        ' Restores the timer to its state before the dialog, so a stopped timer stays stopped.
        tmrRedBul.Enabled = timerAtivo
    End Sub

    Private Sub btnGerar_Click(sender As Object, e As EventArgs) Handles btnGerar.Click
        ' The timer stays off during validation and is switched back on only when generation
        ' succeeds. Any validation or generation error leaves automatic runs stopped.
        tmrRedBul.Enabled = False
        If txtDataInicial.Text <> "" Then
            mensagem = modi.ValidaData(txtDataInicial.Text)
            ' ValidaData reports problems through a message containing "Erro". Both dates must be
            ' filled in and pass validation before anything is generated.
            If InStr(mensagem, "Erro") > 0 Then
                MsgBox(mensagem)
                Exit Sub
            End If
        Else
            MsgBox("Erro: Para gerar é necessário informar a data inicial. Verifique")
            Exit Sub
        End If

        If txtDataFinal.Text <> "" Then
            mensagem = modi.ValidaData(txtDataFinal.Text)
            If InStr(mensagem, "Erro") > 0 Then
                MsgBox(mensagem)
                Exit Sub
            End If
        Else
            MsgBox("Erro: Para gerar é necessário informar a data final. Verifique")
            Exit Sub
        End If

        ' True selects the typed date range for sales and the final date for stock.
        mensagem = GerarArquivos(True)
        If InStr(mensagem, "Erro") > 0 Then
            msn.Text = mensagem
            msn.ForeColor = Color.Red
        Else
            MsgBox("Arquivos Gerados com Sucesso!")
            tmrRedBul.Enabled = True
        End If
    End Sub

    Private Sub tmrRedBul_Tick(sender As Object, e As EventArgs) Handles tmrRedBul.Tick
        tmrRedBul.Enabled = False
        Dim horario As String = modi.Configuracao.HorarioSalvar
        Dim ultimaGeracao As Date = modi.Configuracao.DataUltimaGeracao

        ' HH:mm strings compare in time order because they are zero-padded 24-hour values. For
        ' example, a tick at "18:40" with HorarioSalvar 18:30 passes, while one at "18:30" does
        ' not. The second condition compares today against DataUltimaGeracao, which every
        ' successful run sets to today.
        If Format(Now, "HH:mm") > Format(CDate(horario), "HH:mm") And Format(Now, "dd/MM/yyyy") > ultimaGeracao Then
            mensagem = GerarArquivos(False)
            If InStr(mensagem, "Erro") > 0 Then
                msn.Text = mensagem
                msn.ForeColor = Color.Red
                ' Returning here skips re-enabling, so ticks stop after a failed automatic run.
                Exit Sub
            End If
        End If

        tmrRedBul.Enabled = True
    End Sub

    Private Function GerarArquivos(GeraManual As Boolean) As String
        ' The connection is tested again before each run, and a non-empty message is returned
        ' unchanged as the failure.
        mensagem = modi.TestaConexoes(True, False, False)
        If mensagem <> String.Empty Then
            Return mensagem
        End If

        Dim clsVendas As New clsRedBulInvoice
        Dim clsEstoque As New clsRedBulStock
        Dim clsConversion As New clsRedBulConversion

        ' An exception while querying becomes an "Erro" message and no Gerar call is made. All
        ' three report objects are filled before any file generation starts.
        Try
            GeraRelatorioVendas(clsVendas, GeraManual)
            GeraRelatorioEstoque(clsEstoque, GeraManual)
            GeraRelatorioConversion(clsConversion, GeraManual)
        Catch ex As Exception
            Return "Erro: Fora de Operacao. " & vbNewLine & ex.Message.ToString
        End Try

        clsVendas.Gerar()
        clsEstoque.Gerar()
        clsConversion.Gerar()

        ' Manual runs also store today as the last generation date, which feeds the tick's date
        ' check.
        modi.Configuracao.DataUltimaGeracao = Format(Now, "dd/MM/yyyy")
        modi.SalvaConfiguracao(modi.Configuracao)

        ' modi is replaced after saving, so the next run starts from a new instance.
        modi = New MOD_Modulo

        ' An empty string signals success to both callers.
        Return ""
    End Function

#Region "Geração Relatórios"

    ''' <summary>
    ''' Runs one query per company and supplier pair from the pipe-separated CodEmpresas and
    ''' CodFornecedores lists; for example, "1|3" and "1332" give two queries. Rows come from notes
    ''' with Situacao 'N' whose operation nature has IntegraRedBull set.
    ''' </summary>
    Private Sub GeraRelatorioVendas(ByRef clsVendas As clsRedBulInvoice, GeraManual As Boolean)
        Dim codEmpresas As String() = modi.Configuracao.CodEmpresas.Split("|")
        Dim codFornecedores As String() = modi.Configuracao.CodFornecedores.Split("|")
        Dim sql As String

        If codEmpresas.Length > 0 Then
            For i As Integer = 0 To codEmpresas.Length - 1
                For f As Integer = 0 To codFornecedores.Length - 1
                    ' Each pair first adds an item that only carries the invoice.txt path, ahead
                    ' of its data rows.
                    Dim clsItem As New clsRedBulInvoice.cItensNota
                    clsItem.Arquivo = modi.Configuracao.Diretorio & "invoice.txt"
                    clsVendas.ItensNota.ADD(clsItem)
                    ' A new instance after every ADD keeps list entries as separate objects rather
                    ' than one item overwritten over and over.
                    clsItem = New clsRedBulInvoice.cItensNota

                    sql = "Select nt.CodClientes, "
                    sql &= " cli.Descricao as RazaoSocialCliente, "
                    sql &= " isnull(cli.NomeFantasia, '') as NomeFantasiaCliente, "
                    sql &= " cli.Endereco, "
                    sql &= " cid.Descricao  as Cidade, "
                    sql &= " cli.CEP, "
                    sql &= " isnull(cli.CodAtividades, 0) as CodAtividades, "
                    sql &= " nt.NumeroNota, "
                    sql &= " it.CodProdutos, "
                    sql &= " nt.DataEmissao, "
                    sql &= " isnull(op.Bonificacao, 0) as Bonificacao, "
                    sql &= " it.QuantidadeLiquida, "
                    sql &= " it.ValorTotal, "
                    ' CPFCNPJ takes CPF when it is present and non-empty, otherwise CNPJ.
                    sql &= " Case isnull(cli.CPF, '') When '' "
                    sql &= " " & vbTab & "Then cli.CNPJ "
                    sql &= " " & vbTab & "Else cli.CPF "
                    sql &= " End CPFCNPJ, "
                    sql &= " nt.CodVendedor "
                    sql &= " From TAB_Notas nt  "
                    sql &= " Inner Join TAB_NaturezaOperacao op on nt.CodNaturezaOperacao = op.Cod "
                    sql &= " Inner Join TAB_NotasItens it on it.CodNotas = nt.Cod "
                    sql &= " Inner Join TAB_Produtos prod on it.CodProdutos = prod.Cod "
                    sql &= " Inner Join TAB_ProdutosFornecedores prodF on prodF.CodClientes = " & codFornecedores(f) & " and prodF.CodProdutos = prod.Cod "
                    sql &= " Inner Join TAB_Clientes cli on nt.CodClientes = cli.Cod "
                    sql &= " Inner Join TAB_Cidades cid on cli.CodCidades = cid.Cod "
                    sql &= " Where nt.Situacao = 'N'  "
                    sql &= " and isnull(op.IntegraRedBull, 0) = 1 "
                    sql &= " and nt.CodEmpresas = " & codEmpresas(i)

                    ' Style 103 reads dates as dd/mm/yyyy. The manual range includes both ends,
                    ' and quotes in the typed text are doubled.
                    If GeraManual Then
                        'Se foi gerado manualmente, gera pelo período informado
                        sql &= " and convert(date, nt.DataEmissao, 103) >= convert(date, '" & txtDataInicial.Text.Replace("'", "''") & "', 103) "
                        sql &= " and convert(date, nt.DataEmissao, 103) <= convert(date, '" & txtDataFinal.Text.Replace("'", "''") & "', 103) "
                    Else
                        'Caso contrário gera somente as vendas do dia.
                        sql &= " and convert(date, nt.DataEmissao, 103) = convert(date, '" & Format(Now, "dd/MM/yyyy") & "',103) "
                    End If

                    Dim dt As DataTable = modiDB.GeraTabela(sql, "tab")
                    If Not dt Is Nothing Then
                        If dt.Rows.Count > 0 Then
                            For Each r As DataRow In dt.Rows
                                clsItem.CodClientes = r("CodClientes")
                                clsItem.RazaoSocial = r("RazaoSocialCliente")
                                clsItem.NomeFantasia = r("NomeFantasiaCliente")
                                clsItem.Endereco = r("Endereco")
                                clsItem.Cidade = r("Cidade")
                                clsItem.CEP = r("CEP")
                                clsItem.CodAtividade = r("CodAtividades")
                                clsItem.NumeroNF = r("NumeroNota")
                                clsItem.CodProdutos = r("CodProdutos")
                                clsItem.DataNF = r("DataEmissao")
                                ' Bonus operations report the quantity as QtdBonificacao and the
                                ' line total as both product value and discount, with zero sold.
                                ' Normal sales report quantity sold and product value, with zero
                                ' bonus and discount.
                                If modiDB.RetornaBoolean(r("Bonificacao")) Then
                                    clsItem.QtdBonificacao = r("QuantidadeLiquida")
                                    clsItem.VlrTotalDesconto = r("ValorTotal")
                                    clsItem.VlrTotalProduto = r("ValorTotal")
                                    clsItem.QtdVendida = 0
                                Else
                                    clsItem.QtdVendida = r("QuantidadeLiquida")
                                    clsItem.VlrTotalProduto = r("ValorTotal")
                                    clsItem.VlrTotalDesconto = 0
                                    clsItem.QtdBonificacao = 0
                                End If
                                clsItem.CNPJ = r("CPFCNPJ")
                                clsItem.CodVendedor = r("CodVendedor")
                                clsVendas.ItensNota.ADD(clsItem)
                                clsItem = New clsRedBulInvoice.cItensNota
                            Next
                        End If
                    End If
                Next
            Next
        End If
    End Sub

    ''' <summary>
    ''' Runs one query per company and supplier pair, giving the stock on dataEstoque for each
    ''' active product and lot with TipoEstoque 1. The stock.txt path is set only on the item that
    ''' receives a pair's first row; if the pair returns no rows, that item is discarded.
    ''' </summary>
    Private Sub GeraRelatorioEstoque(clsEstoque As clsRedBulStock, geraManual As Boolean)
        Dim codEmpresas As String() = modi.Configuracao.CodEmpresas.Split("|")
        Dim codFornecedores As String() = modi.Configuracao.CodFornecedores.Split("|")
        Dim sql As String

        If codEmpresas.Length > 0 Then
            For i As Integer = 0 To codEmpresas.Length - 1
                For f As Integer = 0 To codFornecedores.Length - 1
                    Dim clsItem As New clsRedBulStock.cItens
                    clsItem.Arquivo = modi.Configuracao.Diretorio & "stock.txt"

                    'Caso seja gerado manualmente, será gerado o estoque na data final.
                    Dim dataEstoque As String = txtDataFinal.Text
                    If Not geraManual Then
                        'Caso contrário, será gerado na data atual.
                        dataEstoque = Format(Now, "dd/MM/yyyy")
                    End If

                    ' Rows come per lot through the join. DISTINCT merges repeated kardex rows of
                    ' the same lot, and lots stay separate.
                    sql = "Select distinct prod.Cod, k.Lote, "
                    sql &= " prod.Descricao as Produto, "
                    ' The subquery takes the latest kardex row at or before the stock date for the
                    ' same product, lot, company and stock type, ordered by highest Cod and then
                    ' Data. It yields 0 when no such row exists.
                    sql &= "  Isnull((Select top(1) k1.EstoqueAtual "
                    sql &= "            From TAB_Kardex k1 "
                    sql &= "            Where k1.CodProdutos = prod.Cod "
                    sql &= "            and k1.Lote = k.Lote "
                    sql &= "            and k1.CodEmpresas = k.CodEmpresas "
                    sql &= "            and k1.TipoEstoque = k.TipoEstoque "
                    sql &= "            and k1.Data <= CONVERT(datetime, ' " & dataEstoque.Replace("'", "''") & "', 103) "
                    sql &= "            order by k1.Cod desc, k1.Data desc  ), 0)  as EstoqueAtual "
                    sql &= " From TAB_Produtos prod "
                    sql &= " Inner Join TAB_kardex k on k.CodProdutos = prod.Cod "
                    sql &= " INNER JOIN TAB_ProdutosFornecedores pfor on pfor.CodClientes = " & codFornecedores(f) & " And pfor.CodProdutos = prod.Cod "
                    sql &= " Where prod.Ativo = 1 "
                    sql &= " and k.CodEmpresas = " & codEmpresas(i)
                    sql &= " and k.TipoEstoque = 1 "

                    Dim dt As DataTable = modiDB.GeraTabela(sql, "tab")

                    If Not dt Is Nothing Then
                        If dt.Rows.Count > 0 Then
                            For Each r In dt.Rows
                                ' Lote is not copied into the item, so a product with two lots
                                ' yields two items with the same code and separate quantities.
                                clsItem.DataEstoque = dataEstoque
                                clsItem.CodProdutos = r("Cod")
                                clsItem.DescricaoProduto = r("Produto")
                                clsItem.QtdEstoque = r("EstoqueAtual")
                                clsEstoque.Stock.ADD(clsItem)
                                clsItem = New clsRedBulStock.cItens
                            Next
                        End If
                    End If
                Next
            Next
        End If
    End Sub

    ''' <summary>
    ''' Builds one list from a single query with two sources. Products linked in
    ''' TAB_ProdutosFornecedores with CodClientes 1332 come as Tipo 1, and client activities with
    ''' Cod up to 29 come as Tipo 7, ordered so products come first. No company or date filter
    ''' applies, and the convesion.txt path is set only on the first item.
    ''' </summary>
    Private Sub GeraRelatorioConversion(clsConversion As clsRedBulConversion, geraManual As Boolean)
        Dim sql As String
        Dim clsItem As New clsRedBulConversion.cItens

        clsItem.Arquivo = modi.Configuracao.Diretorio & "convesion.txt"

        sql = "Select prod.Cod, "
        sql &= " prod.Descricao, "
        sql &= " isnull(prod.Referencia, '') as Referencia, "
        sql &= " 1 as Tipo "
        sql &= " From TAB_Produtos prod "
        sql &= " Inner Join TAB_ProdutosFornecedores prodF on prodf.CodClientes = 1332 and prodf.CodProdutos = prod.Cod "
        ' UNION also drops rows that are identical in every column.
        sql &= " UNION "
        sql &= " Select at.Cod, "
        sql &= " at.Descricao, "
        sql &= " convert(varchar, at.Cod) as Referencia, "
        sql &= " 7 as Tipo "
        sql &= " From TAB_ClientesAtividades at "
        sql &= " Where at.Cod <= 29 "
        sql &= " Order By Tipo "

        Dim dt As DataTable = modiDB.GeraTabela(sql, "tab")

        If Not dt Is Nothing Then
            If dt.Rows.Count > 0 Then
                For Each r As DataRow In dt.Rows
                    clsItem.Tipo = r("Tipo")
                    clsItem.Cod = r("Cod")
                    clsItem.Descricao = r("Descricao")
                    'Caso seja produto nos vamos inserir o código redbull, caso seja atividades,
                    'iremos inserir somente o cod que estamos usando.
                    If r("Tipo") = 1 Then
                        clsItem.CodRedBul = r("Referencia")
                    Else
                        ' Activity codes are padded to three digits, so 7 becomes "007", while
                        ' product rows keep Referencia as stored.
                        clsItem.CodRedBul = r("Referencia").ToString.PadLeft(3, "0")
                    End If
                    clsItem.DescricaoRedBul = ""
                    clsConversion.Conv.ADD(clsItem)

                    clsItem = New clsRedBulConversion.cItens
                Next
            End If
        End If
    End Sub

#End Region

End Class
