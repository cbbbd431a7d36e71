' Exports sales, purchase and stock data for the configured companies and suppliers into text
' files, either on demand for a typed date range or automatically once per day. Load checks the
' connection and starts a ten-minute timer. Each tick decides whether the day's run is due and
' calls GerarArquivos. GerarArquivos fills three exporter objects through the three GeraRelatorio
' methods and then calls Gerar on each. Errors travel back as strings containing "Erro" and are
' shown in the msn label. With Option Compare Text, string comparisons such as
' row("DataVencimento") = "" ignore case.
Option Compare Text

Imports System.Data.SqlClient

Public Class frmSyngenta
    Dim modi As New MOD_Modulo
    Dim modiDB As New MOD_DB
    Dim modiNeo As New MOD_Neogrid
    ''' <summary>
    ''' Shared result text written by Load, the button handler, the timer tick and GerarArquivos.
    ''' Each caller reads it right after the call that set it.
    ''' </summary>
    Dim mensagem As String

    ''' <summary>
    ''' The timer starts only when TestaConexoes returns an empty string. Any text it returns is
    ''' treated as a connection error and left on screen in red.
    ''' </summary>
    Private Sub frmSyngenta_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        mensagem = modi.TestaConexoes(True, False, False)
        If mensagem <> String.Empty Then
            msn.Text = mensagem
            msn.ForeColor = Color.Red
        Else
            tmrSyngenta.Enabled = True
            ' 600000 ms is ten minutes, so the due-check in the Tick handler runs at most every
            ' ten minutes.
            tmrSyngenta.Interval = 600000
            msn.Text = "Em Operação."
            msn.ForeColor = Color.Green
        End If
    End Sub

    ''' <summary>
    ''' When the window is minimised it is hidden and reachable only through the tray icon. The
    ''' icon's labels are refreshed from the form title on every resize.
    ''' </summary>
    Private Sub frmSyngenta_Resize(sender As Object, e As EventArgs) Handles Me.Resize
        NotifyIcon1.Visible = True
        NotifyIcon1.Text = Me.Text
        NotifyIcon1.BalloonTipTitle = Me.Text
        NotifyIcon1.BalloonTipText = Me.Text
        If Me.WindowState = FormWindowState.Minimized Then
            Me.Hide()
        End If
    End Sub

    ''' <summary>
    ''' Restores a window that was hidden by the Resize handler and hides the tray icon again.
    ''' </summary>
    Private Sub frmSyngenta_MouseDoubleClick(sender As Object, e As MouseEventArgs) Handles NotifyIcon1.MouseDoubleClick
        If Me.WindowState = FormWindowState.Minimized Then
            Me.Show()
        End If
        NotifyIcon1.Visible = False
        Me.WindowState = FormWindowState.Normal
        Me.ShowInTaskbar = True
    End Sub

    ''' <summary>
    ''' Pauses the timer while the modal settings dialog is open and then restores its earlier
    ''' state. On OK a new MOD_Modulo is created so that later reads of modi.Configuracao use the
    ''' fresh instance.
    ''' </summary>
    Private Sub picConfiguracao_Click(sender As Object, e As EventArgs) Handles picConfiguracao.Click
        Dim timerAtivo As Boolean = tmrSyngenta.Enabled
        tmrSyngenta.Enabled = False
        Dim formConfiguracoes As frmConfiguracoes
        If IsNothing(formConfiguracoes) Then
            formConfiguracoes = New frmConfiguracoes()
            If formConfiguracoes.ShowDialog = DialogResult.OK Then
                modi = New MOD_Modulo
            End If
            formConfiguracoes.Dispose()
        End If
        tmrSyngenta.Enabled = timerAtivo
    End Sub

    ''' <summary>
    ''' A manual run needs both date fields, and each must pass ValidaData. Any returned message
    ''' containing "Erro" aborts the run. The timer is switched off first and is switched back on
    ''' only after a successful generation.
    ''' </summary>
    Private Sub btnGerar_Click(sender As Object, e As EventArgs) Handles btnGerar.Click
        tmrSyngenta.Enabled = False
        If txtDataInicial.Text <> "" Then
            mensagem = modi.ValidaData(txtDataInicial.Text)
            If InStr(mensagem, "Erro", CompareMethod.Text) > 0 Then
                MsgBox(mensagem)
                Exit Sub
            End If
        Else
            MsgBox("Erro: Para gerar é necessário informar a data inicial. Verifique")
            Exit Sub
        End If

        If txtDataFinal.Text <> "" Then
            mensagem = modi.ValidaData(txtDataFinal.Text)
            If InStr(mensagem, "Erro", CompareMethod.Text) > 0 Then
                MsgBox(mensagem)
                Exit Sub
            End If
        Else
            MsgBox("Erro: Para gerar é necessário informar a data final. Verifique")
            Exit Sub
        End If

        ' True makes all three queries filter by the typed range instead of today's date.
        mensagem = GerarArquivos(True)
        If InStr(mensagem, "Erro", CompareMethod.Text) > 0 Then
            msn.Text = mensagem
            msn.ForeColor = Color.Red
        Else
            MsgBox("Arquivos Gerados com Sucesso!")
            tmrSyngenta.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' The timer is disabled while the check runs, so a slow generation cannot overlap with the
    ''' next tick.
    ''' </summary>
    Private Sub tmrNeogrid_Tick(sender As Object, e As EventArgs) Handles tmrSyngenta.Tick
        tmrSyngenta.Enabled = False
        Dim Horario As String = modi.Configuracao.HorarioSalvar
        Dim Hoje As Date = modi.Configuracao.DataUltimaGeracao
        ' Both sides are zero-padded 24-hour strings, so the text comparison orders them like
        ' times: "14:05" > "08:30". The run is due only after the configured minute and on a day
        ' later than DataUltimaGeracao. Because that date is set to today after a run, the files
        ' are produced at most once per day.
        If Format(Now(), "HH:mm") > Format(CDate(Horario), "HH:mm") And CDate(Format(Now(), "dd/MM/yyyy")) > Hoje Then
            ' On error the timer is left disabled, so automatic runs stop until a successful
            ' manual generation turns it back on.
            mensagem = GerarArquivos(False)
            If InStr(mensagem, "Erro", CompareMethod.Text) > 0 Then
                msn.Text = mensagem
                msn.ForeColor = Color.Red
                Exit Sub
            End If
        End If
        tmrSyngenta.Enabled = True
    End Sub
    ''' <summary>
    ''' Returns "" on success, or a message starting with "Erro" or the connection message. Query
    ''' methods run first and only add items. Writing happens afterwards through Gerar, so a failing
    ''' query leaves no files from that run. Exceptions thrown by Gerar are outside the Try and
    ''' reach the caller.
    ''' </summary>
    Private Function GerarArquivos(ByVal GeraManual As Boolean) As String

        mensagem = modi.TestaConexoes(True, False, False)
        If mensagem <> String.Empty Then
            GerarArquivos = mensagem
            Exit Function
        End If

        Dim clsVendas As New clsSyngentaVendas
        Dim clsCompras As New clsSyngentaCompras
        Dim clsEstoque As New clsSyngentaEstoque

        Try
            GeraRelatorioVendas(clsVendas, GeraManual)
            GeraRelatorioCompras(clsCompras, GeraManual)
            GeraRelatorioEstoque(clsEstoque, GeraManual)
        Catch ex As Exception
            GerarArquivos = "Erro: Fora de Operacao. " & vbCrLf & ex.Message.ToString
            Exit Function
        End Try

        clsVendas.Gerar()
        clsCompras.Gerar()
        clsEstoque.Gerar()

        ' Storing today's date here is what blocks a second automatic run on the same day, and a
        ' manual run also updates it.
        modi.Configuracao.DataUltimaGeracao = CDate(Format(Now(), "dd/MM/yyyy"))
        modi.SalvaConfiguracao(modi.Configuracao)
        ' Replaced after saving so the next tick reads settings through a new instance.
        modi = New MOD_Modulo
        GerarArquivos = ""
    End Function

    ''' <summary>
    ''' Runs one query per company × supplier pair taken from the pipe-separated settings. For
    ''' example, "1|2" and "10|20" give four queries, and every matching invoice item becomes one
    ''' cItensNota.
    ''' </summary>
    Private Sub GeraRelatorioVendas(ByRef clsVendas As clsSyngentaVendas, ByVal GeraManual As Boolean)

        Dim Empresas() As String = modi.Configuracao.CodEmpresas.Split("|")
        Dim Fornecedores() As String = modi.Configuracao.CodFornecedores.Split("|")

        If Empresas.Length > 0 Then
            For i = 0 To Empresas.Length - 1
                Dim CNPJ As String = modiDB.RetornaBranco(modi.SomenteNumeros(modiDB.PegaCampo("TAB_Empresas", "CNPJ", Empresas(i), "", "", "Cod")))
                Dim nomeEmpresa As String = modiDB.RetornaBranco(modiDB.PegaCampo("TAB_Empresas", "Descricao", Empresas(i), "", "", "Cod"))

                Dim Sql As String
                For t = 0 To Fornecedores.Length - 1
                    Dim clsItem As New clsSyngentaVendas.cItensNota

                    ' The file name is built from the company description with spaces removed, the
                    ' company code and today's date, and not from the queried range.
                    clsItem.Arquivo = modi.Configuracao.Diretorio & "XB_" & nomeEmpresa.Replace(" ", "") & Empresas(i) & "-" & Format(Now(), "yyyyMMdd") & "_NOTAS.txt"

                    Sql = "  Select  nt.NumeroNota, "
                    Sql &= " nt.Serie, "
                    Sql &= " it.CFOP, "
                    Sql &= " nt.DataEmissao, "
                    ' Takes the latest due date of the invoice's financial titles as dd/mm/yyyy
                    ' text (style 103). It returns '' when the invoice has no titles, which the
                    ' row loop reads as a cash sale.
                    Sql &= " isnull((Select TOP 1 convert(varchar, tit.DataVencimento, 103) From TAB_FinanceiroTitulos tit Where nt.Cod = tit.CodNotas order by tit.DataVencimento Desc), '') as DataVencimento, "

                    Sql &= " cid.CodCidadeIBGE as CodCidadeIBGECliente, "
                    Sql &= " cid.Descricao as CidadeCliente, "

                    Sql &= " Case cli.TipoPessoa When 0 Then cli.CPF Else cli.CNPJ End CPFCNPJCliente, "

                    Sql &= " it.CodProdutos as CodProdutos, "
                    Sql &= " emp.CNPJ as CNPJEmpresa, "
                    Sql &= " it.QuantidadeLiquida, "
                    Sql &= " it.ValorTotal "

                    Sql &= " From TAB_Notas nt "
                    Sql &= " Inner Join TAB_NotasItens it on nt.Cod = it.CodNotas "
                    Sql &= " Inner Join TAB_Produtos prod on prod.cod = it.CodProdutos "
                    Sql &= " Inner Join TAB_Clientes cli on nt.CodClientes = cli.Cod "
                    Sql &= " Inner Join TAB_Cidades cid on cli.CodCidades = cid.Cod "
                    Sql &= " Inner Join TAB_ProdutosFornecedores pfor on pfor.CodClientes = " & Fornecedores(t) & " And prod.Cod = pfor.CodProdutos "
                    Sql &= " Inner Join TAB_Empresas emp on emp.cod = nt.CodEmpresas "
                    Sql &= " Inner Join TAB_NaturezaOperacao nat on nat.Cod = nt.CodnaturezaOperacao "
                    Sql &= " Where nt.Situacao = 'N' "
                    Sql &= " and isnull(nat.Bonificacao, 0) = 0 "
                    Sql &= " and isnull(nat.RemessaEntregaFutura, 0) = 0 "
                    ' Keeps sales and returns of type 0, and excludes bonus and future-delivery
                    ' operations.
                    Sql &= " and (isnull(nat.VendaMercadorias, 0) = 1 or (isnull(nat.DevolucaoNotaOrigem, 0) = 1 and nat.Tipo = 0)) "
                    Sql &= " and nt.CodEmpresas = " & Empresas(i)

                    ' A manual run includes both typed dates. An automatic run matches only
                    ' today's emission date.
                    If GeraManual Then
                        Sql &= " and convert(date, nt.DataEmissao, 103) >= convert(date, '" & txtDataInicial.Text.Replace("'", "''") & "', 103) "
                        Sql &= " and convert(date, nt.DataEmissao, 103) <= convert(date, '" & txtDataFinal.Text.Replace("'", "''") & "', 103) "
                    Else
                        Sql &= " and convert(date, nt.DataEmissao, 103) = convert(date, '" & Format(Now(), "dd/MM/yyyy") & "',103) "
                    End If

                    Dim DTNEO As DataTable = modiDB.GeraTabela(Sql, "tab")
                    If DTNEO IsNot Nothing Then
                        If DTNEO.Rows.Count > 0 Then
                            For Each row In DTNEO.Rows
                                clsItem.NumeroNota = row("NumeroNota")
                                clsItem.Serie = row("Serie")
                                clsItem.CFOP = row("CFOP").ToString().Replace(".", "")
                                clsItem.DataEmissao = Format(CDate(row("DataEmissao")), "yyyyMMdd")

                                ' With no titles, the due date is the emission date and the
                                ' payment type is 1. Otherwise it is type 2 with a due date
                                ' halfway to the latest title.
                                If row("DataVencimento") = "" Then
                                    clsItem.DataVencimento = Format(CDate(row("DataEmissao")), "yyyyMMdd") & ";"
                                    clsItem.TipoPagamento = "1;"
                                Else
                                    ' With emission on 01/03 and a latest due date of 31/03, there
                                    ' are 30 days. Half of that is 15, giving a due date of 16/03.
                                    ' An odd span gives a .5 quotient, which the Integer
                                    ' assignment rounds.
                                    Dim diasPrazo As Integer = DateDiff(DateInterval.Day, CDate(row("DataEmissao")), CDate(row("DataVencimento"))) / 2
                                    clsItem.DataVencimento = Format(CDate(row("DataEmissao")).AddDays(diasPrazo), "yyyyMMdd") & ";"
                                    clsItem.TipoPagamento = "2;"
                                End If

                                clsItem.CodCidadeIBGECliente = row("CodCidadeIBGECliente")
                                ' The city name is stripped of special characters and spaces and
                                ' upper-cased, so "São Paulo" style names become one token.
                                clsItem.CidadeCliente = modi.RetiraCaracteresEspeciais(row("CidadeCliente"), 0, "").ToString().Replace(" ", "").ToUpper()
                                clsItem.Cultura = ""
                                clsItem.CPFCNPJCliente = row("CPFCNPJCliente")
                                clsItem.CodigoConsumidor = 0

                                clsItem.CodProdutos = row("CodProdutos")
                                clsItem.CNPJEmpresa = row("CNPJEmpresa")
                                ' Formatting uses the current culture's decimal separator, while
                                ' the fixed fields are literal comma strings.
                                clsItem.QuantidadeLiquida = Format(row("QuantidadeLiquida"), "0.000")
                                clsItem.QuantidadeEstorno = "0,000"
                                clsItem.ValorTotal = Format(row("ValorTotal"), "0.00")
                                clsItem.ValorTotalSemImposto = Format(row("ValorTotal"), "0.00")
                                clsItem.ValorImpostos = "0,00"

                                clsVendas.ItensNota.ADD(clsItem)

                                ' A new instance is needed after ADD because the collection holds
                                ' the reference. Reusing the same object would make every entry
                                ' show the last row.
                                clsItem = New clsSyngentaVendas.cItensNota
                            Next
                        End If
                    End If
                Next

            Next
        End If
    End Sub
    ''' <summary>
    ''' Follows the same company × supplier loop as the sales export. It selects purchase invoice
    ''' items and turns each into a fixed-layout line for the "EXCLUSAONF" file.
    ''' </summary>
    Private Sub GeraRelatorioCompras(ByVal clsCompras As clsSyngentaCompras, ByVal geraManual As Boolean)
        Dim Empresas() As String = modi.Configuracao.CodEmpresas.Split("|")
        Dim Fornecedores() As String = modi.Configuracao.CodFornecedores.Split("|")

        If Empresas.Length > 0 Then
            For i = 0 To Empresas.Length - 1
                Dim CNPJ As String = modiDB.RetornaBranco(modi.SomenteNumeros(modiDB.PegaCampo("TAB_Empresas", "CNPJ", Empresas(i), "", "", "Cod")))
                Dim nomeEmpresa As String = modiDB.RetornaBranco(modiDB.PegaCampo("TAB_Empresas", "Descricao", Empresas(i), "", "", "Cod"))

                Dim Sql As String
                For t = 0 To Fornecedores.Length - 1
                    Dim clsItem As New clsSyngentaCompras.cItens
                    clsItem.Arquivo = modi.Configuracao.Diretorio & "XB_" & nomeEmpresa.Replace(" ", "") & Empresas(i) & "-EXCLUSAONF-" & Format(Now(), "yyyyMMdd") & "_LIN_PED_COLOCADO.txt"

                    Sql = "Select nt.NumeroNota, "
                    Sql &= " it.ItemSequencia, "
                    Sql &= " it.CodProdutos as CodProdutos, "
                    Sql &= " emp.CNPJ as CNPJEmpresa "

                    Sql &= " From TAB_Notas nt "
                    Sql &= " Inner Join TAB_NotasItens it on nt.Cod = it.CodNotas "
                    Sql &= " Inner Join TAB_Produtos prod on prod.cod = it.CodProdutos "
                    Sql &= " Inner Join TAB_ProdutosFornecedores pfor on pfor.CodClientes = " & Fornecedores(t) & " And prod.Cod = pfor.CodProdutos "
                    Sql &= " Inner Join TAB_Empresas emp on emp.cod = nt.CodEmpresas "
                    Sql &= " Inner Join TAB_NaturezaOperacao nat on nat.Cod = nt.CodnaturezaOperacao "
                    Sql &= " Where nt.situacao = 'N' "
                    Sql &= " and isnull(nat.CompraMercadorias,0) = 1 "
                    Sql &= " and nt.CodEmpresas = " & Empresas(i)

                    If geraManual Then
                        Sql &= " and convert(date, nt.DataEmissao, 103) >= convert(date, '" & txtDataInicial.Text.Replace("'", "''") & "', 103) "
                        Sql &= " and convert(date, nt.DataEmissao, 103) <= convert(date, '" & txtDataFinal.Text.Replace("'", "''") & "', 103) "
                    Else
                        Sql &= " and convert(date, nt.DataEmissao, 103) = convert(date, '" & Format(Now(), "dd/MM/yyyy") & "',103) "
                    End If

                    Dim DTNEO As DataTable = modiDB.GeraTabela(Sql, "tab")
                    If DTNEO IsNot Nothing Then
                        If DTNEO.Rows.Count > 0 Then
                            For Each row In DTNEO.Rows
                                clsItem.CampoFixo1 = "E"
                                ' Concatenates a 12-digit invoice number and an 8-digit item
                                ' sequence. Invoice 123, item 4 gives "000000000123" followed by
                                ' "00000004".
                                clsItem.NumeroNota = Format(row("NumeroNota"), "000000000000") & Format(row("ItemSequencia"), "00000000")
                                clsItem.CampoFixo2 = ""
                                clsItem.CampoFixo3 = "29991231"
                                clsItem.CampoFixo4 = ""
                                clsItem.CampoFixo5 = "1"
                                clsItem.CodProdutos = row("CodProdutos")
                                clsItem.CNPJEmpresa = row("CNPJEmpresa")
                                clsItem.CampoFixo6 = "29991231"
                                clsItem.CampoFixo7 = "0,000"
                                clsItem.CampoFixo8 = "0,000"
                                clsItem.CampoFixo9 = ""
                                clsItem.CampoFixo10 = ""
                                clsItem.CampoFixo11 = ""
                                clsItem.CampoFixo12 = "29991231"
                                clsItem.CampoFixo13 = "0,000"
                                clsItem.CampoFixo14 = "0,000"
                                clsItem.CampoFixo15 = "SYNGENTA"

                                clsCompras.Compra.ADD(clsItem)
                                clsItem = New clsSyngentaCompras.cItens
                            Next
                        End If
                    End If
                Next
            Next
        End If
    End Sub

    ''' <summary>
    ''' Reports the stock balance of each active product and lot, for the supplier and the company's
    ''' stock type 1. It is taken as of a single date rather than a range.
    ''' </summary>
    Private Sub GeraRelatorioEstoque(ByVal clsEstoque As clsSyngentaEstoque, ByVal geraManual As Boolean)
        Dim Empresas() As String = modi.Configuracao.CodEmpresas.Split("|")
        Dim Fornecedores() As String = modi.Configuracao.CodFornecedores.Split("|")

        If Empresas.Length > 0 Then
            For i = 0 To Empresas.Length - 1
                Dim CNPJ As String = modiDB.RetornaBranco(modi.SomenteNumeros(modiDB.PegaCampo("TAB_Empresas", "CNPJ", Empresas(i), "", "", "Cod")))
                Dim nomeEmpresa As String = modiDB.RetornaBranco(modiDB.PegaCampo("TAB_Empresas", "Descricao", Empresas(i), "", "", "Cod"))

                Dim Sql As String
                For t = 0 To Fornecedores.Length - 1
                    Dim clsItem As New clsSyngentaEstoque.cItens
                    clsItem.Arquivo = modi.Configuracao.Diretorio & "XB_" & nomeEmpresa.Replace(" ", "") & Empresas(i) & "-" & Format(Now(), "yyyyMMdd") & "_MOVIM_SKU_ESTOQUE.txt"

                    ' A manual run uses only the final date field, so the start date does not
                    ' affect stock. An automatic run uses today.
                    Dim DataCorrenteSistema As String = txtDataFinal.Text
                    If Not geraManual Then
                        DataCorrenteSistema = Format(Now(), "dd/MM/yyyy")
                    End If
                    ' DISTINCT collapses repeated kardex rows. A product with several lots
                    ' gives one row per lot.
                    Sql = "Select distinct prod.Cod, k.Lote, "
                    Sql &= " (Select emp.CNPJ From TAB_Empresas emp where emp.Cod = " & Empresas(i) & ") as CNPJEmpresa, "

                    ' For each product, lot, company and stock type, this picks the newest kardex
                    ' row dated on or before the reference date, ordering by Cod first. It returns
                    ' 0 when there is none.
                    Sql &= "  Isnull((Select top(1) k1.EstoqueAtual "
                    Sql &= "            From TAB_Kardex k1 "
                    Sql &= "            Where k1.CodProdutos = prod.Cod "
                    Sql &= "            and k1.Lote = k.Lote "
                    Sql &= "            and k1.CodEmpresas = k.CodEmpresas "
                    Sql &= "            and k1.TipoEstoque = k.TipoEstoque "
                    Sql &= "            and k1.Data <= CONVERT(datetime, ' " & DataCorrenteSistema.Replace("'", "''") & "', 103) "
                    Sql &= "            order by k1.Cod desc, k1.Data desc  ), 0)  as EstoqueAtual "

                    Sql &= " From TAB_Produtos prod "
                    Sql &= " Inner Join TAB_kardex k on k.CodProdutos = prod.Cod "
                    Sql &= " INNER JOIN TAB_ProdutosFornecedores pfor on pfor.CodClientes = " & Fornecedores(t) & " And pfor.CodProdutos = prod.Cod "
                    Sql &= " Where prod.Ativo = 1 "
                    Sql &= " and k.CodEmpresas = " & Empresas(i)
                    Sql &= " and k.TipoEstoque = 1 "

                    Dim DTNEO As DataTable = modiDB.GeraTabela(Sql, "tab")
                    If DTNEO IsNot Nothing Then
                        If DTNEO.Rows.Count > 0 Then
                            For Each row In DTNEO.Rows
                                clsItem.CodProdutos = row("Cod")
                                clsItem.CNPJEmpresa = row("CNPJEmpresa")
                                clsItem.DataEstoque = Format(CDate(DataCorrenteSistema), "yyyyMMdd")

                                ' Zero or negative balances are written as the literal "0,000".
                                If row("EstoqueAtual") > 0 Then
                                    clsItem.EstoqueAtual = Format(row("EstoqueAtual"), "0.000")
                                Else
                                    clsItem.EstoqueAtual = "0,000"
                                End If

                                clsEstoque.Estoque.ADD(clsItem)
                                clsItem = New clsSyngentaEstoque.cItens
                            Next
                        End If
                    End If
                Next
            Next
        End If
    End Sub
    ''' <summary>
    ''' Closing this form ends the whole application, not just the window.
    ''' </summary>
    Private Sub frmNeogrid_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        Application.Exit()
    End Sub
End Class
