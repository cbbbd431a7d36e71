' A tray-resident form that, every ten minutes, checks whether the daily export is due and writes
' six fixed-layout text files (clients, companies, stock, sell-out, products, salespeople) into
' the configured directory. GerarArquivos is the single path for both the timer and the manual
' button: it tests the database connection, has one GerarRelatorio* method fill each exporter
' object's header and record lists from SQL queries, then calls Gerar on each. The shared modi
' instance supplies configuration (company and supplier code lists, directory, save time, last
' generation date). Only the automatic path records the generation date, which is what stops the
' timer from repeating the export later the same day.
Option Compare Text

Public Class frmLorealAccera
    ''' <summary>
    ''' Holds configuration and helpers; it is replaced by a new instance after settings are saved
    ''' so later reads of modi.Configuracao come from a fresh object.
    ''' </summary>
    Private modi As New MOD_Modulo
    Private modiDB As New MOD_DB
    ''' <summary>
    ''' Shared result of the last validation or generation call; an empty string means success, and
    ''' text containing "Erro" marks a failure.
    ''' </summary>
    Private mensagem As String
    ''' <summary>
    ''' Scratch buffer reused by every report method to build its query before passing it to
    ''' GeraTabela.
    ''' </summary>
    Private SQL As String
    ''' <summary>
    ''' Set only when the user confirms closing, so disposing the form ends the whole application
    ''' instead of just this window.
    ''' </summary>
    Private flgFechar As Boolean = False

#Region "Form"

    Public Function PrevInstance() As Boolean
        ' GetProcessesByName includes the current process, so one running copy gives an array of
        ' length 1 (UBound 0, result False); a second copy makes UBound 1 and returns True.
        If UBound(Process.GetProcessesByName(Process.GetCurrentProcess.ProcessName)) > 0 Then
            'Já abriu uma instância
            Return True
        Else
            Return False
        End If
    End Function

    Private Sub frmLorealAccera_Disposed(sender As Object, e As EventArgs) Handles Me.Disposed
        If flgFechar Then
            Application.Exit()
        End If
    End Sub

    Private Sub Form1_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        ' Answering No cancels the close, leaving the form open and flgFechar False.
        If MsgBox("Confirma fechamento da aplicação?", MsgBoxStyle.YesNo, "Atenção") = MsgBoxResult.Yes Then
            e.Cancel = False
            flgFechar = True
        Else
            e.Cancel = True
        End If
    End Sub

    Private Sub frmLorealAccera_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' TestaConexoes returns an empty string when the connection check passes; any text is
        ' shown in red and the timer stays off, so no automatic export runs in this session.
        mensagem = modi.TestaConexoes(True, False, False)
        If mensagem <> String.Empty Then
            msn.Text = mensagem
            msn.ForeColor = Color.Red
        Else
            tmrLorealAccera.Enabled = True
            ' 600000 milliseconds, so the due-time check in the Tick handler runs every ten
            ' minutes.
            tmrLorealAccera.Interval = 600000
            msn.Text = "Em Operação..."
            msn.ForeColor = Color.Green
        End If
    End Sub

    Private Sub frmLorealAccera_Resize(sender As Object, e As EventArgs) Handles Me.Resize
        ' The tray icon is refreshed on every resize, but the form only hides itself when
        ' minimized; the double-click handler below brings it back.
        NotifyIcon1.Visible = True
        NotifyIcon1.Text = Me.Text
        NotifyIcon1.BalloonTipTitle = Me.Text
        NotifyIcon1.BalloonTipText = Me.Text
        If Me.WindowState = FormWindowState.Minimized Then
            Me.Hide()
        End If
    End Sub

    Private Sub NotifyIcon1_MouseDoubleClick(sender As Object, e As MouseEventArgs) Handles NotifyIcon1.MouseDoubleClick
        ' Show is needed because Resize hid the form; restoring WindowState alone would not make
        ' it visible again.
        If WindowState = FormWindowState.Minimized Then
            Me.Show()
        End If
        NotifyIcon1.Visible = False
        WindowState = FormWindowState.Normal
        ShowInTaskbar = True
    End Sub

#End Region

#Region "Timer"
    Private Sub tmrLorealAccera_Tick(sender As Object, e As EventArgs) Handles tmrLorealAccera.Tick
        ' The timer is stopped while the check and any generation run, so a long export cannot
        ' overlap with the next tick.
        tmrLorealAccera.Enabled = False
        Dim HorarioSalvar As String = modi.Configuracao.HorarioSalvar
        If HorarioSalvar = "" Then
            ' With no configured save time, the export becomes due after 00:50.
            HorarioSalvar = "00:50"
        End If
        Dim DataUltimaGeracao As Date = modi.Configuracao.DataUltimaGeracao
        ' Both conditions must hold: the zero-padded "HH:mm" strings compare in clock order (at
        ' 00:45 against "00:50" nothing happens; at 00:55 it passes), and today must be later than
        ' DataUltimaGeracao. Because the automatic path writes today's date there after success,
        ' later ticks on the same day fail the second test.
        If Format(Now, "HH:mm") > Format(CDate(HorarioSalvar), "HH:mm") And Format(Now, "dd/MM/yyyy") > DataUltimaGeracao Then
            ' False marks an automatic run, giving the default sell-out date window and saving
            ' today's date into the configuration.
            mensagem = GerarArquivos(False)
            ' Failure is detected by searching for "Erro" in the returned text,
            ' case-insensitively.
            If InStr(mensagem, "Erro", CompareMethod.Text) > 0 Then
                msn.Text = mensagem
                msn.ForeColor = Color.Red
                Exit Sub
            End If
            msn.Text = "Serviço Em Operação..."
            msn.Text &= vbCrLf & "Arquivos Gerados Com Sucesso!! "
            msn.Text &= vbCrLf & Now
            msn.ForeColor = Color.Green
        End If
        tmrLorealAccera.Enabled = True
    End Sub

#End Region

#Region "Configuracoes"
    Private Sub picConfiguracao_Click(sender As Object, e As EventArgs) Handles picConfiguracao.Click
        ' The timer is paused while the settings dialog is open so no export starts with
        ' half-edited configuration.
        tmrLorealAccera.Enabled = False
        Dim frm As frmConfiguracoes

        If IsNothing(frm) Then
            frm = New frmConfiguracoes
            If frm.ShowDialog() = DialogResult.OK Then
                ' Only an OK result rebuilds modi, so cancelled edits leave the current
                ' configuration object in use.
                modi = New MOD_Modulo
            End If
            frm.Dispose()
        End If
        tmrLorealAccera.Enabled = True
    End Sub

    Private Sub btnGerar_Click(sender As Object, e As EventArgs) Handles btnGerar.Click
        ' The timer stays paused during manual generation and is turned back on at every exit of
        ' this handler.
        tmrLorealAccera.Enabled = False

        If txtDataInicial.Text <> "" Then
            ' ValidaData signals a bad date by returning text that contains "Erro"; that text is
            ' shown and generation is abandoned.
            mensagem = modi.ValidaData(txtDataInicial.Text)
            If InStr(mensagem, "Erro", CompareMethod.Text) > 0 Then
                MsgBox(mensagem)
                tmrLorealAccera.Enabled = True
                Exit Sub
            End If
        Else
            MsgBox("Erro: Para gerar é necessário informar a data inicial. Verifique")
            tmrLorealAccera.Enabled = True
            Exit Sub
        End If

        If txtDataFinal.Text <> "" Then
            mensagem = modi.ValidaData(txtDataFinal.Text)
            If InStr(mensagem, "Erro", CompareMethod.Text) > 0 Then
                MsgBox(mensagem)
                tmrLorealAccera.Enabled = True
                Exit Sub
            End If
        Else
            MsgBox("Erro: Para gerar é necessário informar a data final. Verifique")
            tmrLorealAccera.Enabled = True
            Exit Sub
        End If

        ' True marks a manual run: the sell-out file uses the dates typed in the two text boxes,
        ' and DataUltimaGeracao is not updated, so the automatic daily run still happens.
        mensagem = GerarArquivos(True)
        If InStr(mensagem, "Erro", CompareMethod.Text) > 0 Then
            msn.Text = mensagem
            msn.ForeColor = Color.Red
            tmrLorealAccera.Enabled = True
        Else
            MsgBox("Arquivos Gerados com Sucesso!")
            msn.Text = "Serviço Em Operação..."
            msn.Text &= vbCrLf & "Arquivos Gerados Manualmente Com Sucesso!!"
            msn.Text &= vbCrLf & Now
            msn.ForeColor = Color.Green
            tmrLorealAccera.Enabled = True
        End If
    End Sub

#End Region

#Region "Relatórios"
    Private Function GerarArquivos(ByVal Manual As Boolean) As String
        ' The connection is tested again before each run, and a non-empty result is returned
        ' unchanged as the failure message.
        mensagem = modi.TestaConexoes(True, False, False)
        If mensagem <> String.Empty Then
            GerarArquivos = mensagem
            Exit Function
        End If

        Dim GerClientes As New clsLorealAcceraClientes
        Dim GerEmpresas As New clsLorealAcceraEmpresas
        Dim GerEstoques As New clsLorealAcceraEstoques
        Dim GerParceiros As New clsLorealAcceraParceiros
        Dim GerProdutos As New clsLorealAcceraProdutos
        Dim GerVendedores As New clsLorealAcceraVendedores
        ' All six data sets are queried before anything is written; an exception in any query
        ' returns an "Erro" message and no Gerar call is made.
        Try
            '-------------------------------------------------------------------------------------------------------
            GerarRelatorioClientes(GerClientes)
            '-------------------------------------------------------------------------------------------------------
            GerarRelatorioEmpresas(GerEmpresas)
            '-------------------------------------------------------------------------------------------------------
            GerarRelatorioEstoques(GerEstoques)
            '-------------------------------------------------------------------------------------------------------
            GerarRelatorioParceiros(GerParceiros, Manual)
            '-------------------------------------------------------------------------------------------------------
            GerarRelatorioProdutos(GerProdutos)
            '-------------------------------------------------------------------------------------------------------
            GerarRelatorioVendedores(GerVendedores)

        Catch ex As Exception
            Return "Erro: Ao gerar os arquivos! Fora de Operacao. " & vbCrLf & ex.Message.ToString
        End Try

        ' These Gerar calls run outside the Try, so an exception raised while writing a file is
        ' not converted into an "Erro" message here and reaches the caller.
        GerClientes.Gerar()
        GerEmpresas.Gerar()
        GerEstoques.Gerar()
        GerParceiros.Gerar()
        GerProdutos.Gerar()
        GerVendedores.Gerar()

        If Manual = False Then
            ' Only automatic runs stamp today's date and persist the configuration, then reload
            ' modi so the next tick reads the saved value.
            modi.Configuracao.DataUltimaGeracao = Format(Now, "dd/MM/yyyy")
            modi.SalvaConfiguracao(modi.Configuracao)
            modi = New MOD_Modulo
        End If
        Return ""
    End Function

    Private Sub GerarRelatorioClientes(ByRef clsClientes As clsLorealAcceraClientes)
        '-------------------------------------------------------------------------------------------------------
        '1-Preenche o cabeçalho
        Dim Loreal As New MOD_LorealAccera
        ' CodEmpresas is a comma-separated list of company codes; its first entry (for "3,7", code
        ' "3") supplies the header CNPJ, while the whole list is spliced into IN clauses below.
        Dim arraycodEmpresas() As String = modi.Configuracao.CodEmpresas.Split(",")

        Dim cabecalho As New clsLorealAcceraClientes.cCabecalho
        cabecalho.Arquivo = modi.Configuracao.Diretorio & "vmi_pdv.txt"
        cabecalho.TipoRegistro = "VMIP"
        ' PegaCampo reads the CNPJ of that company, SomenteNumeros keeps its digits and
        ' RetornaBranco normalises the result before it goes into the header.
        cabecalho.CNPJParceiro = modiDB.RetornaBranco(modi.SomenteNumeros(modiDB.PegaCampo("TAB_Empresas", "CNPJ", arraycodEmpresas(0), "", "", "Cod")))
        ' The header is dated yesterday, matching the day whose data the daily export reports.
        cabecalho.DataArquivo = Format(Now.AddDays(-1), "yyyyMMdd")
        clsClientes.Cabecalho.ADD(cabecalho)

        SQL = "Select cli.Descricao, "
        SQL &= " isnull(cli.NomeFantasia, '') as NomeFantasia, "
        ' The document column uses CPF when it is filled and falls back to CNPJ otherwise, so each
        ' client gets one identifier.
        SQL &= " Case isnull(cli.CPF, '') When '' "
        SQL &= "        Then isnull(cli.CNPJ, '') "
        SQL &= "        Else isnull(cli.CPF, '') "
        SQL &= " End CNPJCPF, "
        SQL &= " cli.Endereco, "
        SQL &= " cid.Descricao As Cidade, "
        SQL &= " cli.Bairro, "
        SQL &= " cid.Estado, "
        SQL &= " cli.CEP, "
        SQL &= " isnull(cli.CodAtividades, 0) as CodAtividades, "
        SQL &= " cli.DataCadastro, "
        SQL &= " isnull(cli.CodVendedores, 0) As CodVendedor, "
        ' Status is 1 when the client has at least one note in situation 'N' with a sales nature,
        ' issued by one of the configured companies within the last 30 months; otherwise 0.
        SQL &= " Case isnull((Select COUNT(nt.Cod) "
        SQL &= "                    From TAB_Notas nt "
        SQL &= "                    Inner Join TAB_NaturezaOperacao nat on nat.Cod = nt.CodNaturezaOperacao "
        SQL &= "                    Where nt.CodClientes = cli.Cod "
        SQL &= "                    And nt.Situacao = 'N' "
        SQL &= "                    And nat.VendaMercadorias = 1 "
        SQL &= "                    And nt.CodEmpresas in (" & modi.Configuracao.CodEmpresas & ") "
        ' The cut-off date is sent as dd/MM/yyyy text and parsed with SQL Server style 103, which
        ' reads that day-month-year order.
        SQL &= "                    And nt.DataEmissao >= CONVERT(datetime, '" & Format(Now.AddMonths(-30), "dd/MM/yyyy") & "', 103)), 0) When 0 "
        SQL &= "       Then 0 "
        SQL &= "       Else 1 "
        SQL &= " End Status "
        SQL &= " From TAB_Clientes cli "
        SQL &= " Inner Join TAB_Cidades cid on cid.Cod = cli.CodCidades "
        ' Only registrations flagged as clients are exported; a null flag counts as 0 and is
        ' excluded.
        SQL &= " Where isnull(cli.Cliente,0) = 1 "
        Dim tab As DataTable = modiDB.GeraTabela(SQL, "tab")
        If Not tab Is Nothing Then
            If tab.Rows.Count > 0 Then
                For Each dr As DataRow In tab.Rows
                    Dim cClientes As New clsLorealAcceraClientes.cClientes
                    cClientes.TipoRegistro = "VMIQ"
                    cClientes.CNPJCPF = dr("CNPJCPF")
                    cClientes.RazaoSocial = dr("Descricao")
                    cClientes.NomeFantasia = dr("NomeFantasia")
                    cClientes.Endereco = dr("Endereco")
                    cClientes.Cidade = dr("Cidade")
                    cClientes.Bairro = dr("Bairro")
                    cClientes.Estado = dr("Estado")
                    cClientes.Pais = "BRA"
                    cClientes.CEP = dr("CEP")
                    ' The activity code (0 when null) is translated into the cluster value by the
                    ' helper's own mapping.
                    cClientes.Cluster = Loreal.RetornaAtividadeCliente(dr("CodAtividades"))
                    If IsDate(dr("DataCadastro")) Then
                        cClientes.DataCadastro = Format(CDate(dr("DataCadastro")), "yyyyMMdd")
                    Else
                        ' A client without a valid registration date is reported as registered
                        ' yesterday, so the field is never empty.
                        cClientes.DataCadastro = Format(Now.AddDays(-1), "yyyyMMdd")
                    End If
                    cClientes.CodVendedor = dr("CodVendedor")
                    cClientes.GrupoRede = ""
                    cClientes.Status = dr("Status")
                    clsClientes.Clientes.ADD(cClientes)
                    '----------------------------------------------------------------------------------------------------
                Next
            End If
        End If
    End Sub

    Private Sub GerarRelatorioEmpresas(ByRef clsEmpresas As clsLorealAcceraEmpresas)
        '-------------------------------------------------------------------------------------------------------
        '1-Preenche o cabeçalho
        Dim arraycodEmpresas() As String = modi.Configuracao.CodEmpresas.Split(",")

        Dim cabecalho As New clsLorealAcceraEmpresas.cCabecalho
        ' One header plus one record per configured company; the record status is always "A".
        cabecalho.Arquivo = modi.Configuracao.Diretorio & "vmi_cds.txt"
        cabecalho.TipoRegistro = "VMIJ"
        cabecalho.CNPJParceiro = modiDB.RetornaBranco(modi.SomenteNumeros(modiDB.PegaCampo("TAB_Empresas", "CNPJ", arraycodEmpresas(0), "", "", "Cod")))
        cabecalho.DataArquivo = Format(Now.AddDays(-1), "yyyyMMdd")
        clsEmpresas.Cabecalho.ADD(cabecalho)

        SQL = "Select emp.CNPJ, "
        SQL &= " emp.Descricao, "
        SQL &= " cid.Estado, "
        SQL &= " cid.Descricao As Cidade, "
        SQL &= " emp.Bairro, "
        SQL &= " emp.CEP "
        SQL &= " From TAB_Empresas emp "
        SQL &= " Inner Join TAB_Cidades cid on cid.Cod = emp.CodCidades "
        ' Companies are selected directly by the configured code list, so a code with no matching
        ' city row is dropped by the inner join.
        SQL &= " Where emp.Cod in (" & modi.Configuracao.CodEmpresas & ") "
        Dim tab As DataTable = modiDB.GeraTabela(SQL, "tab")
        If Not tab Is Nothing Then
            If tab.Rows.Count > 0 Then
                For Each dr As DataRow In tab.Rows
                    Dim cEmpresas As New clsLorealAcceraEmpresas.cEmpresas
                    cEmpresas.TipoRegistro = "VMIK"
                    cEmpresas.CNPJ = dr("CNPJ")
                    cEmpresas.RazaoSocial = dr("Descricao")
                    cEmpresas.Estado = dr("Estado")
                    cEmpresas.Cidade = dr("Cidade")
                    cEmpresas.Bairro = dr("Bairro")
                    cEmpresas.CEP = dr("CEP")
                    cEmpresas.Status = "A"
                    clsEmpresas.Empresas.ADD(cEmpresas)
                    '----------------------------------------------------------------------------------------------------
                Next
            End If
        End If
    End Sub

    Private Sub GerarRelatorioEstoques(ByRef clsEstoques As clsLorealAcceraEstoques)

        '-------------------------------------------------------------------------------------------------------
        '1-Preenche o cabeçalho
        Dim arraycodEmpresas() As String = modi.Configuracao.CodEmpresas.Split(",")

        Dim cabecalho As New clsLorealAcceraEstoques.cCabecalho
        ' Unlike the fixed-name files, the stock file name carries today's date, while its header
        ' and records are dated yesterday.
        cabecalho.Arquivo = modi.Configuracao.Diretorio & "vmiposest_" & Format(Now, "yyyyMMdd") & ".txt"
        cabecalho.TipoRegistro = "VMIE"
        cabecalho.CNPJParceiro = modiDB.RetornaBranco(modi.SomenteNumeros(modiDB.PegaCampo("TAB_Empresas", "CNPJ", arraycodEmpresas(0), "", "", "Cod")))
        cabecalho.DataInicial = Format(Now.AddDays(-1), "yyyyMMdd")
        cabecalho.DataFinal = Format(Now.AddDays(-1), "yyyyMMdd")
        clsEstoques.Cabecalho.ADD(cabecalho)

        ' The stock query runs once per configured company, so each product appears once per
        ' company and per configured supplier link.
        For i = 0 To arraycodEmpresas.Length - 1

            SQL = "Select prod.Cod as CodProdutos, "
            SQL &= " isnull(prod.QuantidadeProdutosEmbalagem, 0) as QuantidadeEmbalagem, "
            ' Products without any barcode get 0 as their barcode.
            SQL &= " isnull((Select Top 1 barr.CodigoBarra From TAB_ProdutosCodigoBarra barr Where barr.CodProdutos = prod.Cod),0) as CodigoBarra, "
            SQL &= " (Select cli.CNPJ From TAB_Clientes cli Where cli.Cod = prdF.CodClientes) as CNPJFornecedor, "
            SQL &= " (Select emp.CNPJ From TAB_Empresas emp Where emp.Cod = " & arraycodEmpresas(i) & ") as CNPJEmpresa, "
            ' SQLEstoqueAtual and SQLPedidosVenda return subquery text for the given company,
            ' which is embedded as computed columns for each product row.
            SQL &= modi.SQLEstoqueAtual(arraycodEmpresas(i), 1, "prod.cod", "", "") & " as EstoqueAtual, "
            SQL &= modi.SQLPedidosVenda(arraycodEmpresas(i), "prod.cod", 0, "", "") & " as SaldoPedidosVenda "
            SQL &= " From TAB_Produtos prod "
            SQL &= " Inner Join TAB_ProdutosFornecedores prdF on prod.Cod = prdF.CodProdutos "
            SQL &= " Where prdf.CodClientes in (" & modi.Configuracao.CodFornecedores & ")"
            Dim tab As DataTable = modiDB.GeraTabela(SQL, "tab")
            If Not tab Is Nothing Then
                If tab.Rows.Count > 0 Then
                    For Each dr As DataRow In tab.Rows
                        Dim EstoqueAtual As Decimal = dr("EstoqueAtual")
                        ' When a package size is recorded, stock is converted from units to
                        ' packages; a size of 0 leaves the unit count unchanged and avoids
                        ' dividing by zero.
                        If dr("QuantidadeEmbalagem") > 0 Then
                            EstoqueAtual = EstoqueAtual / dr("QuantidadeEmbalagem")
                        End If
                        Dim cEstoques As New clsLorealAcceraEstoques.cEstoques
                        cEstoques.TipoRegistro = "VMIF"
                        cEstoques.CNPJEmpresa = dr("CNPJEmpresa")
                        cEstoques.CNPJFornecedor = dr("CNPJFornecedor")
                        cEstoques.EAN = dr("CodigoBarra")
                        ' Quantity is sent as thousandths with no decimal separator: 25 units in
                        ' packages of 12 give 2.0833, times 1000 is 2083.33, formatted as "2083".
                        cEstoques.Quantidade = Format(EstoqueAtual * 1000, "0")
                        cEstoques.TipoEstoque = "H"
                        cEstoques.DataEstoque = Format(Now.AddDays(-1), "yyyyMMdd")
                        clsEstoques.Estoques.ADD(cEstoques)
                        '----------------------------------------------------------------------------------------------------
                    Next
                End If
            End If

        Next
    End Sub

    Private Sub GerarRelatorioParceiros(ByRef clsParceiros As clsLorealAcceraParceiros, ByVal Manual As Boolean)
        '-------------------------------------------------------------------------------------------------------
        '1-Preenche o cabeçalho
        Dim arraycodEmpresas() As String = modi.Configuracao.CodEmpresas.Split(",")

        Dim DataInicial As String
        Dim DataFinal As String

        ' Manual runs take the dates already checked by btnGerar_Click; automatic runs cover six
        ' days ending yesterday, e.g. run on the 15th gives the 9th through the 14th.
        If Manual = True Then
            DataInicial = Me.txtDataInicial.Text
            DataFinal = Me.txtDataFinal.Text
        Else
            DataInicial = Format(Now.AddDays(-6), "dd/MM/yyyy")
            DataFinal = Format(Now.AddDays(-1), "dd/MM/yyyy")
        End If

        Dim cabecalho As New clsLorealAcceraParceiros.cCabecalho
        cabecalho.Arquivo = modi.Configuracao.Diretorio & "vmisellout_" & Format(Now, "yyyyMMdd") & ".txt"
        cabecalho.TipoRegistro = "VMIS"
        cabecalho.CNPJParceiro = modiDB.RetornaBranco(modi.SomenteNumeros(modiDB.PegaCampo("TAB_Empresas", "CNPJ", arraycodEmpresas(0), "", "", "Cod")))
        ' The header dates reuse the same window as the query, reformatted to yyyyMMdd.
        cabecalho.DataInicial = Format(CDate(DataInicial), "yyyyMMdd")
        cabecalho.DataFinal = Format(CDate(DataFinal), "yyyyMMdd")
        clsParceiros.Cabecalho.ADD(cabecalho)

        SQL = " Select Cod, "
        SQL &= " CNPJEmpresa, "
        SQL &= " CPFCNPJCliente, "
        SQL &= " TipoCliente, "
        SQL &= " CodVendedor, "
        SQL &= " CodigoBarra, "
        SQL &= " QuantidadeLiquida, "
        SQL &= " ValorLiquido, "
        SQL &= " NumeroDocumento, "
        SQL &= " DataEmissao, "
        SQL &= " VendaMercadorias, "
        SQL &= " Bonificacao, "
        SQL &= " DevolucaoNotaOrigem, "
        SQL &= " CodProdutos "
        SQL &= "    From ( "
        SQL &= "            Select nt.Cod, "
        SQL &= "            nt.NumeroNota as NumeroDocumento, "
        SQL &= "            Case isnull(cli.cpf, '') When '' "
        SQL &= "                Then isnull(cli.CNPJ, '') "
        SQL &= "                Else isnull(cli.CPF, '') "
        SQL &= "            End CPFCNPJCliente, "
        ' TipoCliente is 1 for clients identified by CPF and 2 for those using CNPJ, mirroring the
        ' choice of identifier just above.
        SQL &= "            Case isnull(cli.cpf, '') When '' "
        SQL &= "                Then 2 "
        SQL &= "                Else 1 "
        SQL &= "            End TipoCliente, "
        SQL &= "            nt.DataEmissao, "
        SQL &= "            nat.VendaMercadorias, "
        SQL &= "            nat.Bonificacao, "
        SQL &= "            nat.DevolucaoNotaOrigem, "
        SQL &= "            it.CodProdutos, "
        SQL &= "            emp.CNPJ As CNPJEmpresa, "
        SQL &= "            isnull((Select top 1 CodigoBarra From TAB_ProdutosCodigoBarra Where CodProdutos = it.CodProdutos),0) As CodigoBarra, "
        SQL &= "            isnull(nt.CodVendedor,0) As CodVendedor, "
        SQL &= "            sum(it.QuantidadeLiquida) As QuantidadeLiquida, "
        ' Net value per note and product is the sum of item totals minus their discounts, with a
        ' missing discount treated as zero.
        SQL &= "            sum(it.ValorTotal - isnull(it.ValorDesconto,0)) As ValorLiquido "
        SQL &= "            From TAB_Notas nt"
        SQL &= "            inner join TAB_NotasItens it On nt.Cod = it.CodNotas "
        SQL &= "            inner join TAB_NaturezaOperacao nat On nat.Cod = nt.CodNaturezaOperacao "
        SQL &= "            inner join TAB_ProdutosFornecedores prodF On prodF.CodProdutos = it.CodProdutos "
        SQL &= "            inner join TAB_Empresas emp On emp.Cod = nt.CodEmpresas "
        SQL &= "            inner join TAB_Clientes cli On cli.Cod = nt.Codclientes "
        SQL &= "            Where nt.CodEmpresas In (" & modi.Configuracao.CodEmpresas & ") "
        ' A product linked to several configured suppliers would otherwise join once per link;
        ' restricting to the lowest supplier code keeps each note item counted once.
        SQL &= "            And prodF.CodClientes = (Select min(pf.CodClientes) From TAB_ProdutosFornecedores pf Where pf.CodProdutos = it.CodProdutos And pf.CodClientes In (" & modi.Configuracao.CodFornecedores & ")) "
        SQL &= "            And nt.DataEmissao >= convert(datetime,'" & Format(CDate(DataInicial), "dd/MM/yyyy") & "',103) "
        SQL &= "            And nt.DataEmissao <= convert(datetime,'" & Format(CDate(DataFinal), "dd/MM/yyyy") & "',103) "
        ' Sales, bonus shipments and returns whose nature has Tipo 0 are included; other natures
        ' are left out of the sell-out file.
        SQL &= "            And (nat.VendaMercadorias=1 Or nat.Bonificacao=1 Or (nat.DevolucaoNotaOrigem=1 and nat.Tipo = 0)) "
        SQL &= "            and nt.Situacao = 'N' "
        SQL &= "            Group by nt.Cod, "
        SQL &= "            nt.NumeroNota, "
        SQL &= "            nt.CodClientes, "
        SQL &= "            prodF.CodClientes, "
        SQL &= "            cli.Descricao, "
        SQL &= "            nt.DataEmissao, "
        SQL &= "            nt.CodVendedor, "
        SQL &= "            emp.CNPJ, "
        SQL &= "            nat.VendaMercadorias, "
        SQL &= "            nat.VendaEntregaFutura, "
        SQL &= "            nat.Bonificacao, "
        SQL &= "            nat.DevolucaoNotaOrigem, "
        SQL &= "            cli.TipoPessoa, "
        SQL &= "            cli.CPF, "
        SQL &= "            cli.CNPJ, "
        SQL &= "            cli.CEP, "
        SQL &= "            Origem, "
        SQL &= "            it.CodProdutos "
        ' Rows are ordered by emission date and note number, which is the order records are added
        ' to the file.
        SQL &= "    ) TAB Order by DataEmissao,NumeroDocumento "
        Dim tab As DataTable = modiDB.GeraTabela(SQL, "tab")
        Dim Tipo As String = ""
        If Not tab Is Nothing Then
            If tab.Rows.Count > 0 Then
                For Each dr As DataRow In tab.Rows
                    ' The checks run in sequence and the last true flag wins, so a nature marked
                    ' both as sale and as return is reported as "DV".
                    If modiDB.RetornaBoolean(dr("VendaMercadorias")) = True Then
                        Tipo = "V"
                    End If
                    If modiDB.RetornaBoolean(dr("Bonificacao")) = True Then
                        Tipo = "B"
                    End If
                    If modiDB.RetornaBoolean(dr("DevolucaoNotaOrigem")) = True Then
                        Tipo = "DV"
                    End If
                    Dim cParceiros As New clsLorealAcceraParceiros.cParceiros
                    cParceiros.TipoRegistro = "VMIT"
                    cParceiros.CNPJParceiro = dr("CNPJEmpresa")
                    cParceiros.TipoIdentificador = dr("TipoCliente")
                    cParceiros.CPFCNPJ = dr("CPFCNPJCliente")
                    cParceiros.CodVendedor = dr("CodVendedor")
                    cParceiros.EANProduto = dr("CodigoBarra")
                    ' CInt rounds to the nearest whole number, sending halves to the even
                    ' neighbour (2.5 becomes 2, 3.5 becomes 4).
                    cParceiros.Quantidade = CInt(dr("QuantidadeLiquida"))
                    cParceiros.Unidade = "UN"
                    ' The value is sent in cents without a separator: 123.45 becomes "12345".
                    cParceiros.ValorLiquidoTotal = Format(dr("ValorLiquido") * 100, "0")
                    cParceiros.Moeda = "BRL"
                    cParceiros.NumeroNF = dr("NumeroDocumento")
                    cParceiros.DataNF = Format(dr("DataEmissao"), "yyyyMMdd")
                    cParceiros.Tipo = Tipo
                    ' Only returns carry a return date, equal to the note's emission date; other
                    ' types leave it blank.
                    If Tipo = "DV" Then
                        cParceiros.DataDevolucaoCancelamento = Format(dr("DataEmissao"), "yyyyMMdd")
                    Else
                        cParceiros.DataDevolucaoCancelamento = ""
                    End If
                    cParceiros.CodProduto = dr("CodProdutos")
                    clsParceiros.Parceiros.ADD(cParceiros)
                    '----------------------------------------------------------------------------------------------------
                Next
            End If
        End If
    End Sub

    Private Sub GerarRelatorioProdutos(ByRef clsProdutos As clsLorealAcceraProdutos)
        '-------------------------------------------------------------------------------------------------------
        '1-Preenche o cabeçalho
        Dim arraycodEmpresas() As String = modi.Configuracao.CodEmpresas.Split(",")

        Dim cabecalho As New clsLorealAcceraProdutos.cCabecalho
        cabecalho.Arquivo = modi.Configuracao.Diretorio & "vmi_prod.txt"
        cabecalho.TipoRegistro = "VMIA"
        cabecalho.CNPJParceiro = modiDB.RetornaBranco(modi.SomenteNumeros(modiDB.PegaCampo("TAB_Empresas", "CNPJ", arraycodEmpresas(0), "", "", "Cod")))
        cabecalho.DataArquivo = Format(Now.AddDays(-1), "yyyyMMdd")
        clsProdutos.Cabecalho.ADD(cabecalho)


        SQL = "Select prod.Cod as CodProdutos, "
        SQL &= " prod.Descricao, "
        SQL &= " prod.UnidadeVenda, "
        SQL &= " prod.CodProdutosGrupos as CodGrupo, "
        SQL &= " grup.Descricao as NomeGrupo, "
        ' Products without a barcode get 0; each product appears once per configured supplier link
        ' because of the supplier join.
        SQL &= " isnull((Select Top 1 CodigoBarra From TAB_ProdutosCodigoBarra Where CodProdutos = prod.Cod),0) as CodigoBarra, "
        SQL &= " isnull(cli.CNPJ, '') as CNPJFornecedor, "
        SQL &= " cli.Descricao as NomeFornecedor, "
        ' A missing registration date is replaced with 01/01/2000, so the column is never null.
        SQL &= " isnull(prod.DataCadastro,'01/01/2000') as DataCadastro, "
        ' A null Ativo counts as active: 1 or null gives "A", anything else "I".
        SQL &= " Case isnull(prod.Ativo,1) when 1 Then 'A' Else 'I' End as Status "
        SQL &= " From TAB_Produtos prod "
        SQL &= " Inner Join TAB_ProdutosFornecedores prodF on prod.Cod = prodF.CodProdutos "
        SQL &= " Inner Join TAB_Clientes cli on cli.Cod = prodF.CodClientes "
        SQL &= " Inner Join TAB_ProdutosGrupos grup on grup.Cod = prod.CodProdutosGrupos "
        SQL &= " Where prodf.CodClientes in (" & modi.Configuracao.CodFornecedores & ")"
        Dim tab As DataTable = modiDB.GeraTabela(SQL, "tab")
        If Not tab Is Nothing Then
            If tab.Rows.Count > 0 Then
                For Each dr As DataRow In tab.Rows
                    Dim cProdutos As New clsLorealAcceraProdutos.cProdutos
                    cProdutos.TipoRegistro = "VMIB"
                    cProdutos.CNPJFornecedor = dr("CNPJFornecedor")
                    cProdutos.RazaoSocial = dr("NomeFornecedor")
                    cProdutos.CodigoProduto = dr("CodProdutos")
                    cProdutos.DescricaoProduto = dr("Descricao")
                    cProdutos.CodGrupo = dr("CodGrupo")
                    cProdutos.DescricaoGrupo = dr("NomeGrupo")
                    cProdutos.CodFamiliaGrupo = ""
                    cProdutos.DescFamiliaGrupo = ""
                    cProdutos.CodSubFamiliaDivisao = ""
                    cProdutos.DescSubFamiliaDivisao = ""
                    ' Packaging and hierarchy fields are fixed values: barcode type "E", unit
                    ' "UNIDADE"/"UN", volume 1000, and blank family and subfamily.
                    cProdutos.TipoCodigoBarra = "E"
                    cProdutos.EAN = dr("CodigoBarra")
                    cProdutos.TipoEmbalagem = "UNIDADE"
                    cProdutos.UnidadeVenda = "UN"
                    cProdutos.VolumeEmbalagem = 1000
                    cProdutos.Status = dr("Status")
                    cProdutos.DataCadastro = dr("DataCadastro")
                    clsProdutos.Produtos.ADD(cProdutos)
                    '----------------------------------------------------------------------------------------------------
                Next
            End If
        End If
    End Sub

    Private Sub GerarRelatorioVendedores(ByRef clsVendedores As clsLorealAcceraVendedores)
        '-------------------------------------------------------------------------------------------------------
        '1-Preenche o cabeçalho
        Dim arraycodEmpresas() As String = modi.Configuracao.CodEmpresas.Split(",")

        Dim cabecalho As New clsLorealAcceraVendedores.cCabecalho
        cabecalho.Arquivo = modi.Configuracao.Diretorio & "vmi_vend.txt"
        cabecalho.TipoRegistro = "VMIV"
        cabecalho.CNPJParceiro = modiDB.RetornaBranco(modi.SomenteNumeros(modiDB.PegaCampo("TAB_Empresas", "CNPJ", arraycodEmpresas(0), "", "", "Cod")))
        cabecalho.DataArquivo = Format(Now.AddDays(-1), "yyyyMMdd")
        clsVendedores.Cabecalho.ADD(cabecalho)


        SQL = "Select fun.Cod, "
        SQL &= " fun.Descricao, "
        SQL &= " fun.CPF, "
        SQL &= " Case fun.Ativo When 1 "
        SQL &= "      Then 1 "
        SQL &= "      Else 0 "
        SQL &= " End Status, "
        SQL &= " isnull(fun.Cargo, '') as Cargo, "
        SQL &= " isnull(fun.CodFuncionarios, 0) As CodGerente "
        SQL &= " From TAB_Funcionarios fun "
        ' Every employee is exported unless flagged as not selling; a null flag counts as a
        ' salesperson.
        SQL &= " Where isnull(fun.NaoRealizaVendas, 0) = 0 "
        Dim tab As DataTable = modiDB.GeraTabela(SQL, "tab")
        Dim Loreal As New MOD_LorealAccera
        If Not tab Is Nothing Then
            If tab.Rows.Count > 0 Then
                For Each dr As DataRow In tab.Rows
                    Dim cVendedores As New clsLorealAcceraVendedores.cVendedores
                    cVendedores.TipoRegistro = "VMIX"
                    cVendedores.CodVendedor = dr("Cod")
                    cVendedores.NomeVendedor = dr("Descricao")
                    cVendedores.CPFCNPJVendedor = dr("CPF")
                    cVendedores.Status = dr("Status")
                    ' The team field carries the employee's manager code, or 0 when no manager is
                    ' set.
                    cVendedores.Equipe = dr("CodGerente")
                    cVendedores.Regiao = ""
                    ' The free-text job title is translated by the helper's RetornaCargo mapping;
                    ' an empty title is passed as an empty string.
                    cVendedores.Cargo = Loreal.RetornaCargo(dr("Cargo"))
                    clsVendedores.Vendedores.ADD(cVendedores)
                    '----------------------------------------------------------------------------------------------------
                Next
            End If
        End If
    End Sub

#End Region

End Class
