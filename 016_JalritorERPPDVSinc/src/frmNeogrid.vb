' Runs a window that builds five kinds of text reports from the database: customers, salespeople,
' products, stock and sales. A timer starts a generation for the current day once the configured
' cutoff time has passed, and a button starts one for a typed date range. Both paths go through
' GerarArquivos. It tests the connection, calls the five GeraRelatorio methods to fill report
' objects from SQL queries, calls Gerar on each object, and then saves the next sequence number
' and the generation date. The form-level modi object holds the configuration every step reads,
' and it is replaced after each save or settings change. Option Compare Text makes this file's
' string comparisons case-insensitive, including the "Erro" checks and the "C" situation test.
Option Compare Text

Imports System.CodeDom
Imports Jalritor.Util
Imports Jalritor.Util.API.Modulos

Public Class frmNeogrid
    ''' <summary>
    ''' Source of every configuration value read here (directory, company and supplier codes,
    ''' sequence number, cutoff time, last generation date). It is replaced with a new instance
    ''' after each save and after the settings dialog returns OK.
    ''' </summary>
    Dim modi As New MOD_Modulo()
    Dim modiDB As New MOD_DB()
    Dim modiNeo As New MOD_Neogrid()
    ''' <summary>
    ''' Shared result of the last check. Callers treat any text containing "Erro" as a failure, and
    ''' an empty string from TestaConexoes or GerarArquivos as success.
    ''' </summary>
    Dim mensagem As String


    Private Sub frmNeogrid_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' The timer starts only if the connection test returns an empty message, so a failed test
        ' leaves the form showing the error and never generating automatically.
        mensagem = modi.TestaConexoes(True, False, False)
        If mensagem <> String.Empty Then
            msn.Text = mensagem
            msn.ForeColor = Color.Red
        Else
            tmrNeogrid.Enabled = True
            ' 600000 ms means a tick every ten minutes. Each tick decides on its own whether a run
            ' is due.
            tmrNeogrid.Interval = 600000
            msn.Text = "Em Operação."
            msn.ForeColor = Color.Green
        End If
    End Sub

    ''' <summary>
    ''' Turns the form into a tray icon on minimize. The icon is restored by the double-click
    ''' handler below.
    ''' </summary>
    Private Sub frmPrincipal_Resize(sender As Object, e As EventArgs) Handles Me.Resize
        NotifyIcon1.Visible = True
        NotifyIcon1.Text = Me.Text
        NotifyIcon1.BalloonTipTitle = Me.Text
        NotifyIcon1.BalloonTipText = Me.Text

        ' Hiding on minimize removes the window from view, and the tray icon set up above is then
        ' the only way back.
        If Me.WindowState = FormWindowState.Minimized Then
            Me.Hide()
        End If
    End Sub

    ''' <summary>
    ''' Reverses the minimize-to-tray step: the window is shown and set to Normal, and the tray icon
    ''' is hidden again.
    ''' </summary>
    Private Sub NotifyIcon1_MouseDoubleClick(sender As Object, e As MouseEventArgs) Handles NotifyIcon1.MouseDoubleClick
        If Me.WindowState = FormWindowState.Minimized Then
            Me.Show()
        End If
        NotifyIcon1.Visible = False
        Me.WindowState = FormWindowState.Normal
        Me.ShowInTaskbar = True
    End Sub

    Private Sub picConfiguracao_Click(sender As Object, e As EventArgs) Handles picConfiguracao.Click
        ' The timer state is saved and the timer stopped so no automatic run starts while the
        ' dialog is open. The same state is restored afterwards, whatever the dialog result.
        Dim TimerAtivo As Boolean = tmrNeogrid.Enabled
        tmrNeogrid.Enabled = False
        Dim frm As frmConfiguracoes
        If IsNothing(frm) Then
            frm = New frmConfiguracoes()
            If frm.ShowDialog() = Windows.Forms.DialogResult.OK Then
                ' After the settings are accepted, modi is replaced so that later reads go through
                ' a new MOD_Modulo, the same step GerarArquivos takes after saving.
                modi = New MOD_Modulo()
            End If
            frm.Dispose()
        End If
        tmrNeogrid.Enabled = TimerAtivo

    End Sub

    ''' <summary>
    ''' Manual generation for the range typed in the two date boxes. Both dates must be present and
    ''' pass ValidaData before any report is built.
    ''' </summary>
    Private Sub btnGerar_Click(sender As Object, e As EventArgs) Handles btnGerar.Click
        ' Stopped so an automatic run cannot start during the manual one. It is switched back on
        ' only after a successful generation.
        tmrNeogrid.Enabled = False

        If (txtDataInicial.Text <> "") Then
            mensagem = modi.ValidaData(txtDataInicial.Text)
            ' The validation result counts as a failure when it contains "Erro" anywhere, in any
            ' letter case. The message is shown and nothing is generated.
            If (InStr(mensagem, "Erro", CompareMethod.Text) > 0) Then
                MsgBox(mensagem)
                Exit Sub
            End If
        Else
            MsgBox("Erro: Para gerar é necessário informar a data inicial. Verifique")
            Exit Sub
        End If

        If (txtDataFinal.Text <> "") Then
            mensagem = modi.ValidaData(txtDataFinal.Text)
            If (InStr(mensagem, "Erro", CompareMethod.Text) > 0) Then
                MsgBox(mensagem)
                Exit Sub
            End If
        Else
            MsgBox("Erro: Para gerar é necessário informar a data final. Verifique")
            Exit Sub
        End If

        ' True makes every report use the typed date range instead of today's date.
        mensagem = GerarArquivos(True)
        If (InStr(mensagem, "Erro", CompareMethod.Text) > 0) Then
            msn.Text = mensagem
            msn.ForeColor = Color.Red
        Else
            MsgBox("Arquivos Gerados com Sucesso!")
            tmrNeogrid.Enabled = True
        End If
    End Sub

    Private Sub tmrNeogrid_Tick(sender As Object, e As EventArgs) Handles tmrNeogrid.Tick
        ' Disabled for the whole tick. It is re-enabled at the end only when no error occurred.
        tmrNeogrid.Enabled = False

        Dim HoraCorte As String
        Dim DtUltimaGeracao As Date

        ' HorarioSalvar is passed through CDate below, so it must be text CDate can read as a
        ' time.
        HoraCorte = modi.Configuracao.HorarioSalvar
        DtUltimaGeracao = modi.Configuracao.DataUltimaGeracao

        ' Both times are zero-padded 24-hour "HH:mm" strings, so text order equals time order.
        ' With a cutoff of "18:00", a tick at "18:05" passes and one at "17:59" does not. The
        ' comparison is strict, so a tick within the cutoff minute itself does not pass. The date
        ' test compares today at midnight with the saved last date. Once a run saves today's date,
        ' later ticks that day fail this test.
        If (Format(Now, "HH:mm") > Format(CDate(HoraCorte), "HH:mm")) And
            (CDate(Format(Now, "dd/MM/yyyy")) > DtUltimaGeracao) Then

            ' False makes every report cover only notes issued today.
            mensagem = GerarArquivos(False)
            If (InStr(mensagem, "Erro", CompareMethod.Text) > 0) Then
                msn.Text = mensagem
                msn.ForeColor = Color.Red
                Exit Sub
            End If
        End If

        tmrNeogrid.Enabled = True
    End Sub

    ''' <summary>
    ''' Builds all five reports and then writes them, returning "" on success or a message starting
    ''' with "Erro". The sequence number and date are saved only when the build phase succeeds.
    ''' </summary>
    Private Function GerarArquivos(GeraManual As Boolean) As String
        ' The connection is tested again here because both the timer and the button can reach this
        ' method long after the form was loaded.
        mensagem = modi.TestaConexoes(True, False, False)
        If mensagem <> String.Empty Then
            Return mensagem
        End If

        Dim ClsClientes As New clsNeogridClientes()
        Dim ClsVendedores As New clsNeogridVendedores()
        Dim ClsProdutos As New clsNeogridProdutos()
        Dim ClsEstoques As New clsNeogridEstoques()
        Dim ClsVendas As New clsNeogridVendas()
        Dim SequenciaArquivo As String

        ' The configured number is padded to ten digits, so 42 becomes "0000000042". All five
        ' report types of one run carry this same value as NumeroRelatorio.
        SequenciaArquivo = Format(CInt(modi.Configuracao.SeqArquivo), "0000000000")
        ' Build phase: only queries and in-memory report objects. A failure here returns before
        ' the configuration is touched, so the next attempt reuses the same sequence number.
        Try
            GeraRelatorioClientes(ClsClientes, GeraManual, SequenciaArquivo)
            GeraRelatorioVendedores(ClsVendedores, GeraManual, SequenciaArquivo)
            GeraRelatorioProdutos(ClsProdutos, GeraManual, SequenciaArquivo)
            GeraRelatorioEstoques(ClsEstoques, GeraManual, SequenciaArquivo)
            GeraRelatorioVendas(ClsVendas, GeraManual, SequenciaArquivo)
        Catch ex As Exception
            Return "Erro: Fora de Operacao. " & vbNewLine & ex.Message.ToString()
        End Try

        Try
            ' Write phase, in a fixed order of customers, salespeople, products, stock and sales.
            ' An exception partway leaves the earlier reports already generated.
            ClsClientes.Gerar()
            ClsVendedores.Gerar()
            ClsProdutos.Gerar()
            ClsEstoques.Gerar()
            ClsVendas.Gerar()
        Catch ex As Exception
            ' Some files of this run may already exist, so their number is not reused.
            modi.Configuracao.SeqArquivo = CInt(SequenciaArquivo) + 1
            modi.SalvaConfiguracao(modi.Configuracao)
            modi = New MOD_Modulo()
            Return "Erro: Fora de Operacao. " & vbNewLine & ex.Message.ToString()
        End Try

        ' The date is saved only after all five Gerar calls. The next run uses SeqArquivo + 1, e.g. 42 becomes
        ' 43.
        modi.Configuracao.DataUltimaGeracao = Format(Now, "dd/MM/yyyy")
        modi.Configuracao.SeqArquivo = CInt(SequenciaArquivo) + 1
        modi.SalvaConfiguracao(modi.Configuracao)
        ' The saved configuration is followed by a fresh MOD_Modulo, as in the error path above.
        modi = New MOD_Modulo()

        ' The empty string is what callers read as success, since it contains no "Erro".
        Return ""

    End Function

    ''' <summary>
    ''' Creates one customer report header for each pair of company code and supplier code. Each
    ''' header lists the customers that appear on qualifying notes carrying at least one product of
    ''' that supplier.
    ''' </summary>
    Private Sub GeraRelatorioClientes(ByRef clsClientes As clsNeogridClientes, GeraManual As Boolean, SequenciaArquivo As String)
        ' Both lists come from pipe-separated configuration text. "1|3" gives the codes "1" and
        ' "3", so two companies and two suppliers produce four headers.
        Dim vtEmpresas() As String = modi.Configuracao.CodEmpresas.Split("|")
        Dim vtFornecedores() As String = modi.Configuracao.CodFornecedores.Split("|")

        Dim Sql As String
        Dim CNPJEmissor As String
        Dim Sequencia As String

        For i As Integer = 0 To vtEmpresas.Length - 1
            ' Looks up the company's CNPJ by its Cod in TAB_Empresas, keeps only the digits, and
            ' passes the result through RetornaBranco. The same value goes into the file name and
            ' the header.
            CNPJEmissor = modiDB.RetornaBranco(modi.SomenteNumeros(modiDB.PegaCampo("TAB_Empresas", "CNPJ", vtEmpresas(i), "", "", "Cod")))

            For j As Integer = 0 To vtFornecedores.Length - 1
                ' The supplier's one-based position as two digits: the third supplier gives "03".
                ' It keeps file names apart when several are created in the same minute.
                Sequencia = Format(CInt(j + 1), "00")

                Dim Cabecalho As New clsNeogridClientes.cCabecalho
                ' The path is the configured directory, then "RELCLI_", the company CNPJ, "_", a
                ' yyyyMMddHHmm timestamp, the two-digit supplier index and ".txt". Diretorio must
                ' therefore already end with a path separator.
                Cabecalho.Arquivo = modi.Configuracao.Diretorio & "RELCLI_" & CNPJEmissor & "_" & Format(Now, "yyyyMMddHHmm") & Sequencia & ".txt"
                Cabecalho.TipoRegistro = "01"
                Cabecalho.Identificacao = "RELCLI"
                Cabecalho.Versao = "050"
                Cabecalho.NumeroRelatorio = SequenciaArquivo
                Cabecalho.DataHoraEmissao = Format(Now, "yyyyMMddHHmm")
                Cabecalho.CNPJEmissor = CNPJEmissor
                ' The customer, salesperson and product reports use this fixed recipient value.
                ' The stock and sales reports use the supplier's CNPJ instead.
                Cabecalho.CNPJDestinatario = "03887830009046"

                'Clientes
                Sql = " Select Case isnull(cli.CPF, '') When '' "
                ' The customer code is the CPF when one is present, and the CNPJ when the CPF is
                ' null or empty.
                Sql += "            Then isnull(cli.CNPJ, '') "
                Sql += "            Else isnull(cli.CPF, '') "
                Sql += " End CPFCNPJ, "
                Sql += " cli.CEP, "
                Sql += " cid.Estado, "
                Sql += " cid.Descricao as Cidade, "
                Sql += " cli.Endereco, "
                Sql += " cli.Bairro, "
                Sql += " cli.Descricao as Cliente, "
                ' Top 1 has no ORDER BY, so which phone is taken for a customer with several
                ' phones is up to the database. With no phone the value is ''.
                Sql += " isnull((Select Top 1 tel.descricao From TAB_Telefones tel Where tel.CodCadastro = cli.Cod), '') as Telefone, "
                Sql += " isnull(cli.Contato, '') as Contato, "
                Sql += " isnull(ati.Descricao, '') as Atividade "
                Sql += " From TAB_Clientes cli "
                Sql += " Inner Join TAB_Cidades cid on cid.Cod = cli.CodCidades "
                Sql += " Left Join TAB_ClientesAtividades ati on ati.Cod = cli.CodAtividades "
                ' A customer qualifies through a note with Situacao 'N', Tipo 1 and Modelo '55',
                ' whose nature is a sale, a return or a bonus, and that has an item of the current
                ' supplier. DISTINCT removes repeats from notes with several such items.
                Sql += " Where cli.Cod In ( Select distinct nt.CodClientes "
                Sql += "                        From TAB_Notas nt "
                Sql += "                        Inner Join TAB_NaturezaOperacao nat On nat.Cod = nt.CodNaturezaOperacao "
                Sql += "                        Inner Join TAB_NotasItens it On it.CodNotas = nt.Cod "
                Sql += "                        Inner Join TAB_ProdutosFornecedores prodfor On prodfor.CodProdutos =  it.CodProdutos "
                Sql += "                        Where nt.Situacao = 'N' "
                Sql += "                        and nt.Tipo = 1 "
                Sql += "                        and nt.Modelo = '55' "
                Sql += "                        and (nat.VendaMercadorias = 1 or nat.DevolucaoNotaOrigem = 1 or nat.Bonificacao = 1) "
                ' The supplier code goes into the SQL text as is, so it must be a plain numeric
                ' code.
                Sql += "                        and prodfor.CodClientes = " & vtFornecedores(j)

                If GeraManual = True Then
                    ' Style 103 makes SQL Server read the dd/MM/yyyy text as day/month/year. Both
                    ' ends of the range are inclusive.
                    Sql += "                    and convert(date, nt.DataEmissao, 103) >= convert(date, '" & Format(CDate(txtDataInicial.Text), "dd/MM/yyyy") & "', 103) "
                    Sql += "                    and convert(date, nt.DataEmissao, 103) <= convert(date, '" & Format(CDate(txtDataFinal.Text), "dd/MM/yyyy") & "', 103) "
                Else
                    ' In automatic mode only notes whose emission date is today are considered.
                    Sql += "                    and convert(date, nt.DataEmissao, 103) = convert(date, '" & Format(Now, "dd/MM/yyyy") & "', 103) "
                End If

                Sql += " )"

                ' When GeraTabela returns Nothing or no rows, the header below is still added with
                ' an empty customer list.
                Dim tab = modiDB.GeraTabela(Sql, "tab")
                If tab IsNot Nothing Then
                    If tab.Rows.Count > 0 Then
                        For Each dr In tab.Rows
                            Dim Clientes As New clsNeogridClientes.cClientes()
                            Clientes.TipoRegistro = "02"
                            Clientes.CodigoCliente = modi.SomenteNumeros(dr.Item("CPFCNPJ"))
                            Clientes.CEP = modi.SomenteNumeros(dr.Item("CEP"))
                            Clientes.UF = dr.Item("Estado")
                            Clientes.Cidade = dr.Item("Cidade")
                            Clientes.Endereco = dr.Item("Endereco")
                            Clientes.Bairro = dr.Item("Bairro")
                            Clientes.NomeCliente = modi.TirarAcento(dr.Item("Cliente"))
                            ' Maps the customer's activity description to a segment code. A
                            ' customer with no activity passes '' because of the isnull in the
                            ' query.
                            Clientes.CodigoSegmentoCliente = modiNeo.RetornaSegmentoCliente(dr.Item("Atividade"))
                            Clientes.FrequenciaVisita = "04" 'Qtd de semanas que o representante visita o cliente
                            Clientes.Telefone = dr.Item("Telefone")
                            Clientes.Contato = modi.TirarAcento(dr.Item("Contato"))
                            Cabecalho.Clientes.ADD(Clientes)
                        Next

                    End If
                End If
                ' Added for every pair, even with no rows, so each company and supplier pair
                ' yields a header in the report object.
                clsClientes.Cabecalho.Add(Cabecalho)

            Next
        Next
    End Sub

    ''' <summary>
    ''' Creates one salesperson report per company, not per supplier. The date mode does not change
    ''' its content: every active employee of the company is listed.
    ''' </summary>
    Private Sub GeraRelatorioVendedores(ByRef clsVendedores As clsNeogridVendedores, GeraManual As Boolean, SequenciaArquivo As String)
        Dim vtEmpresas() As String = modi.Configuracao.CodEmpresas.Split("|")

        Dim Sql As String
        Dim CNPJEmissor As String

        ' Split always returns at least one element, so this check always passes. An empty
        ' CodEmpresas gives one empty company code.
        If vtEmpresas.Length > 0 Then

            For a As Integer = 0 To vtEmpresas.Length - 1
                CNPJEmissor = modiDB.RetornaBranco(modi.SomenteNumeros(modiDB.PegaCampo("TAB_Empresas", "CNPJ", vtEmpresas(a), "", "", "Cod")))

                Dim Cabecalho As New clsNeogridVendedores.cCabecalho
                ' The suffix is always "01" because this report has no supplier loop.
                Cabecalho.Arquivo = modi.Configuracao.Diretorio & "RELVEN_" & CNPJEmissor & "_" & Format(Now, "yyyyMMddHHmm") & "01.txt"
                Cabecalho.TipoRegistro = "01"
                Cabecalho.Identificacao = "RELVEN"
                Cabecalho.Versao = "050"
                Cabecalho.NumeroRelatorio = SequenciaArquivo
                Cabecalho.DataHoraEmissao = Format(Now, "yyyyMMddHHmm")
                Cabecalho.CNPJEmissor = CNPJEmissor
                Cabecalho.CNPJDestinatario = "03887830009046"

                'Vendedor
                Sql = " Select fun.descricao As Vendedor, "
                ' The salesperson code is the employee's CEP column when it is filled, and the
                ' employee's Cod otherwise.
                Sql += " Case isnull(fun.CEP, '') When '' "
                Sql += "        Then fun.Cod "
                Sql += "        Else fun.CEP "
                Sql += " End CodVendedor, "
                ' The manager is the employee referenced by CodFuncionarios. With none, the name
                ' is '' and the code is 0.
                Sql += " isnull((Select fun1.Descricao From TAB_Funcionarios fun1 Where fun1.cod = fun.CodFuncionarios), '') as Gerente, "
                Sql += " isnull(fun.CodFuncionarios, 0) As CodGerente "
                Sql += " From TAB_Funcionarios fun "
                Sql += " Where fun.Ativo = 1 "
                ' Employees whose CodEmpresas is null or 0 match every company, so they appear in
                ' each company's report.
                Sql += " and (isnull(fun.CodEmpresas, 0) = 0 or fun.CodEmpresas = " & vtEmpresas(a) & ") "

                Dim tab = modiDB.GeraTabela(Sql, "tab")
                If tab IsNot Nothing Then
                    If tab.Rows.Count > 0 Then
                        For Each dr In tab.Rows
                            Dim Vendedores As New clsNeogridVendedores.cVendedores()
                            Vendedores.TipoRegisto = "02"
                            Vendedores.NomeVendedor = dr.Item("Vendedor")
                            Vendedores.CodVendedor = dr.Item("CodVendedor")
                            ' The same manager name and code fill both the supervisor fields and
                            ' the manager fields.
                            Vendedores.NomeSupervisor = dr.Item("Gerente")
                            Vendedores.CodSupervisor = dr.Item("CodGerente")
                            Vendedores.NomeGerente = dr.Item("Gerente")
                            Vendedores.CodGerente = dr.Item("CodGerente")
                            ' Every row is status "A" because the query selects only employees
                            ' with Ativo = 1.
                            Vendedores.Status = "A"
                            ' The separation date is set to today's date on every row.
                            Vendedores.DataDesligamento = Format(Now, "yyyyMMdd")
                            Cabecalho.Vendedores.ADD(Vendedores)
                        Next

                    End If
                End If
                clsVendedores.Cabecalho.Add(Cabecalho)

            Next
        End If
    End Sub

    ''' <summary>
    ''' Creates one product report per company and supplier. It lists products sold in the period
    ''' with an item of that supplier, together with barcode, configured price and status.
    ''' </summary>
    Private Sub GeraRelatorioProdutos(ByRef clsProdutos As clsNeogridProdutos, GeraManual As Boolean, SequenciaArquivo As String)
        Dim vtEmpresas() As String = modi.Configuracao.CodEmpresas.Split("|")
        Dim vtFornecedores() As String = modi.Configuracao.CodFornecedores.Split("|")

        Dim Sql As String
        Dim CNPJEmissor As String
        Dim Sequencia As String

        If vtEmpresas.Length > 0 Then
            For a As Integer = 0 To vtEmpresas.Length - 1
                CNPJEmissor = modiDB.RetornaBranco(modi.SomenteNumeros(modiDB.PegaCampo("TAB_Empresas", "CNPJ", vtEmpresas(a), "", "", "Cod")))

                For b As Integer = 0 To vtFornecedores.Length - 1
                    Sequencia = Format(CInt(b + 1), "00")

                    Dim Cabecalho As New clsNeogridProdutos.cCabecalho
                    Cabecalho.Arquivo = modi.Configuracao.Diretorio & "RELPRO_" & CNPJEmissor & "_" & Format(Now, "yyyyMMddHHmm") & Sequencia & ".txt"
                    Cabecalho.TipoRegistro = "01"
                    Cabecalho.Identificacao = "RELPRO"
                    ' Product and sales headers use version "051"; the other three reports use
                    ' "050".
                    Cabecalho.Versao = "051"
                    Cabecalho.NumeroRelatorio = SequenciaArquivo
                    Cabecalho.DataHoraEmissao = Format(Now, "yyyyMMddHHmm")
                    Cabecalho.CNPJEmissor = CNPJEmissor
                    Cabecalho.CNPJDestinatario = "03887830009046"

                    'Produtos
                    Sql = "Select cli.CNPJ As CNPJFornecedor, "
                    ' One row per combination of supplier link, type-0 barcode and price row. A
                    ' product with several of any of these appears more than once.
                    Sql += " prod.Cod, "
                    Sql += " prod.Descricao, "
                    Sql += " isnull(prod.QuantidadeProdutosEmbalagem, 0) as QuantidadeProdutosEmbalagem, "
                    Sql += " br.CodigoBarra As CodBarras, "
                    Sql += " pr.Preco As Preco, "
                    ' Inactive products (Ativo = 0) get status '02' and all others '01'.
                    Sql += " Case prod.Ativo When 0 "
                    Sql += "    Then '02' "
                    Sql += "    Else '01' "
                    Sql += " End Status "
                    Sql += " From TAB_Produtos prod "
                    Sql += " Inner Join TAB_ProdutosFornecedores prodFor on prodFor.CodProdutos = prod.cod "
                    ' cli is the supplier's record reached through TAB_ProdutosFornecedores. It
                    ' supplies the CNPJFornecedor column. This outer join is not limited to the
                    ' current supplier code.
                    Sql += " Inner Join TAB_Clientes cli on cli.Cod = prodFor.CodClientes "
                    Sql += " Left Join TAB_ProdutosCodigoBarra br on br.CodProdutos = prod.Cod "
                    Sql += " Left Join TAB_ProdutosPrecos pr on pr.CodProdutos = prod.Cod "
                    ' These conditions apply to the left-joined tables, so a product without a
                    ' type-0 barcode, or without a price in the configured price table, is left
                    ' out altogether.
                    Sql += " Where br.Tipo = 0 "
                    Sql += " and pr.CodProdutosPrecosTipos = " + modi.Configuracao.CodTabelaPrecos
                    ' A product qualifies through the same note rules the customer report uses:
                    ' situation 'N', type 1, model '55', a sale, return or bonus nature, the
                    ' current supplier and the period.
                    Sql += " and prod.Cod in (Select distinct it.CodProdutos "
                    Sql += "                         From TAB_Notas nt "
                    Sql += "                         Inner Join TAB_NaturezaOperacao nat on nat.Cod = nt.CodNaturezaOperacao "
                    Sql += "                         Inner Join TAB_NotasItens it on it.CodNotas = nt.Cod "
                    Sql += "                         Inner Join TAB_ProdutosFornecedores prodfor on prodfor.CodProdutos =  it.CodProdutos "
                    Sql += "                         Where nt.Situacao = 'N' "
                    Sql += "                         and nt.Tipo = 1 "
                    Sql += "                         and nt.Modelo = '55' "
                    Sql += "                         and (nat.VendaMercadorias = 1 or nat.DevolucaoNotaOrigem = 1 or nat.Bonificacao = 1) "
                    Sql += "                         and prodfor.CodClientes = " & vtFornecedores(b)

                    If GeraManual = True Then
                        Sql += "                     and Convert(Date, nt.DataEmissao, 103) >= convert(Date, '" & Format(CDate(txtDataInicial.Text), "dd/MM/yyyy") & "', 103) "
                        Sql += "                     and Convert(Date, nt.DataEmissao, 103) <= convert(Date, '" & Format(CDate(txtDataFinal.Text), "dd/MM/yyyy") & "', 103) "
                    Else
                        Sql += "                     and Convert(Date, nt.DataEmissao, 103) = Convert(Date, '" & Format(Now, "dd/MM/yyyy") & "', 103) "
                    End If

                    Sql += " ) "

                    Dim tab = modiDB.GeraTabela(Sql, "tab")
                    If tab IsNot Nothing Then
                        If tab.Rows.Count > 0 Then
                            For Each dr In tab.Rows
                                Dim Produtos As New clsNeogridProdutos.cProdutos()
                                Produtos.TipoRegisto = "02"
                                Produtos.CNPJFornecedor = modi.SomenteNumeros(dr.Item("CNPJFornecedor"))
                                Produtos.CodProduto = dr.Item("Cod")
                                Produtos.CodBarras = dr.Item("CodBarras")
                                Produtos.TipoItem = "01"
                                ' The pack quantity is formatted with five decimals, and the price
                                ' below with two. Each text is then passed through modiDB.Ponto
                                ' before it is stored.
                                Produtos.QuantidadeEmbalagem = modiDB.Ponto(Format(dr.Item("QuantidadeProdutosEmbalagem"), "###,##0.00000"))
                                Produtos.PrecoUnidade = modiDB.Ponto(Format(dr.Item("Preco"), "###,##0.00"))
                                Produtos.DescricaoInterna = modi.TirarAcento(dr.Item("Descricao"))
                                Produtos.Status = dr.Item("Status")
                                Cabecalho.Produtos.ADD(Produtos)
                            Next
                        End If
                    End If
                    clsProdutos.Cabecalho.Add(Cabecalho)
                Next
            Next
        End If
    End Sub

    ''' <summary>
    ''' Creates one stock report per company and supplier, covering every active product linked to
    ''' the supplier whether or not it was sold in the period.
    ''' </summary>
    Private Sub GeraRelatorioEstoques(ByRef clsEstoques As clsNeogridEstoques, GeraManual As Boolean, SequenciaArquivo As String)
        Dim vtEmpresas() As String = modi.Configuracao.CodEmpresas.Split("|")
        Dim vtFornecedores() As String = modi.Configuracao.CodFornecedores.Split("|")

        Dim Sql As String
        Dim CNPJEmissor As String
        Dim Sequencia As String

        If vtEmpresas.Length > 0 Then
            For a As Integer = 0 To vtEmpresas.Length - 1
                CNPJEmissor = modiDB.RetornaBranco(modi.SomenteNumeros(modiDB.PegaCampo("TAB_Empresas", "CNPJ", vtEmpresas(a), "", "", "Cod")))

                For b As Integer = 0 To vtFornecedores.Length - 1
                    Sequencia = Format(CInt(b + 1), "00")

                    Dim Cabecalho As New clsNeogridEstoques.cCabecalho
                    Cabecalho.Arquivo = modi.Configuracao.Diretorio & "RELEST_" & CNPJEmissor & "_" & Format(Now, "yyyyMMddHHmm") & Sequencia & ".txt"
                    Cabecalho.TipoRegisto = "01"
                    Cabecalho.Identificacao = "RELEST"
                    Cabecalho.Versao = "050"
                    Cabecalho.NumeroRelatorio = SequenciaArquivo
                    Cabecalho.DataHoraEmissao = Format(Now, "yyyyMMddHHmm")

                    ' The header states the reported period: the typed range in manual mode, and
                    ' today as both start and end otherwise.
                    If GeraManual = True Then
                        Cabecalho.DataInicial = Format(CDate(txtDataInicial.Text), "yyyyMMdd")
                        Cabecalho.DataFinal = Format(CDate(txtDataFinal.Text), "yyyyMMdd")
                    Else
                        Cabecalho.DataInicial = Format(Now, "yyyyMMdd")
                        Cabecalho.DataFinal = Format(Now, "yyyyMMdd")
                    End If

                    Cabecalho.CNPJEmissor = CNPJEmissor
                    ' The recipient here is the supplier's own CNPJ, read from TAB_Clientes by the
                    ' supplier code.
                    Cabecalho.CNPJDestinatario = modiDB.RetornaBranco(modi.SomenteNumeros(modiDB.PegaCampo("TAB_Clientes", "CNPJ", vtFornecedores(b), "", "", "Cod")))

                    'Estoques
                    Sql = "Select prod.Cod, "

                    ' In manual mode the stock is the EstoqueAtual of one kardex entry for this
                    ' company with TipoEstoque 1, dated on or before the end date. With no entry
                    ' the value is 0.
                    If GeraManual Then
                        Sql += " isnull((Select top(1) k1.EstoqueAtual "
                        Sql += "            From TAB_Kardex k1 "
                        Sql += "            Where k1.CodProdutos = prod.Cod "
                        Sql += "            and k1.CodEmpresas = " & vtEmpresas(a)
                        Sql += "            and k1.TipoEstoque = 1 "
                        Sql += "            and k1.Data <= CONVERT(datetime, '" & Format(CDate(txtDataFinal.Text), "dd/MM/yyyy") & "', 103) "
                        ' Ordering by Cod first means the entry with the highest Cod wins, even if
                        ' another entry has a later Data.
                        Sql += "            order by k1.Cod desc, k1.Data desc  "
                        Sql += " ), 0) as Estoque "
                    Else
                        ' In automatic mode the stock expression comes from SQLEstoqueAtual, given
                        ' the company code, 1 and the outer column "prod.cod".
                        Sql += modi.SQLEstoqueAtual(vtEmpresas(a), 1, "prod.cod", "", "") & " as Estoque "
                    End If

                    Sql += " From TAB_Produtos prod "
                    Sql += " Inner Join TAB_ProdutosFornecedores prodFor on prodFor.CodProdutos = prod.cod "
                    ' No sales filter: every product linked to this supplier with Ativo = 1 is
                    ' listed.
                    Sql += " Where prodFor.CodClientes = " & vtFornecedores(b)
                    Sql += " and prod.Ativo = 1 "

                    Dim tab = modiDB.GeraTabela(Sql, "tab")
                    If tab IsNot Nothing Then
                        If tab.Rows.Count > 0 Then
                            For Each dr In tab.Rows
                                Dim Estoques As New clsNeogridEstoques.cEstoques()
                                Estoques.TipoRegistro = "02"

                                If GeraManual Then
                                    ' The end date text has no time, so CDate gives midnight and
                                    ' the value ends in "0000".
                                    Estoques.DataHoraEstoque = Format(CDate(txtDataFinal.Text), "yyyyMMddHHmm")
                                Else
                                    Estoques.DataHoraEstoque = Format(Now, "yyyyMMddHHmm")
                                End If

                                Estoques.CodProduto = dr.Item("Cod")
                                Estoques.QuantidadeEstoque = modiDB.Ponto(Format(dr.Item("Estoque"), "###,##0.00"))
                                ' The in-transit quantity is always reported as zero.
                                Estoques.QuantidadeTransito = "0.00"
                                Cabecalho.Estoques.Add(Estoques)
                            Next

                        End If
                    End If
                    clsEstoques.Cabecalho.Add(Cabecalho)

                Next
            Next
        End If
    End Sub

    ''' <summary>
    ''' Creates one sales report per company and supplier. Each header holds qualifying notes, and
    ''' each note holds only its items from that supplier, fetched with a second query per note.
    ''' </summary>
    Private Sub GeraRelatorioVendas(ByRef clsVendas As clsNeogridVendas, GeraManual As Boolean, SequenciaArquivo As String)
        Dim vtEmpresas() As String = modi.Configuracao.CodEmpresas.Split("|")
        Dim vtFornecedores() As String = modi.Configuracao.CodFornecedores.Split("|")

        Dim Sql As String
        Dim CNPJEmissor As String
        Dim Sequencia As String

        If vtEmpresas.Length > 0 Then
            For a As Integer = 0 To vtEmpresas.Length - 1
                CNPJEmissor = modiDB.RetornaBranco(modi.SomenteNumeros(modiDB.PegaCampo("TAB_Empresas", "CNPJ", vtEmpresas(a), "", "", "Cod")))

                For b As Integer = 0 To vtFornecedores.Length - 1
                    Sequencia = Format(CInt(b + 1), "00")

                    Dim Cabecalho As New clsNeogridVendas.cCabecalho
                    Cabecalho.Arquivo = modi.Configuracao.Diretorio & "VENDAS_" & CNPJEmissor & "_" & Format(Now, "yyyyMMddHHmm") & Sequencia & ".txt"
                    Cabecalho.TipoRegisto = "01"
                    Cabecalho.Identificacao = "VENDAS"
                    Cabecalho.Versao = "051"
                    Cabecalho.NumeroRelatorio = SequenciaArquivo
                    Cabecalho.DataHoraEmissao = Format(Now, "yyyyMMddHHmm")

                    If GeraManual = True Then
                        Cabecalho.DataInicial = Format(CDate(txtDataInicial.Text), "yyyyMMdd")
                        Cabecalho.DataFinal = Format(CDate(txtDataFinal.Text), "yyyyMMdd")
                    Else
                        Cabecalho.DataInicial = Format(Now, "yyyyMMdd")
                        Cabecalho.DataFinal = Format(Now, "yyyyMMdd")
                    End If

                    Cabecalho.CNPJEmissor = CNPJEmissor
                    ' As in the stock report, the recipient is the supplier's CNPJ looked up in
                    ' TAB_Clientes.
                    Cabecalho.CNPJDestinatario = modiDB.RetornaBranco(modi.SomenteNumeros(modiDB.PegaCampo("TAB_Clientes", "CNPJ", vtFornecedores(b), "", "", "Cod")))

                    'Notas
                    Sql = "Select distinct nt.Cod, "
                    ' DISTINCT is needed because joining the note items repeats a note once per
                    ' matching item.
                    Sql += " nt.CodNaturezaOperacao, "
                    Sql += " cliat.Descricao as AtividadeFiscal, "
                    Sql += " nt.numeroNota, "
                    Sql += " nt.Serie, "
                    Sql += " nt.DataEmissao, "
                    Sql += " nt.CodVendedor, "
                    ' The customer code follows the same rule as the customer report: the CPF when
                    ' present, else the CNPJ.
                    Sql += " Case isnull(cli.CPF, '') When '' "
                    Sql += "            Then isnull(cli.CNPJ, '') "
                    Sql += "            Else isnull(cli.CPF, '') "
                    Sql += " End CodClientes, "
                    Sql += " cidemp.Estado As UFEmissor, "
                    Sql += " emp.CEP As CEPEmissor, "
                    Sql += " cidCli.Estado As UFDestinatario, "
                    Sql += " cli.CEP As CEPDestinatario, "
                    ' Freight type 1 is reported as 'CIF' and any other value, including null, as
                    ' 'FOB'.
                    Sql += " Case nt.TipoFrete When 1 "
                    Sql += "        Then 'CIF' "
                    Sql += "        Else 'FOB' "
                    Sql += " End TipoFrete, "
                    ' Takes the latest due date among the note's financial titles. It is NULL when
                    ' the note has no titles, which the DiasPagamento step handles.
                    Sql += " (Select Top 1 fn.DataVencimento "
                    Sql += "         From TAB_FinanceiroTitulos fn "
                    Sql += "         Where fn.CodNotas = nt.Cod "
                    Sql += "         Order by fn.DataVencimento Desc "
                    Sql += " ) as DataVencimento, "
                    Sql += " isnull(nat.Bonificacao, 0) as Bonificacao, "
                    Sql += " isnull(nat.VendaMercadorias, 0) as VendaMercadorias, "
                    Sql += " isnull(nat.DevolucaoNotaOrigem, 0) as Devolucao, "
                    Sql += " nt.Situacao "
                    Sql += " From TAB_Notas nt  "
                    Sql += " Inner Join TAB_NotasItens it on it.codNotas = nt.Cod "
                    Sql += " Inner Join TAB_ProdutosFornecedores prodfor on prodfor.CodProdutos =  it.CodProdutos "
                    Sql += " Inner Join TAB_Empresas emp on emp.Cod = nt.CodEmpresas "
                    Sql += " Inner Join TAB_Cidades cidemp on cidemp.Cod = emp.CodCidades "
                    Sql += " Inner Join TAB_Clientes cli on cli.Cod = nt.CodClientes "
                    Sql += " Inner Join TAB_Cidades cidCli on cidCli.Cod = cli.CodCidades "
                    Sql += " Inner Join TAB_ClientesAtividadeFiscal cliat on cliat.Cod = cli.CodClientesAtividadeFiscal "
                    Sql += " Inner Join TAB_NaturezaOperacao nat on nat.Cod = nt.CodNaturezaOperacao "
                    Sql += " Where nt.Modelo = '55' "
                    Sql += " and (nat.VendaMercadorias = 1 or nat.DevolucaoNotaOrigem = 1 or nat.Bonificacao = 1) "
                    ' Unlike the other reports, this query filters on nat.Tipo and has no Situacao
                    ' condition. Notes of any situation can be returned, which lets the 'C' branch
                    ' below set type "03".
                    Sql += " and nat.Tipo = 1 "

                    If GeraManual = True Then
                        Sql += " and convert(date, nt.DataEmissao, 103) >= convert(date, '" & Format(CDate(txtDataInicial.Text), "dd/MM/yyyy") & "', 103) "
                        Sql += " and convert(date, nt.DataEmissao, 103) <= convert(date, '" & Format(CDate(txtDataFinal.Text), "dd/MM/yyyy") & "', 103) "
                    Else
                        Sql += " and convert(date, nt.DataEmissao, 103) = convert(date, '" & Format(Now, "dd/MM/yyyy") & "',103) "
                    End If

                    ' The supplier filter is added after the date filter. It works through the
                    ' item join, so a note qualifies when any of its items belongs to this
                    ' supplier.
                    Sql += " and prodfor.CodClientes = " & vtFornecedores(b)

                    Dim tab = modiDB.GeraTabela(Sql, "tab")
                    If tab IsNot Nothing Then
                        If tab.Rows.Count > 0 Then
                            For Each dr In tab.Rows
                                Dim Notas As New clsNeogridVendas.cNotas()
                                Notas.TipoRegistro = "02"

                                ' A fiscal activity of "REVENDA" gives billing type "02" and
                                ' anything else "01". Under Option Compare Text the test ignores
                                ' letter case.
                                If dr.Item("AtividadeFiscal").ToString().ToUpper() = "REVENDA" Then
                                    Notas.TipoFaturamento = "02"
                                Else
                                    Notas.TipoFaturamento = "01"
                                End If

                                Notas.Numero = dr.Item("numeroNota")
                                Notas.Serie = dr.Item("Serie")

                                ' Checked in order: a sale nature gives "01", then a return gives
                                ' "02", then situation "C" gives "03". The flag columns come back
                                ' as Boolean, and their ToString is "True". If no case matches,
                                ' Tipo is left unassigned.
                                If dr.Item("VendaMercadorias").ToString().ToUpper() = "TRUE" Then
                                    Notas.Tipo = "01"
                                ElseIf dr.Item("Devolucao").ToString().ToUpper() = "TRUE" Then
                                    Notas.Tipo = "02"
                                ElseIf dr.Item("Situacao") = "C" Then
                                    Notas.Tipo = "03"
                                End If

                                ' The emission date becomes yyyyMMddHHmm, so a date with no time
                                ' part ends in "0000".
                                Notas.DataEmissao = Format(CDate(dr.Item("DataEmissao")), "yyyyMMddHHmm")
                                Notas.CodVendedor = dr.Item("CodVendedor")
                                Notas.CodCliente = dr.Item("CodClientes")
                                Notas.UFEmissor = dr.Item("UFEmissor")
                                Notas.CEPEmissor = modi.SomenteNumeros(dr.Item("CEPEmissor"))
                                Notas.UFDestinatario = dr.Item("UFDestinatario")
                                Notas.CEPDestinatario = modi.SomenteNumeros(dr.Item("CEPDestinatario"))
                                Notas.TipoFrete = dr.Item("TipoFrete")
                                If Not IsDBNull(dr.Item("DataVencimento")) Then
                                    ' Payment days are the day difference from emission to the
                                    ' latest due date. A title due 30 days after emission gives
                                    ' "30", and a note without titles gives "0".
                                    Notas.DiasPagamento = CStr(DateDiff(Microsoft.VisualBasic.DateInterval.Day, CDate(dr.Item("DataEmissao")), CDate(dr.Item("DataVencimento"))))
                                Else
                                    Notas.DiasPagamento = "0"
                                End If
                                Cabecalho.Notas.Add(Notas)

                                ' Runs once per note, fetching only that note's items for the
                                ' current supplier. A note with many suppliers' products
                                ' contributes only the matching items.
                                Sql = "Select it.CodProdutos, "
                                Sql += " it.QuantidadeLiquida, "
                                Sql += " it.ValorTotal as TotalBruto, "
                                ' The net total is the item total minus its discount. A total of
                                ' 100 with a discount of 10 gives 90.
                                Sql += " it.ValorTotal - it.ValorDesconto as TotalLiquido, "
                                Sql += " it.ValorIPI, "
                                Sql += " it.ValorPIS, "
                                Sql += " it.ValorSubstituicaoTributaria, "
                                Sql += " it.ValorICM, "
                                Sql += " it.ValorDesconto "
                                Sql += " From TAB_NotasItens it "
                                Sql += " Inner Join TAB_ProdutosFornecedores prodfor on prodfor.CodProdutos =  it.CodProdutos "
                                Sql += " Where it.CodNotas = " & dr.Item("Cod")
                                Sql += " and prodfor.CodClientes = " & vtFornecedores(b)

                                Dim tabItens = modiDB.GeraTabela(Sql, "tab")
                                If tabItens IsNot Nothing Then
                                    If tabItens.Rows.Count > 0 Then
                                        For Each drItens In tabItens.Rows
                                            Dim ItensNota As New clsNeogridVendas.cItensNota()
                                            ItensNota.TipoRegistro = "03"
                                            ItensNota.NumeroNota = dr.Item("NumeroNota")
                                            ItensNota.SerieNota = dr.Item("Serie")

                                            ' Uses the same order of sale, return and cancelled as
                                            ' the note's own type, so every item carries its
                                            ' note's type.
                                            If dr.Item("VendaMercadorias").ToString().ToUpper() = "TRUE" Then
                                                ItensNota.TipoNota = "01"
                                            ElseIf dr.Item("Devolucao").ToString().ToUpper() = "TRUE" Then
                                                ItensNota.TipoNota = "02"
                                            ElseIf dr.Item("Situacao") = "C" Then
                                                ItensNota.TipoNota = "03"
                                            End If

                                            ItensNota.CodProduto = drItens.Item("CodProdutos")
                                            ItensNota.QuantidadeVenda = modiDB.Ponto(Format(drItens.Item("QuantidadeLiquida"), "###,##0.00000"))
                                            ' The unit price is derived as the item total divided
                                            ' by the net quantity. A total of 100 over 4 units
                                            ' gives 25, formatted as "25.00" before Ponto.
                                            ItensNota.PrecoUnitarioBruto = modiDB.Ponto(Format(drItens.Item("TotalBruto") / drItens.Item("QuantidadeLiquida"), "###,##0.00"))

                                            ' The bonus flag comes from the note's nature and is
                                            ' the same for every item of the note: "S" when set,
                                            ' "N" otherwise.
                                            If CBool(dr.Item("Bonificacao")) Then
                                                ItensNota.Bonificacao = "S"
                                            Else
                                                ItensNota.Bonificacao = "N"
                                            End If

                                            ItensNota.ValorTotalBruto = modiDB.Ponto(Format(drItens.Item("TotalBruto"), "###,##0.00"))
                                            ItensNota.ValorTotalLiquido = modiDB.Ponto(Format(drItens.Item("TotalLiquido"), "###,##0.00"))
                                            ItensNota.ValorIPI = modiDB.Ponto(Format(drItens.Item("ValorIPI"), "###,##0.00"))
                                            ' The PIS/COFINS field is filled from the ValorPIS
                                            ' column alone.
                                            ItensNota.ValorPisCofins = modiDB.Ponto(Format(drItens.Item("ValorPIS"), "###,##0.00"))
                                            ItensNota.ValorSubstituicaoTributaria = modiDB.Ponto(Format(drItens.Item("ValorSubstituicaoTributaria"), "###,##0.00"))
                                            ItensNota.ValorICMS = modiDB.Ponto(Format(drItens.Item("ValorICM"), "###,##0.00"))
                                            ItensNota.ValorDesconto = modiDB.Ponto(Format(drItens.Item("ValorDesconto"), "###,##0.00"))

                                            Notas.ItensNotas.ADD(ItensNota)
                                        Next
                                    End If
                                End If

                            Next
                        End If
                    End If
                    ' As in the other reports, the header is added even when no notes were found.
                    clsVendas.Cabecalho.Add(Cabecalho)

                Next
            Next
        End If
    End Sub

    Private Sub frmNeogrid_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        ' Closing this window ends the whole application, so closing is not the same as minimizing
        ' to the tray.
        Application.Exit()
    End Sub

End Class
