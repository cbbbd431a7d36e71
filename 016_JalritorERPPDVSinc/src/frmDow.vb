Option Compare Text

Imports System.Data.SqlClient
Imports System.Globalization
Imports System.IO

''' <summary>
''' Dow export: once a day after HorarioSalvar (or for a typed period with Gerar) it writes, into
''' Diretorio, the ";"-separated sales (DOW_VENDAS_yyyyMMdd.txt) and stock (DOW_ESTOQUE_yyyyMMdd.txt)
''' of the products of the configured suppliers in the configured companies. When CodClientes is
''' filled, only the sales to those customers are sent.
''' </summary>
Public Class frmDow
    ''' <summary>
    ''' One MOD_Modulo instance supplies both the connection test and the Configuracao that every
    ''' run reads, and it is replaced after settings are saved and after each generation.
    ''' </summary>
    Private modi As New MOD_Modulo
    Private modiDB As New MOD_DB
    ''' <summary>
    ''' Holds the text of the last check or run, which the caller inspects with InStr for "Erro" to
    ''' choose between the red status and the success path.
    ''' </summary>
    Private mensagem As String

    Private Sub frmDow_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' If the connection check returns any text, the timer is never enabled, so nothing is
        ' generated until the form is loaded again.
        mensagem = modi.TestaConexoes(True, False, False)
        If mensagem <> String.Empty Then
            msn.Text = mensagem
            msn.ForeColor = Color.Red
        Else
            tmrDow.Enabled = True
            ' 600000 ms is ten minutes, so the scheduled time is checked about six times an hour.
            tmrDow.Interval = 600000
            msn.Text = "Em Operação."
            msn.ForeColor = Color.Green
        End If
    End Sub

    Private Sub frmDow_Resize(sender As Object, e As EventArgs) Handles Me.Resize
        NotifyIcon1.Visible = True
        NotifyIcon1.Text = Text
        NotifyIcon1.BalloonTipTitle = Text
        NotifyIcon1.BalloonTipText = Text
        ' Minimising hides the window and leaves only the tray icon, which the double-click
        ' handler below uses to bring the form back.
        If WindowState = FormWindowState.Minimized Then Hide()
    End Sub

    Private Sub frmDow_MouseDoubleClick(sender As Object, e As MouseEventArgs) Handles NotifyIcon1.DoubleClick
        If WindowState = FormWindowState.Minimized Then Show()
        NotifyIcon1.Visible = False
        Me.WindowState = FormWindowState.Normal
        Me.ShowInTaskbar = True
    End Sub

    Private Sub frmDow_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        ' Application.Exit ends the whole program, so closing this form also stops the
        ' timer-driven export.
        Application.Exit()
    End Sub

    Private Sub picConfiguracao_Click(sender As Object, e As EventArgs) Handles picConfiguracao.Click
        ' The timer's state is saved and restored so no scheduled run starts while the settings
        ' dialog is open.
        Dim timerAtivo As Boolean = tmrDow.Enabled
        tmrDow.Enabled = False
        Dim modiForm As New frmConfiguracoes
        If modiForm.ShowDialog = DialogResult.OK Then
            ' A new MOD_Modulo is built on OK, as GerarArquivos does after saving, so later runs
            ' read Configuracao through a fresh instance.
            modi = New MOD_Modulo
        End If
        modiForm.Dispose()
        tmrDow.Enabled = timerAtivo
    End Sub

    Private Sub btnGerar_Click(sender As Object, e As EventArgs) Handles btnGerar.Click
        ' The timer is turned back on only after a successful generation, so a rejected date or a
        ' failed run leaves it off.
        tmrDow.Enabled = False
        For Each txt In {txtDataInicial, txtDataFinal}
            mensagem = modi.ValidaData(txt.Text)
            ' ValidaData reports a problem by returning text that contains "Erro"; any other text
            ' is treated as valid.
            If InStr(mensagem, "Erro") > 0 Then
                MsgBox(mensagem)
                Exit Sub
            End If
        Next

        mensagem = GerarArquivos(LeData(txtDataInicial.Text), LeData(txtDataFinal.Text))
        If InStr(mensagem, "Erro") > 0 Then
            msn.Text = mensagem
            msn.ForeColor = Color.Red
        Else
            MsgBox("Arquivos Gerados com Sucesso!")
            tmrDow.Enabled = True
        End If
    End Sub

    Private Sub tmrDow_Tick(sender As Object, e As EventArgs) Handles tmrDow.Tick
        tmrDow.Enabled = False
        ' "HH:mm" is zero-padded 24-hour time, so the string comparison orders times correctly: at
        ' 18:05 with HorarioSalvar 18:00 the test passes, while at exactly 18:00 it waits for a
        ' later tick. Once a run succeeds, DataUltimaGeracao is today, which blocks the rest of
        ' the day.
        If Format(Now, "HH:mm") > Format(CDate(modi.Configuracao.HorarioSalvar), "HH:mm") And Today > modi.Configuracao.DataUltimaGeracao Then
            mensagem = GerarArquivos(Today, Today)
            If InStr(mensagem, "Erro") > 0 Then
                msn.Text = mensagem
                msn.ForeColor = Color.Red
                Exit Sub
            End If
        End If
        tmrDow.Enabled = True
    End Sub

    Private Shared Function LeData(texto As String) As Date
        ' Only these layouts are accepted: "5/3/2024" matches d/M/yyyy, and a two-digit year goes
        ' through the invariant calendar's two-digit-year rule. Any other text throws a
        ' FormatException.
        Return Date.ParseExact(texto, {"dd/MM/yyyy", "d/M/yyyy", "dd/MM/yy"}, CultureInfo.InvariantCulture, DateTimeStyles.None)
    End Function

    ''' <summary>
    ''' Reads both files' lines first and writes them only when every query succeeded, then stores
    ''' today as the last generation date.
    ''' </summary>
    Public Function GerarArquivos(dataInicial As Date, dataFinal As Date) As String
        mensagem = modi.TestaConexoes(True, False, False)
        If mensagem <> String.Empty Then
            Return mensagem
        End If

        ' The header is the first element of each list, so a run that finds no rows still writes a
        ' file that holds only its header.
        Dim vendas As New List(Of String) From {"CNPJ_DISTRIBUIDOR;DATA;NOTA;CPF_CNPJ_CLIENTE;CLIENTE;CIDADE;UF;PRODUTO;DESCRICAO;QUANTIDADE;VALOR_TOTAL"}
        Dim estoques As New List(Of String) From {"CNPJ_DISTRIBUIDOR;DATA;PRODUTO;DESCRICAO;LOTE;QUANTIDADE"}
        Try
            ' Every company is combined with every supplier. With "1|3" and "10|20", four pairs of
            ' sales and stock queries run. An empty or non-numeric code makes CInt throw, and the
            ' catch turns that into an "Erro:" message.
            For Each codEmpresa In modi.Configuracao.CodEmpresas.Split("|"c)
                For Each codFornecedor In modi.Configuracao.CodFornecedores.Split("|"c)
                    vendas.AddRange(LinhasVendas(CInt(codEmpresa), CInt(codFornecedor), dataInicial, dataFinal))
                    estoques.AddRange(LinhasEstoque(CInt(codEmpresa), CInt(codFornecedor), dataFinal))
                Next
            Next
        Catch ex As Exception
            ' Returning here, before the writes, leaves earlier files untouched when any query in
            ' the loop fails.
            Return "Erro: Fora de Operacao. " & vbNewLine & ex.Message.ToString
        End Try

        ' Diretorio is joined by plain concatenation, so it must end with a path separator. The
        ' name takes the final date, so two runs ending on the same day overwrite each other.
        File.WriteAllLines(modi.Configuracao.Diretorio & "DOW_VENDAS_" & Format(dataFinal, "yyyyMMdd") & ".txt", vendas)
        File.WriteAllLines(modi.Configuracao.Diretorio & "DOW_ESTOQUE_" & Format(dataFinal, "yyyyMMdd") & ".txt", estoques)

        ' Today is stored even for a period typed into Gerar, so a manual run also skips that
        ' day's scheduled run.
        modi.Configuracao.DataUltimaGeracao = Today
        modi.SalvaConfiguracao(modi.Configuracao)
        modi = New MOD_Modulo
        Return ""
    End Function

    Private Shared Function Campo(valor As Object) As String
        ' A ";" inside a value would shift every following column, so it becomes a space. A DBNull
        ' value turns into an empty field.
        Return valor.ToString.Replace(";", " ").Trim
    End Function

    Private Shared Function Valor(numero As Object, casas As Integer) As String
        ' The invariant culture always gives a dot decimal separator: 2.5 with 3 places is
        ' "2.500", and 10 with 2 places is "10.00".
        Return CDec(numero).ToString("F" & casas, CultureInfo.InvariantCulture)
    End Function

    Private Function LinhasVendas(codEmpresa As Integer, codFornecedor As Integer, dataInicial As Date, dataFinal As Date) As List(Of String)
        Dim parametros As New List(Of SqlParameter) From {New SqlParameter("@CodFornecedor", codFornecedor), New SqlParameter("@CodEmpresa", codEmpresa),
            New SqlParameter("@DataInicial", SqlDbType.DateTime) With {.Value = dataInicial.Date}, New SqlParameter("@DataFinal", SqlDbType.DateTime) With {.Value = dataFinal.Date.AddDays(1)}}

        Dim sql As String = "Select isnull(emp.CNPJ, '') as CNPJEmpresa, nt.DataEmissao, nt.NumeroNota, "
        ' The CPF is used when it is filled, otherwise the CNPJ, so one column holds either
        ' document.
        sql &= " Case isnull(cli.CPF, '') When '' Then isnull(cli.CNPJ, '') Else cli.CPF End as CPFCNPJ, cli.Descricao as Cliente, "
        sql &= " isnull(cid.Descricao, '') as Cidade, isnull(cid.Estado, '') as UF, "
        ' The product code is Referencia when it is filled, otherwise the numeric Cod.
        ' LinhasEstoque uses the same expression so both files use the same product code.
        sql &= " Case isnull(prod.Referencia, '') When '' Then convert(varchar, prod.Cod) Else prod.Referencia End as Produto, prod.Descricao, "
        sql &= " it.QuantidadeLiquida, it.ValorTotal "
        sql &= " From TAB_Notas nt "
        sql &= " Inner Join TAB_Empresas emp on emp.Cod = nt.CodEmpresas "
        sql &= " Inner Join TAB_NotasItens it on it.CodNotas = nt.Cod "
        sql &= " Inner Join TAB_Produtos prod on prod.Cod = it.CodProdutos "
        sql &= " Inner Join TAB_ProdutosFornecedores prodF on prodF.CodProdutos = prod.Cod and prodF.CodClientes = @CodFornecedor "
        sql &= " Inner Join TAB_Clientes cli on cli.Cod = nt.CodClientes "
        sql &= " Left Join TAB_Cidades cid on cid.Cod = cli.CodCidades "
        sql &= " Where nt.Situacao = 'N' and nt.CodEmpresas = @CodEmpresa "
        sql &= " and nt.DataEmissao >= @DataInicial and nt.DataEmissao < @DataFinal "
        If Not String.IsNullOrWhiteSpace(modi.Configuracao.CodClientes) Then
            Dim codClientes As String() = modi.Configuracao.CodClientes.Split({","c, "|"c}, StringSplitOptions.RemoveEmptyEntries)
            For i As Integer = 0 To codClientes.Length - 1
                parametros.Add(New SqlParameter("@CodCliente" & i, CInt(codClientes(i))))
            Next
            ' Each code gets its own parameter, so "5,8" becomes "in (@CodCliente0,@CodCliente1)",
            ' with the index from Select matching the loop above.
            sql &= " and nt.CodClientes in (" & String.Join(",", codClientes.Select(Function(x, i) "@CodCliente" & i)) & ") "
        End If
        ' Rows come out ordered by issue date and invoice number inside each company/supplier
        ' pair. The file keeps the loop order of those pairs.
        sql &= " Order By nt.DataEmissao, nt.NumeroNota "

        Dim linhas As New List(Of String)
        For Each r As DataRow In modiDB.GeraTabela(sql, "tab", parametros.ToArray).Rows
            linhas.Add(String.Join(";", {modi.SomenteNumeros(r("CNPJEmpresa")), Format(CDate(r("DataEmissao")), "dd/MM/yyyy"), Campo(r("NumeroNota")),
                                         modi.SomenteNumeros(r("CPFCNPJ")), Campo(r("Cliente")), Campo(r("Cidade")), Campo(r("UF")),
                                         Campo(r("Produto")), Campo(r("Descricao")), Valor(r("QuantidadeLiquida"), 3), Valor(r("ValorTotal"), 2)}))
        Next
        Return linhas
    End Function

    Private Function LinhasEstoque(codEmpresa As Integer, codFornecedor As Integer, dataEstoque As Date) As List(Of String)
        Dim sql As String = "Select distinct isnull(emp.CNPJ, '') as CNPJEmpresa, "
        sql &= " Case isnull(prod.Referencia, '') When '' Then convert(varchar, prod.Cod) Else prod.Referencia End as Produto, prod.Descricao, isnull(k.Lote, '') as Lote, "
        ' The subquery returns the balance of the most recent Kardex row, by Cod and then Data,
        ' for the same product, lot, company and stock type before midnight after dataEstoque.
        ' That is the stock at the end of that day, and 0 when no such row exists.
        sql &= " Isnull((Select top(1) k1.EstoqueAtual From TAB_Kardex k1 "
        sql &= "   Where k1.CodProdutos = prod.Cod and k1.Lote = k.Lote and k1.CodEmpresas = k.CodEmpresas and k1.TipoEstoque = k.TipoEstoque "
        sql &= "   and k1.Data < @DataEstoque order by k1.Cod desc, k1.Data desc), 0) as EstoqueAtual "
        sql &= " From TAB_Produtos prod "
        sql &= " Inner Join TAB_Kardex k on k.CodProdutos = prod.Cod "
        sql &= " Inner Join TAB_Empresas emp on emp.Cod = k.CodEmpresas "
        sql &= " Inner Join TAB_ProdutosFornecedores prodF on prodF.CodProdutos = prod.Cod and prodF.CodClientes = @CodFornecedor "
        sql &= " Where prod.Ativo = 1 and k.CodEmpresas = @CodEmpresa and k.TipoEstoque = 1 "

        Dim linhas As New List(Of String)
        For Each r As DataRow In modiDB.GeraTabela(sql, "tab", New SqlParameter("@CodFornecedor", codFornecedor), New SqlParameter("@CodEmpresa", codEmpresa),
                                                   New SqlParameter("@DataEstoque", SqlDbType.DateTime) With {.Value = dataEstoque.Date.AddDays(1)}).Rows
            ' The date column is the requested day, not a date from the database, because the
            ' balance is computed for that day.
            linhas.Add(String.Join(";", {modi.SomenteNumeros(r("CNPJEmpresa")), Format(dataEstoque, "dd/MM/yyyy"), Campo(r("Produto")),
                                         Campo(r("Descricao")), Campo(r("Lote")), Valor(r("EstoqueAtual"), 3)}))
        Next
        Return linhas
    End Function

End Class
