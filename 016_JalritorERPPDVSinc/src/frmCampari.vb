Option Compare Text

Imports System.Data.SqlClient
Imports System.Globalization

''' <summary>
''' Campari export: once a day after HorarioSalvar (or for a typed period with Gerar) it writes the
''' fixed-width clientes, produtos, estoques, força de vendas and vendas files of the products of
''' the configured suppliers, sold by the configured companies, into Diretorio.
''' </summary>
Public Class frmCampari
    ''' <summary>
    ''' Source of Configuracao; replaced by a new instance after the settings dialog returns OK and
    ''' after each generation, so later reads use that instance's settings.
    ''' </summary>
    Private modi As New MOD_Modulo
    Private modiDB As New MOD_DB
    ''' <summary>
    ''' Shared by the handlers: an empty string means success, and any text containing "Erro" marks
    ''' a failure.
    ''' </summary>
    Private mensagem As String

    Private Sub frmCampari_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' The timer only starts when this connection test returns an empty message.
        mensagem = modi.TestaConexoes(True, False, False)
        If mensagem <> String.Empty Then
            msn.Text = mensagem
            msn.ForeColor = Color.Red
        Else
            tmrCampari.Enabled = True
            ' 600000 ms, so the generation condition is checked every ten minutes.
            tmrCampari.Interval = 600000
            msn.Text = "Em Operação."
            msn.ForeColor = Color.Green
        End If
    End Sub

    Private Sub frmCampari_Resize(sender As Object, e As EventArgs) Handles Me.Resize
        NotifyIcon1.Visible = True
        NotifyIcon1.Text = Text
        NotifyIcon1.BalloonTipTitle = Text
        NotifyIcon1.BalloonTipText = Text
        ' Minimising hides the window and leaves only the tray icon; a double-click on that icon
        ' brings the window back.
        If WindowState = FormWindowState.Minimized Then Hide()
    End Sub

    Private Sub frmCampari_MouseDoubleClick(sender As Object, e As MouseEventArgs) Handles NotifyIcon1.DoubleClick
        If WindowState = FormWindowState.Minimized Then Show()
        NotifyIcon1.Visible = False
        Me.WindowState = FormWindowState.Normal
        Me.ShowInTaskbar = True
    End Sub

    Private Sub frmCampari_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        ' Closing this form ends the whole application.
        Application.Exit()
    End Sub

    Private Sub picConfiguracao_Click(sender As Object, e As EventArgs) Handles picConfiguracao.Click
        ' The timer is paused while the settings dialog is open, so no tick generates files
        ' mid-edit, and it is restored to its earlier state afterwards.
        Dim timerAtivo As Boolean = tmrCampari.Enabled
        tmrCampari.Enabled = False
        Dim modiForm As New frmConfiguracoes
        If modiForm.ShowDialog = DialogResult.OK Then
            modi = New MOD_Modulo
        End If
        modiForm.Dispose()
        tmrCampari.Enabled = timerAtivo
    End Sub

    Private Sub btnGerar_Click(sender As Object, e As EventArgs) Handles btnGerar.Click
        ' The timer is re-enabled only after a successful generation.
        tmrCampari.Enabled = False
        For Each txt In {txtDataInicial, txtDataFinal}
            mensagem = modi.ValidaData(txt.Text)
            ' Option Compare Text makes this InStr ignore case.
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
            tmrCampari.Enabled = True
        End If
    End Sub

    Private Sub tmrCampari_Tick(sender As Object, e As EventArgs) Handles tmrCampari.Tick
        tmrCampari.Enabled = False
        ' Zero-padded 24-hour "HH:mm" strings order like times, for example "09:05" < "18:00";
        ' with HorarioSalvar 18:00 the first tick after 18:00 generates, and DataUltimaGeracao =
        ' Today blocks any further run that day.
        If Format(Now, "HH:mm") > Format(CDate(modi.Configuracao.HorarioSalvar), "HH:mm") And Today > modi.Configuracao.DataUltimaGeracao Then
            mensagem = GerarArquivos(Today, Today)
            If InStr(mensagem, "Erro") > 0 Then
                msn.Text = mensagem
                msn.ForeColor = Color.Red
                ' After a failure the timer stays disabled.
                Exit Sub
            End If
        End If
        tmrCampari.Enabled = True
    End Sub

    Private Shared Function LeData(texto As String) As Date
        ' Invariant culture with three exact patterns; "d/M/yyyy" accepts one-digit days and
        ' months, and any other text throws FormatException.
        Return Date.ParseExact(texto, {"dd/MM/yyyy", "d/M/yyyy", "dd/MM/yy"}, CultureInfo.InvariantCulture, DateTimeStyles.None)
    End Function

    ''' <summary>
    ''' Reads everything first and writes the five files only when every query succeeded, then
    ''' stores today as the last generation date.
    ''' </summary>
    Public Function GerarArquivos(dataInicial As Date, dataFinal As Date) As String
        ' Tested again here because the timer path reaches this method without going through Load.
        mensagem = modi.TestaConexoes(True, False, False)
        If mensagem <> String.Empty Then
            Return mensagem
        End If

        ' With SiglaFornecedor "ABC" the clients file is CLIENTES_ABC_ followed by dataFinal as
        ' yyyyMMdd and ".txt"; all five files share this suffix.
        Dim sufixo As String = "_" & modi.Configuracao.SiglaFornecedor & "_" & Format(dataFinal, "yyyyMMdd") & ".txt"
        Dim clientes As New clsCampariClientes
        Dim produtos As New clsCampariProdutos
        Dim estoques As New clsCampariEstoques
        Dim forcaVendas As New clsCampariForcaVendas
        Dim vendas As New clsCampariVendas

        Try
            ' Pipe-separated codes; an empty or non-numeric part makes CInt throw, which the Catch
            ' below turns into an error message. The first supplier's CNPJ goes into the file
            ' headers.
            Dim codFornecedores As String() = modi.Configuracao.CodFornecedores.Split("|"c)
            Dim cnpjFornecedor As String = Campo("Select isnull(CNPJ, '') as CNPJ From TAB_Clientes Where Cod = @Cod", "CNPJ", New SqlParameter("@Cod", CInt(codFornecedores(0))))

            ' Diretorio is joined without a separator, so it must end with "\".
            clientes.Cabecalho = New clsCampariClientes.cCabecalho With {.Arquivo = modi.Configuracao.Diretorio & "CLIENTES" & sufixo, .TipoRegisto = "0", .Identificador = "XM_CLIE", .CNPJFornecedor = cnpjFornecedor}
            produtos.Cabecalho = New clsCampariProdutos.cCabecalho With {.Arquivo = modi.Configuracao.Diretorio & "PRODUTOS" & sufixo, .TipoRegistoCabecalho = "0", .IdentificadorCabecalho = "XM_TABELA", .DataArquivo = Format(dataFinal, "yyyy-MM-dd"), .TipoRegistroIdentificador = "1"}
            estoques.Cabecalho = New clsCampariEstoques.cCabecalho With {.Arquivo = modi.Configuracao.Diretorio & "ESTOQUES" & sufixo, .TipoRegisto = "0", .Identificador = "XM_ESTQ", .CNPJFornecedor = cnpjFornecedor, .DataEstoque = Format(dataFinal, "yyyy-MM-dd")}
            forcaVendas.Cabecalho = New clsCampariForcaVendas.cCabecalho With {.Arquivo = modi.Configuracao.Diretorio & "FORCAVENDAS" & sufixo, .TipoRegisto = "0", .Identificador = "XM_FVEN", .CNPJFornecedor = cnpjFornecedor}
            vendas.Cabecalho = New clsCampariVendas.cCabecalho With {.Arquivo = modi.Configuracao.Diretorio & "VENDAS" & sufixo, .TipoRegisto = "0", .Identificador = "XM_VEND", .CNPJFornecedor = cnpjFornecedor}

            ' Every configured company is crossed with every supplier, and all of them feed the
            ' same five collections.
            For Each codEmpresa In modi.Configuracao.CodEmpresas.Split("|"c)
                Dim cnpjEmpresa As String = Campo("Select isnull(CNPJ, '') as CNPJ From TAB_Empresas Where Cod = @Cod", "CNPJ", New SqlParameter("@Cod", CInt(codEmpresa)))
                ' Overwritten for each company, so the products header keeps the CNPJ of the last
                ' company in the list.
                produtos.Cabecalho.CNPJAgenteDistribuicao = cnpjEmpresa
                For Each codFornecedor In codFornecedores
                    GeraVendas(CInt(codEmpresa), CInt(codFornecedor), dataInicial, dataFinal, cnpjEmpresa, clientes, forcaVendas, vendas)
                    GeraEstoques(CInt(codEmpresa), CInt(codFornecedor), dataFinal, cnpjEmpresa, estoques)
                Next
            Next
            ' Products depend only on the supplier, so they are read once per supplier rather than
            ' once per company.
            For Each codFornecedor In codFornecedores
                GeraProdutos(CInt(codFornecedor), produtos)
            Next
        Catch ex As Exception
            ' An error returns before any file is deleted or written, so files from an earlier run
            ' stay untouched.
            Return "Erro: Fora de Operacao. " & vbNewLine & ex.Message.ToString
        End Try

        ' Old files are removed only after every query has succeeded.
        For Each arquivo In {clientes.Cabecalho.Arquivo, produtos.Cabecalho.Arquivo, estoques.Cabecalho.Arquivo, forcaVendas.Cabecalho.Arquivo, vendas.Cabecalho.Arquivo}
            If IO.File.Exists(arquivo) Then IO.File.Delete(arquivo)
        Next
        clientes.Gerar()
        produtos.Gerar()
        estoques.Gerar()
        forcaVendas.Gerar()
        vendas.Gerar()

        ' The last generation date is stored only after all five files are written, which is what
        ' stops the timer from running again the same day.
        modi.Configuracao.DataUltimaGeracao = Today
        modi.SalvaConfiguracao(modi.Configuracao)
        modi = New MOD_Modulo
        Return ""
    End Function

    Private Function Campo(sql As String, nome As String, ParamArray parametros() As SqlParameter) As String
        Dim dt As DataTable = modiDB.GeraTabela(sql, "tab", parametros)
        ' No matching row gives an empty string, not an exception.
        If dt.Rows.Count = 0 Then Return String.Empty
        Return modiDB.RetornaBranco(dt.Rows(0)(nome))
    End Function

#Region "Geração Arquivos"

    ''' <summary>
    ''' One sales line per invoice item of the supplier's products; each buying customer once in the
    ''' customer and sales-force files.
    ''' </summary>
    Private Sub GeraVendas(codEmpresa As Integer, codFornecedor As Integer, dataInicial As Date, dataFinal As Date, cnpjEmpresa As String,
                           clientes As clsCampariClientes, forcaVendas As clsCampariForcaVendas, vendas As clsCampariVendas)
        Dim sql As String = "Select nt.CodClientes, nt.NumeroNota, nt.DataEmissao, it.CodProdutos, isnull(prod.Referencia, '') as Referencia, "
        sql &= " it.QuantidadeLiquida, it.ValorTotal, isnull(nt.CodVendedor, 0) as CodVendedor, "
        sql &= " isnull(fun.Descricao, '') as NomeVendedor, isnull(fun.CodFuncionarios, 0) as CodGerente, isnull(ger.Descricao, '') as NomeGerente, "
        sql &= " cli.Descricao as RazaoSocial, isnull(cli.Endereco, '') as Endereco, isnull(cli.Bairro, '') as Bairro, isnull(cli.CEP, '') as CEP, "
        sql &= " isnull(cid.Descricao, '') as Cidade, isnull(cid.Estado, '') as Estado, "
        sql &= " Case isnull(cli.CPF, '') When '' Then isnull(cli.CNPJ, '') Else cli.CPF End as CPFCNPJ "
        sql &= " From TAB_Notas nt "
        sql &= " Inner Join TAB_NotasItens it on it.CodNotas = nt.Cod "
        sql &= " Inner Join TAB_Produtos prod on prod.Cod = it.CodProdutos "
        sql &= " Inner Join TAB_ProdutosFornecedores prodF on prodF.CodProdutos = prod.Cod and prodF.CodClientes = @CodFornecedor "
        sql &= " Inner Join TAB_Clientes cli on cli.Cod = nt.CodClientes "
        sql &= " Left Join TAB_Cidades cid on cid.Cod = cli.CodCidades "
        sql &= " Left Join TAB_Funcionarios fun on fun.Cod = nt.CodVendedor "
        sql &= " Left Join TAB_Funcionarios ger on ger.Cod = fun.CodFuncionarios "
        ' Only invoices with Situacao 'N' are read; the range is half-open, with the end date
        ' moved one day later, so the whole final day is included and a one-day period runs from
        ' midnight to the next midnight.
        sql &= " Where nt.Situacao = 'N' and nt.CodEmpresas = @CodEmpresa "
        sql &= " and nt.DataEmissao >= @DataInicial and nt.DataEmissao < @DataFinal "
        sql &= " Order By nt.DataEmissao, nt.NumeroNota "

        Dim dt As DataTable = modiDB.GeraTabela(sql, "tab", New SqlParameter("@CodFornecedor", codFornecedor), New SqlParameter("@CodEmpresa", codEmpresa),
                                                New SqlParameter("@DataInicial", SqlDbType.DateTime) With {.Value = dataInicial.Date}, New SqlParameter("@DataFinal", SqlDbType.DateTime) With {.Value = dataFinal.Date.AddDays(1)})
        ' Seeded with the customers already collected in earlier company and supplier passes, so a
        ' customer who bought in several of them is written only once.
        Dim clientesGravados As New HashSet(Of String)(clientes.Cabecalho.Clientes.Itens.Cast(Of clsCampariClientes.cClientes).Select(Function(x) x.IdentificacaoCliente))

        For Each r As DataRow In dt.Rows
            ' CPF when it is filled, else CNPJ, reduced to digits; this one value is both the
            ' customer key and its document.
            Dim identificacao As String = modi.SomenteNumeros(r("CPFCNPJ"))
            Dim quantidade As Decimal = modiDB.RetornaZero(r("QuantidadeLiquida"))
            vendas.Cabecalho.Notas.Add(New clsCampariVendas.cNotas With {
                .TipoRegistro = "1", .CNPJAgenteDistribuicao = cnpjEmpresa, .IdentificacaoCliente = identificacao,
                .DataTransacao = Format(CDate(r("DataEmissao")), "yyyy-MM-dd"), .NumeroDocumento = r("NumeroNota").ToString,
                .CodigoProduto = CodigoProduto(r), .Quantidade = quantidade.ToString,
                .PrecoVenda = If(quantidade = 0, 0D, modiDB.RetornaZero(r("ValorTotal")) / quantidade).ToString,
                .CodigoVendedor = r("CodVendedor").ToString, .TipoDocumento = "1", .CEP = modi.SomenteNumeros(r("CEP")), .PedidoSugerido = "N"})

            ' HashSet.Add returns False for an identification already seen, which skips the
            ' customer and sales-force lines.
            If clientesGravados.Add(identificacao) Then
                clientes.Cabecalho.Clientes.Add(New clsCampariClientes.cClientes With {
                    .TipoRegistro = "1", .CNPJAgenteDistribuicao = cnpjEmpresa, .IdentificacaoCliente = identificacao,
                    .RazaoSocial = r("RazaoSocial"), .Endereco = r("Endereco"), .Bairro = r("Bairro"), .CEP = modi.SomenteNumeros(r("CEP")),
                    .Cidade = r("Cidade"), .Estado = r("Estado"), .CpfCnpjCliente = identificacao})
                ' The sales-force line comes from the customer's first sale in query order; the
                ' manager's code and name fill both the manager and the supervisor fields.
                forcaVendas.Cabecalho.ForcaVendas.Add(New clsCampariForcaVendas.cForcaVendas With {
                    .TipoRegistro = "1", .CNPJAgenteDistribuicao = cnpjEmpresa, .IdentificacaoCliente = identificacao,
                    .CodigoGerente = r("CodGerente").ToString, .NomeGerente = r("NomeGerente"),
                    .CodigoSupervisor = r("CodGerente").ToString, .NomeSupervisor = r("NomeGerente"),
                    .CodigoVendedor = r("CodVendedor").ToString, .NomeVendedor = r("NomeVendedor")})
            End If
        Next
    End Sub

    ''' <summary>
    ''' The stock of each lot of the supplier's active products on dataEstoque (the last kardex
    ''' balance up to that day).
    ''' </summary>
    Private Sub GeraEstoques(codEmpresa As Integer, codFornecedor As Integer, dataEstoque As Date, cnpjEmpresa As String, estoques As clsCampariEstoques)
        ' For each product and lot, the subquery takes the balance of the kardex row with the
        ' highest Cod before @DataEstoque; a lot with no such row reports 0.
        Dim sql As String = "Select distinct prod.Cod as CodProdutos, isnull(prod.Referencia, '') as Referencia, isnull(k.Lote, '') as Lote, "
        sql &= " Isnull((Select top(1) k1.EstoqueAtual From TAB_Kardex k1 "
        sql &= "   Where k1.CodProdutos = prod.Cod and k1.Lote = k.Lote and k1.CodEmpresas = k.CodEmpresas and k1.TipoEstoque = k.TipoEstoque "
        sql &= "   and k1.Data < @DataEstoque order by k1.Cod desc, k1.Data desc), 0) as EstoqueAtual "
        sql &= " From TAB_Produtos prod "
        sql &= " Inner Join TAB_Kardex k on k.CodProdutos = prod.Cod "
        sql &= " Inner Join TAB_ProdutosFornecedores prodF on prodF.CodProdutos = prod.Cod and prodF.CodClientes = @CodFornecedor "
        sql &= " Where prod.Ativo = 1 and k.CodEmpresas = @CodEmpresa and k.TipoEstoque = 1 "

        Dim dt As DataTable = modiDB.GeraTabela(sql, "tab", New SqlParameter("@CodFornecedor", codFornecedor), New SqlParameter("@CodEmpresa", codEmpresa),
                                                New SqlParameter("@DataEstoque", SqlDbType.DateTime) With {.Value = dataEstoque.Date.AddDays(1)})
        For Each r As DataRow In dt.Rows
            estoques.Cabecalho.Estoques.Add(New clsCampariEstoques.cEstoques With {
                .TipoRegistro = "1", .CNPJAgenteDistribuicao = cnpjEmpresa, .CodigoProduto = CodigoProduto(r),
                .QuantidadeEstoque = modiDB.RetornaZero(r("EstoqueAtual")).ToString, .CodigoLote = r("Lote").ToString})
        Next
    End Sub

    Private Sub GeraProdutos(codFornecedor As Integer, produtos As clsCampariProdutos)
        ' Inactive products are listed as well, marked "I" in StatusProduto.
        Dim sql As String = "Select prod.Cod as CodProdutos, prod.Descricao, isnull(prod.Referencia, '') as Referencia, isnull(prod.Ativo, 0) as Ativo, "
        sql &= " isnull(forn.CNPJ, '') as CNPJFornecedor, isnull(forn.Descricao, '') as RazaoSocialFornecedor "
        sql &= " From TAB_Produtos prod "
        sql &= " Inner Join TAB_ProdutosFornecedores prodF on prodF.CodProdutos = prod.Cod and prodF.CodClientes = @CodFornecedor "
        sql &= " Inner Join TAB_Clientes forn on forn.Cod = prodF.CodClientes "

        Dim dt As DataTable = modiDB.GeraTabela(sql, "tab", New SqlParameter("@CodFornecedor", codFornecedor))
        For Each r As DataRow In dt.Rows
            produtos.Cabecalho.Produtos.Add(New clsCampariProdutos.cProdutos With {
                .TipoRegistro = "2", .CNPJFornecedor = r("CNPJFornecedor"), .RazaoSocialFornecedor = r("RazaoSocialFornecedor"),
                .CodigoProduto = CodigoProduto(r), .TipoEmbalagem = "1", .NomeProduto = r("Descricao"),
                .StatusProduto = If(modiDB.RetornaBoolean(r("Ativo")), "A", "I")})
        Next
    End Sub

    ''' <summary>
    ''' The supplier's own code (Referencia) when the product has one, else the ERP code.
    ''' </summary>
    Private Shared Function CodigoProduto(r As DataRow) As String
        ' A Referencia of "  X12 " is written as "X12"; a blank one falls back to the ERP code in
        ' CodProdutos.
        Return If(r("Referencia").ToString.Trim <> "", r("Referencia").ToString.Trim, r("CodProdutos").ToString)
    End Function

#End Region

End Class
