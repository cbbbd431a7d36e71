' Runs a timer-driven exchange between the database reached through modi.WS_AlvoLin and
' point-of-sale files. On each tick it first imports every *.djm sale file in the configured
' reading folder. Each accepted sale, with its items and payments, goes to GravaSinvVenda, and the
' file then moves to a LIDOS subfolder. Next, if the clock is past DataUltimaGeracao, it queries
' products, clients, sellers, barcodes and pre-sales changed since that stamp and asks each
' clsDJPDV* object to Gerar its output. The timer is switched off while work runs and back on
' afterwards, so ticks never overlap. Option Compare Text makes every = and Select Case string
' test here ignore letter case.
Option Compare Text

Imports Jalritor.ERP.PDVSinc.Entidades
Imports System.Threading
Imports System.IO

''' <summary>
''' Tray-resident window that owns the sync timer tmrDJPDV and all import and export logic. The
''' shared modi instance supplies configuration, connection tests and the WS_AlvoLin query and save
''' calls.
''' </summary>
Public Class frmDJPDV

    ''' <summary>
    ''' Replaced with a new instance when the settings dialog returns OK and after each successful
    ''' generation, so later work never uses the instance that saved the configuration.
    ''' </summary>
    Dim modi As New MOD_Modulo
    ''' <summary>
    ''' Shared by Load, btnGerar_Click, the timer tick and GerarArquivos, which overwrites it with
    ''' its own connection-test result before returning.
    ''' </summary>
    Dim mensagem As String
    ''' <summary>
    ''' Used only by GeraCodigoBarras, to pass product codes through Formata.
    ''' </summary>
    Dim modiDJPDV As New MOD_DJPDV

    ''' <summary>
    ''' If modi.TestaConexoes returns any text, it is shown in red and the timer is left off.
    ''' Automatic sync then starts only after the settings dialog or a successful manual generation
    ''' turns the timer on.
    ''' </summary>
    Private Sub frmDJPDV_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        mensagem = modi.TestaConexoes(False, True, True)
        If mensagem <> String.Empty Then
            msn.Text = mensagem
            msn.ForeColor = Color.Red
        Else
            tmrDJPDV.Enabled = True
            ' The Windows Forms timer interval is in milliseconds, so TempoSincronizacaoDJPDV is
            ' read in that unit.
            tmrDJPDV.Interval = modi.Configuracao.TempoSincronizacaoDJPDV
            msn.Text = "Em Operação."
            msn.ForeColor = Color.Green
        End If

    End Sub

    Private Sub frmDJPDV_Resize(sender As Object, e As EventArgs) Handles Me.Resize

        ' The tray icon is made visible on every resize, not only on minimize. This lets the
        ' double-click handler bring the window back after it is hidden.
        NotifyIcon1.Visible = True
        NotifyIcon1.Text = Me.Text
        NotifyIcon1.BalloonTipTitle = Me.Text
        NotifyIcon1.BalloonTipText = Me.Text

        ' Minimizing hides the form completely, so from then on it is reachable only through the
        ' tray icon.
        If Me.WindowState = FormWindowState.Minimized Then
            Me.Hide()
        End If

    End Sub

    ''' <summary>
    ''' Handles the tray icon's double-click. It shows the form again, restores normal size and
    ''' removes the tray icon until the next resize.
    ''' </summary>
    Private Sub frmDJPDV_MouseDoubleClick(sender As Object, e As MouseEventArgs) Handles NotifyIcon1.DoubleClick

        If Me.WindowState = FormWindowState.Minimized Then
            Me.Show()
        End If

        NotifyIcon1.Visible = False
        Me.WindowState = FormWindowState.Normal
        Me.ShowInTaskbar = True

    End Sub

    ''' <summary>
    ''' Closing this window ends the whole application, including any other open forms.
    ''' </summary>
    Private Sub frmDJPDV_FormClosed(sender As Object, e As FormClosedEventArgs) Handles MyBase.FormClosed
        Application.Exit()
    End Sub

    ''' <summary>
    ''' The timer is stopped while the settings dialog is modal, so no tick can start an import or
    ''' generation with half-edited settings.
    ''' </summary>
    Private Sub picConfiguracao_Click(sender As Object, e As EventArgs) Handles picConfiguracao.Click
        tmrDJPDV.Enabled = False
        Dim formConfiguracoes As frmConfiguracoes
        If IsNothing(formConfiguracoes) Then
            formConfiguracoes = New frmConfiguracoes
            ' Only an OK result rebuilds modi, so cancelling keeps the configuration already in
            ' memory.
            If formConfiguracoes.ShowDialog = DialogResult.OK Then
                modi = New MOD_Modulo
            End If
            formConfiguracoes.Dispose()
        End If
        ' The timer is enabled here whatever the result, even when the connection test in Load had
        ' failed.
        tmrDJPDV.Enabled = True

    End Sub

    ''' <summary>
    ''' Manual trigger for the same generation that the timer performs. The timer is paused during
    ''' the run and resumed only on success.
    ''' </summary>
    Private Sub btnGerar_Click(sender As Object, e As EventArgs) Handles btnGerar.Click

        tmrDJPDV.Enabled = False
        mensagem = GerarArquivos()
        ' Failure is recognised only by the text "Erro" somewhere in the returned message, in any
        ' letter case. In that case the message is shown in red and the timer stays off.
        If InStr(mensagem, "Erro", CompareMethod.Text) > 0 Then
            msn.Text = mensagem
            msn.ForeColor = Color.Red
        Else
            MsgBox("Arquivos Gerados com Sucesso!")
            tmrDJPDV.Enabled = True
        End If

    End Sub

    ''' <summary>
    ''' One sync cycle: first import the sale files, then export changed master data when the stored
    ''' stamp has passed.
    ''' </summary>
    Private Sub tmrDJPDV_Tick(sender As Object, e As EventArgs) Handles tmrDJPDV.Tick

        ' Disabled first, so a slow import or a MsgBox raised inside VerificaArquivos cannot let
        ' another tick start the same work again.
        tmrDJPDV.Enabled = False

        ' Imports run on every tick, before the generation check, and whether or not generation
        ' follows.
        VerificaArquivos()

        ' Generation runs only when the current time is later than the stored last-generation
        ' stamp.
        If Now > modi.Configuracao.DataUltimaGeracao Then
            mensagem = GerarArquivos()
            If InStr(mensagem, "Erro", CompareMethod.Text) > 0 Then
                msn.Text = mensagem
                msn.ForeColor = Color.Red
                ' After a failed generation, the error stays on screen and the timer resumes, so
                ' the next tick retries from the same stored stamp.
                tmrDJPDV.Enabled = True
                Exit Sub
            End If

        End If

        tmrDJPDV.Enabled = True

    End Sub

    ''' <summary>
    ''' Returns an empty string on success, the connection-test text if a connection fails, or an
    ''' "Erro:" message if anything throws. All five lists are queried first, and only then are the
    ''' non-empty ones written. If an exception occurs, the stamp and counter are not saved, so the
    ''' next run queries the same window again. Outputs already written by earlier Gerar calls in
    ''' that run are not undone.
    ''' </summary>
    Private Function GerarArquivos() As String

        mensagem = modi.TestaConexoes(False, True, True)
        If mensagem <> String.Empty Then
            Return mensagem
        End If

        Dim clsProdutos As New clsDJPDVProdutos
        Dim clsClientes As New clsDJPDVClientes
        Dim clsVendedores As New clsDJPDVVendedores
        Dim clsCodigoBarras As New clsDJPDVCodigoBarra
        Dim clsPreVendas As New clsDJPDVPreVenda
        Try

            ' Each Gera* method replaces the list on the object it receives. Those lists are then
            ' read through the same variables by the Count checks below.
            GeraProdutos(clsProdutos)

            GeraClientes(clsClientes)

            GeraVendedores(clsVendedores)

            GeraCodigoBarras(clsCodigoBarras)

            GeraPreVendas(clsPreVendas)

            ' Output files are produced in the order clients, products, sellers, barcodes,
            ' pre-sales. A list that came back empty produces no call to Gerar.
            If clsClientes.ListaClientes.Count > 0 Then
                clsClientes.Gerar()
            End If

            If clsProdutos.ListaProdutos.Count > 0 Then
                clsProdutos.Gerar()
            End If

            If clsVendedores.ListaVendedores.Count > 0 Then
                clsVendedores.Gerar()
            End If

            If clsCodigoBarras.ListaCodigoBarra.Count > 0 Then
                clsCodigoBarras.Gerar()
            End If

            If clsPreVendas.ListaPreVenda.Count > 0 Then
                clsPreVendas.Gerar()
                ' Counter incremented only when a pre-sale output was actually generated. It is
                ' persisted together with the stamp by SalvaConfiguracao.
                modi.Configuracao.CodControlePreVendaDJPDV += 1
            End If

        Catch ex As Exception
            Return "Erro: Fora de Operacao. " & vbNewLine & ex.Message.ToString
        End Try

        ' The stamp is taken after all queries, in the dd/MM/yyyy HH:mm form that the queries
        ' parse with SQL Server style 103. Seconds are dropped and the filters use >=, so rows
        ' changed during that minute are fetched again next time.
        modi.Configuracao.DataUltimaGeracao = Format(Now(), "dd/MM/yyyy HH:mm") 'Encerra gerando
        modi.SalvaConfiguracao(modi.Configuracao)

        ' Fresh instance for the next cycle, created after the configuration has been saved.
        modi = New MOD_Modulo
        Return ""

    End Function

    ''' <summary>
    ''' Builds the barcode list from a UNION of two sources, both limited to active products. Type 1
    ''' rows are the explicit barcodes of products whose product row or barcode row changed since
    ''' the stamp. Type 2 rows use the product code itself as a barcode for products changed since
    ''' the stamp. UNION also removes exact duplicate rows. The list is assigned even when empty.
    ''' </summary>
    Private Sub GeraCodigoBarras(ByRef clsCodigoBarras As clsDJPDVCodigoBarra)

        Dim CodEmpresas As String = modi.Configuracao.CodEmpresaDJPDV
        Dim listaCodigoBarra As New List(Of clsDJPDVCodigoBarra.cCodigoBarra)
        Dim objCodigoBarra As clsDJPDVCodigoBarra.cCodigoBarra

        Dim strSql As String = "DECLARE @DataUltimaGeracao as DATETIME " & vbNewLine
        ' The stored stamp is spliced into the text and converted with style 103, which reads the
        ' day before the month. For example, a stamp of 03/04 means the third of April, not March
        ' the fourth.
        strSql &= "SELECT @DataUltimaGeracao = convert(Datetime, '" & modi.Configuracao.DataUltimaGeracao & "', 103) " & vbNewLine

        strSql &= " SELECT prodCB.CodProdutos, prodCB.CodigoBarra, 1 as Tipo " & vbNewLine
        strSql &= " FROM TAB_ProdutosCodigoBarra prodCB " & vbNewLine
        strSql &= " INNER JOIN TAB_Produtos prod ON prodCB.CodProdutos = prod.cod " & vbNewLine
        strSql &= " WHERE prod.Ativo = '1' " & vbNewLine
        strSql &= " AND (prod.DataUltimaAlteracao >= @DataUltimaGeracao " & vbNewLine
        strSql &= " OR prodCB.DataUltimaAlteracao >= @DataUltimaGeracao) " & vbNewLine

        strSql &= " UNION " & vbNewLine

        ' Casting the code to varchar in both columns matches the text columns of the first
        ' SELECT, so the UNION can combine them.
        strSql &= " SELECT convert(varchar,prod.Cod) as CodProdutos, convert(varchar,prod.Cod) as CodigoBarra, 2 as Tipo " & vbNewLine
        strSql &= " From TAB_Produtos prod " & vbNewLine
        strSql &= " WHERE prod.Ativo = '1' " & vbNewLine
        strSql &= " AND prod.DataUltimaAlteracao >= @DataUltimaGeracao " & vbNewLine

        Dim odtADO As DataTable = modi.WS_AlvoLin.GeraTabelaWeb(strSql)

        If Not odtADO Is Nothing Then
            If odtADO.Rows.Count > 0 Then
                For Each odr As DataRow In odtADO.Rows
                    objCodigoBarra = New clsDJPDVCodigoBarra.cCodigoBarra
                    objCodigoBarra.CodigoProduto = odr("CodProdutos")

                    ' Explicit barcodes are passed through as stored. Product codes used as
                    ' barcodes go through Formata with 6 and True.
                    If odr("Tipo") = 1 Then
                        objCodigoBarra.CodigoBarrasAdicional = odr("CodigoBarra")
                    Else
                        objCodigoBarra.CodigoBarrasAdicional = modiDJPDV.Formata(odr("CodigoBarra"), 6, True)
                    End If

                    listaCodigoBarra.Add(objCodigoBarra)
                Next

            End If
        End If

        ' Assigned even when no rows came back or the table is Nothing, so GerarArquivos always
        ' finds a list to count.
        clsCodigoBarras.ListaCodigoBarra = listaCodigoBarra

    End Sub

    ''' <summary>
    ''' Collects employees changed since the stamp who are active and not flagged as non-selling, as
    ''' code and name pairs.
    ''' </summary>
    Private Sub GeraVendedores(ByRef clsVendedores As clsDJPDVVendedores)

        Dim CodEmpresas As String = modi.Configuracao.CodEmpresaDJPDV
        Dim ListaVendedores As New List(Of clsDJPDVVendedores.cVendedores)
        Dim objVendedor As clsDJPDVVendedores.cVendedores

        Dim strSql As String = "DECLARE @DataUltimaGeracao as DATETIME " & vbNewLine
        strSql &= "SELECT @DataUltimaGeracao = convert(Datetime, '" & modi.Configuracao.DataUltimaGeracao & "', 103) " & vbNewLine

        strSql &= " SELECT func.Cod as Codigo," & vbNewLine
        strSql &= " func.Descricao as Nome" & vbNewLine
        strSql &= " from TAB_Funcionarios func" & vbNewLine
        ' A null NaoRealizaVendas counts as 0, so employees with no value in that column are
        ' treated as sellers.
        strSql &= " Where isnull(func.NaoRealizaVendas,0) = '0' " & vbNewLine
        strSql &= " and func.Ativo = '1' " & vbNewLine
        strSql &= " and func.DataUltimaAlteracao >= @DataUltimaGeracao " & vbNewLine

        Dim odtADO As DataTable = modi.WS_AlvoLin.GeraTabelaWeb(strSql)

        If Not odtADO Is Nothing Then
            If odtADO.Rows.Count > 0 Then
                For Each odr As DataRow In odtADO.Rows
                    objVendedor = New clsDJPDVVendedores.cVendedores
                    objVendedor.Codigo = odr("Codigo")
                    objVendedor.Nome = odr("Nome")

                    ListaVendedores.Add(objVendedor)
                Next
            End If
        End If

        clsVendedores.ListaVendedores = ListaVendedores

    End Sub

    ''' <summary>
    ''' Collects every client changed since the stamp. Inactive clients are included, with their
    ''' FlagAtivo, so a deactivation also reaches the output. The inner join with TAB_Cidades leaves
    ''' out clients with no matching city row.
    ''' </summary>
    Private Sub GeraClientes(ByRef clsClientes As clsDJPDVClientes)

        Dim CodEmpresas As String = modi.Configuracao.CodEmpresaDJPDV
        Dim listaClientes As New List(Of clsDJPDVClientes.cClientes)
        Dim objCliente As clsDJPDVClientes.cClientes

        Dim strSql As String = "DECLARE @DataUltimaGeracao as DATETIME " & vbNewLine
        strSql &= "SELECT @DataUltimaGeracao = convert(Datetime, '" & modi.Configuracao.DataUltimaGeracao & "', 103) " & vbNewLine

        strSql &= " SELECT cli.cod AS Codigo, " & vbNewLine
        ' The name is prefixed with the code, so client 15 named "Loja" is sent as "15 - Loja".
        strSql &= " convert(varchar,cli.cod) + ' - ' + cli.Descricao as Nome, " & vbNewLine
        strSql &= " cli.Endereco, " & vbNewLine
        strSql &= " cli.EnderecoNumero as Numero, " & vbNewLine
        strSql &= " cli.EnderecoComplemento as Complemento, " & vbNewLine
        strSql &= " cli.Bairro, " & vbNewLine
        strSql &= " cid.CodCidadeIBGE as Cidade, " & vbNewLine
        strSql &= " cid.Estado as UF, " & vbNewLine
        strSql &= " cli.CEP, " & vbNewLine
        strSql &= " cli.DataUltimaAlteracao, " & vbNewLine
        ' CPF is preferred. CNPJ is used only when CPF is null or empty, and the result is an
        ' empty string when both are missing.
        strSql &= " CASE ISNULL(cli.CPF, '') WHEN '' then ISNULL(cli.CNPJ, '') ELSE ISNULL(cli.CPF, '') END as CPF_CNPJ, " & vbNewLine
        strSql &= " isnull(cli.Ativo,0) as FlagAtivo " & vbNewLine
        strSql &= " FROM TAB_Clientes cli " & vbNewLine
        strSql &= " INNER JOIN TAB_Cidades cid ON cli.CodCidades = cid.Cod " & vbNewLine
        strSql &= " WHERE cli.DataUltimaAlteracao >= @DataUltimaGeracao " & vbNewLine

        Dim odtADO As DataTable = modi.WS_AlvoLin.GeraTabelaWeb(strSql)

        If Not odtADO Is Nothing Then
            If odtADO.Rows.Count > 0 Then
                For Each odr As DataRow In odtADO.Rows
                    objCliente = New clsDJPDVClientes.cClientes
                    objCliente.Codigo = odr("Codigo")
                    objCliente.Nome = odr("Nome")
                    objCliente.Endereco = odr("Endereco")
                    objCliente.Numero = odr("Numero")
                    objCliente.Complemento = odr("Complemento")
                    objCliente.Bairro = odr("Bairro")
                    objCliente.CodigoCidade = odr("Cidade")
                    objCliente.UF = odr("UF")
                    objCliente.CEP = odr("CEP")

                    ' When modi.RetornaZero of the document yields 0, the field is sent empty
                    ' instead of as the raw stored value.
                    If modi.RetornaZero(odr("CPF_CNPJ")) = 0 Then
                        objCliente.CPF_CNPJ = ""
                    Else
                        objCliente.CPF_CNPJ = odr("CPF_CNPJ")
                    End If

                    ' The last-change date is sent as the registration date, in ddMMyyyy form.
                    objCliente.DataCadastro = Format(odr("DataUltimaAlteracao"), "ddMMyyyy")
                    objCliente.FlagAtivo = odr("FlagAtivo")
                    listaClientes.Add(objCliente)
                Next

            End If
        End If

        clsClientes.ListaClientes = listaClientes

    End Sub

    ''' <summary>
    ''' Collects products that have a price above zero in the configured price table and where
    ''' something relevant changed since the stamp. That means the product row, its price, its
    ''' type-1 stock for the configured company, or any of its barcodes. Inactive products are not
    ''' filtered out; their FlagAtivo is sent instead.
    ''' </summary>
    Private Sub GeraProdutos(ByRef clsProdutos As clsDJPDVProdutos)

        Dim CodEmpresas As String = modi.Configuracao.CodEmpresaDJPDV
        Dim ListaProdutos As New List(Of clsDJPDVProdutos.cProdutos)
        Dim objProduto As clsDJPDVProdutos.cProdutos

        Dim strSql As String = "DECLARE @CodEmpresas as Int " & vbNewLine
        ' The company code and price-table code are assigned as quoted text to Int variables, so
        ' the database converts them on assignment.
        strSql &= "SELECT @CodEmpresas = '" & CodEmpresas & "' " & vbNewLine
        strSql &= "DECLARE @CodProdutosPrecosTipos as Int " & vbNewLine
        strSql &= "SELECT @CodProdutosPrecosTipos = '" & modi.Configuracao.CodTabelaPrecoDJPDV & "' " & vbNewLine
        strSql &= "DECLARE @DataUltimaGeracao as DATETIME " & vbNewLine
        strSql &= "SELECT @DataUltimaGeracao = convert(Datetime, '" & modi.Configuracao.DataUltimaGeracao & "', 103) " & vbNewLine

        strSql &= " SELECT prod.Cod as Codigo, " & vbNewLine
        ' Takes the most recently changed barcode of the product, or a single space when it has
        ' none.
        strSql &= " ISNULL((SELECT TOP 1 prodCB.CodigoBarra " & vbNewLine
        strSql &= "    FROM TAB_ProdutosCodigoBarra prodCB " & vbNewLine
        strSql &= "    WHERE prodCB.CodProdutos = prod.Cod " & vbNewLine
        strSql &= "    ORDER BY prodCB.DataUltimaAlteracao DESC), ' ') as CodigoBarra, " & vbNewLine
        strSql &= " prod.Descricao as DescricaoProduto, " & vbNewLine
        strSql &= " ISNULL(prodPreco.Preco, 0) as PrecoVenda, " & vbNewLine

        ' Among TAB_ProdutosICMS rows with UF 'I' for company 0 or the configured company, DESC
        ' ordering puts the company-specific row first. Company 0 serves as the fallback. With no
        ' row at all, CST defaults to '40'.
        strSql &= " ISNULL((Select top 1 prodICMS.CST " & vbNewLine
        strSql &= "    from TAB_ProdutosICMS prodICMS " & vbNewLine
        strSql &= "    where prodICMS.CodProdutos = prod.Cod " & vbNewLine
        strSql &= "        and prodICMS.UF = 'I' " & vbNewLine
        strSql &= "        and prodICMS.CodEmpresas in (0 , @CodEmpresas) " & vbNewLine
        strSql &= "    order by prodICMS.CodEmpresas DESC), '40') as SituacaoTributaria, " & vbNewLine
        ' CSOSN is a constant 0 here, so the CSOSN tests in the mapping below can never match.
        strSql &= "0 as CSOSN, " & vbNewLine
        strSql &= " ISNULL((Select top 1 prodICMS.Aliquota " & vbNewLine
        strSql &= "    from TAB_ProdutosICMS prodICMS " & vbNewLine
        strSql &= "    where prodICMS.CodProdutos = prod.Cod " & vbNewLine
        strSql &= "        and prodICMS.UF = 'I' " & vbNewLine
        strSql &= "        and prodICMS.CodEmpresas in (0 , @CodEmpresas) " & vbNewLine
        ' Rate chosen by the same company-specific-then-company-0 rule as the CST, defaulting to
        ' the text '0,00' when no row exists.
        strSql &= "    order by prodICMS.CodEmpresas DESC), '0,00') as ICMS, " & vbNewLine

        strSql &= " isnull(prod.Ativo,0) as FlagAtivo, " & vbNewLine
        strSql &= " isnull(prod.NCM,'') as NCM, " & vbNewLine
        ' The stock expression is produced by modi.SQLEstoqueAtual for the configured company and
        ' the product code column, and is embedded as a subquery column.
        strSql &= modi.SQLEstoqueAtual(CodEmpresas, 1, "prod.cod", "", "") & " as QuantidadeEstoque, " & vbNewLine
        strSql &= " isnull(prod.CEST,'') as CEST, " & vbNewLine
        ' Every product is marked as stock-controlled.
        strSql &= " 'S' as ControlaEstoque " & vbNewLine
        strSql &= " FROM TAB_Produtos prod  " & vbNewLine
        ' Left join, but the WHERE clause requires a price above zero, so products without a price
        ' row in the chosen table are still excluded.
        strSql &= " LEFT OUTER JOIN TAB_ProdutosPrecos prodPreco ON prod.Cod = prodPreco.CodProdutos " & vbNewLine
        strSql &= "    And prodPreco.CodProdutosPrecosTipos = @CodProdutosPrecosTipos " & vbNewLine
        strSql &= " WHERE ISNULL(prodPreco.Preco, 0) > 0  " & vbNewLine
        strSql &= " and (prod.DataUltimaAlteracao >= @DataUltimaGeracao  " & vbNewLine
        strSql &= "    Or prodPreco.DataUltimaAlteracao >=  @DataUltimaGeracao  " & vbNewLine
        strSql &= "    Or prod.Cod in ( " & vbNewLine
        strSql &= "        Select est.CodProdutos From  " & vbNewLine
        strSql &= "        TAB_ProdutosEstoque est " & vbNewLine
        strSql &= "        where est.CodEmpresas in (@CodEmpresas)  " & vbNewLine
        strSql &= "        and est.TipoEstoque = 1 " & vbNewLine
        strSql &= "        and est.DataUltimaAlteracao >= @DataUltimaGeracao)  " & vbNewLine
        strSql &= "    Or prod.Cod in ( " & vbNewLine
        strSql &= "        Select prodCB.CodProdutos " & vbNewLine
        strSql &= "        from TAB_ProdutosCodigoBarra prodCB " & vbNewLine
        strSql &= "        Where prodCB.DataUltimaAlteracao >= @DataUltimaGeracao) " & vbNewLine
        strSql &= " ) "

        Dim odtADO As DataTable = modi.WS_AlvoLin.GeraTabelaWeb(strSql)

        If Not odtADO Is Nothing Then
            If odtADO.Rows.Count > 0 Then
                For Each odr As DataRow In odtADO.Rows
                    objProduto = New clsDJPDVProdutos.cProdutos
                    objProduto.Codigo = odr("Codigo")
                    objProduto.CodigoBarras = odr("CodigoBarra")
                    objProduto.DescricaoProduto = odr("DescricaoProduto")
                    objProduto.PrecoVenda = odr("PrecoVenda")

                    'LEGENDA: I - SERVIÇO ISS;  F - SUBSTITUIDOS; T - TRIBUTADOS
                    '0=Tributada integralmente
                    '10=Tributada com cobrança de substituição tributária (ST)
                    '20=Com redução da BC 60 = Icms cobrado anteriormente por substituição tributária
                    '30=Isenta com cobrança ICMS ST
                    '40=Isenta sem cobrança ICMS ST
                    '41=Outros com cobrança de ICMS
                    '51=Outros sem cobrança de ICMS
                    If odr("SituacaoTributaria") = "60" Or odr("CSOSN") = "500" Then
                        ' Only the CST decides the letter: 60 gives F, 40 gives I, 00 gives T, and
                        ' anything else gives I. For example, CST 10 ends up as I.
                        objProduto.SituacaoTributaria = "F"
                    ElseIf odr("SituacaoTributaria") = "40" Or odr("CSOSN") = "102" Then
                        objProduto.SituacaoTributaria = "I"
                    ElseIf odr("SituacaoTributaria") = "00" Or odr("CSOSN") = "101" Then
                        objProduto.SituacaoTributaria = "T"
                    Else
                        objProduto.SituacaoTributaria = "I"
                    End If

                    ' The rate column may be the default text '0,00' or a numeric value, and is
                    ' assigned as returned.
                    objProduto.ICMS = odr("ICMS")
                    objProduto.FlagAtivo = odr("FlagAtivo")
                    objProduto.NCM = odr("NCM")
                    objProduto.QuantidadeEstoque = odr("QuantidadeEstoque")
                    objProduto.Cest = odr("CEST")
                    objProduto.ControlaEstoque = odr("ControlaEstoque")
                    ListaProdutos.Add(objProduto)
                Next
            End If
        End If

        ' Assigned even when empty, like the other Gera methods.
        clsProdutos.ListaProdutos = ListaProdutos

    End Sub

    ''' <summary>
    ''' Builds the pre-sale headers with an embedded client, then the items of exactly those
    ''' pre-sales with an embedded product. It uses two queries that are linked by the pre-sale
    ''' number.
    ''' </summary>
    Private Sub GeraPreVendas(ByRef clsPreVenda As clsDJPDVPreVenda)

        Dim strSql As String
        ' Without a configured status code, the method returns before assigning either list on
        ' clsPreVenda.
        If String.IsNullOrEmpty(modi.Configuracao.CodStatusPreVenda) Then Exit Sub

        Dim CodEmpresas As String = modi.Configuracao.CodEmpresaDJPDV

        Dim listaPreVenda As New List(Of clsDJPDVPreVenda.cPreVenda)
        Dim listaPreVendaItens As New List(Of clsDJPDVPreVenda.cPreVendaItens)

        ' Headers are limited to the configured company, the configured status and a change since
        ' the stamp. The inner joins also require at least one item and a client with a city.
        strSql = "DECLARE @CodEmpresas as Int " & vbNewLine
        strSql &= "SELECT @CodEmpresas = '" & CodEmpresas & "' " & vbNewLine
        strSql &= "DECLARE @DataUltimaGeracao as DATETIME " & vbNewLine
        strSql &= "SELECT @DataUltimaGeracao = convert(Datetime, '" & modi.Configuracao.DataUltimaGeracao & "', 103) " & vbNewLine

        strSql &= " SELECT pre.cod as NumeroPreVenda, " & vbNewLine
        ' Totals are summed over the item rows of each pre-sale, which is why the header columns
        ' are repeated in the GROUP BY.
        strSql &= " sum(pit.Total) as SubTotal, " & vbNewLine
        strSql &= " sum(isnull(pit.AcrescimoValor,0) * pit.Quantidade) as ValorAcrescimo, " & vbNewLine
        ' Discount is the per-unit item discounts times quantity, plus the header discount. For
        ' example, an item with quantity 2 and unit discount 1.50, another with no discount, and a
        ' header discount of 3 give 2×1.50 + 0 + 3 = 6.
        strSql &= " sum(isnull(pit.DescontoValor,0) * pit.Quantidade) + isnull(pre.ValorDesconto,0) as ValorDesconto, " & vbNewLine
        strSql &= " pre.TotalVenda as TotalDeItens, " & vbNewLine
        strSql &= " pre.Observacoes, " & vbNewLine
        strSql &= " pre.Data as DataHoraEmissao, " & vbNewLine
        strSql &= " pre.codClientes as CodCliente, " & vbNewLine
        strSql &= " isnull(convert(varchar, pre.CodFuncionarios), '') as CodVendedor, " & vbNewLine
        strSql &= " convert(varchar,cli.cod) + ' - ' + cli.Descricao as Nome, " & vbNewLine
        strSql &= " cli.Endereco, " & vbNewLine
        strSql &= " cli.EnderecoNumero as Numero, " & vbNewLine
        strSql &= " cli.EnderecoComplemento as Complemento, " & vbNewLine
        strSql &= " cli.Bairro, " & vbNewLine
        strSql &= " cid.CodCidadeIBGE as Cidade, " & vbNewLine
        strSql &= " cid.Estado as UF, " & vbNewLine
        strSql &= " cli.CEP, " & vbNewLine
        strSql &= " CASE ISNULL(cli.CPF, '') WHEN '' then ISNULL(cli.CNPJ, '') ELSE ISNULL(cli.CPF, '') END as CPF_CNPJ " & vbNewLine
        strSql &= " FROM TAB_PreVenda pre " & vbNewLine
        strSql &= " INNER JOIN TAB_PreVendaItens pit on pre.cod = pit.CodPreVenda " & vbNewLine
        strSql &= " INNER JOIN TAB_Clientes cli on pre.codClientes = cli.Cod " & vbNewLine
        strSql &= " INNER JOIN TAB_Cidades cid ON cli.CodCidades = cid.Cod " & vbNewLine
        strSql &= " WHERE pre.CodEmpresas in (@CodEmpresas) " & vbNewLine
        ' The status code is inserted as is, with no quotes, so it must be numeric text.
        strSql &= " and pre.Status = " & modi.Configuracao.CodStatusPreVenda
        strSql &= " and pre.DataUltimaAlteracao >= @DataUltimaGeracao " & vbNewLine
        strSql &= " GROUP BY pre.cod, pre.ValorDesconto, pre.TotalVenda, pre.Observacoes, pre.Data, pre.codClientes, pre.CodFuncionarios, cli.cpf, cli.CNPJ, " & vbNewLine
        strSql &= " cli.Cod, cli.Descricao, cli.Endereco, cli.EnderecoNumero, cli.CEP, cli.EnderecoComplemento, cli.Bairro, cid.CodCidadeIBGE, cid.Estado " & vbNewLine

        Dim odtADO As DataTable

        Dim objPreVenda As clsDJPDVPreVenda.cPreVenda

        ' Called through Me.modi, which is the same field used elsewhere.
        odtADO = Me.modi.WS_AlvoLin.GeraTabelaWeb(strSql)

        If Not odtADO Is Nothing Then
            If odtADO.Rows.Count > 0 Then
                For Each odr As DataRow In odtADO.Rows
                    objPreVenda = New clsDJPDVPreVenda.cPreVenda
                    objPreVenda.NumeroPreVenda = odr("NumeroPreVenda")
                    objPreVenda.DataHoraEmissao = odr("DataHoraEmissao")
                    objPreVenda.Observacoes = odr("Observacoes")
                    objPreVenda.SubTotal = odr("SubTotal")
                    objPreVenda.ValorAcrescimo = odr("ValorAcrescimo")
                    objPreVenda.ValorDesconto = odr("ValorDesconto")
                    objPreVenda.TotaldeItens = odr("TotalDeItens")
                    objPreVenda.CodCliente = odr("CodCliente")
                    objPreVenda.CodVendedor = odr("CodVendedor")

                    ' Each pre-sale carries its own client copy built from the joined columns,
                    ' using the same field rules as GeraClientes.
                    objPreVenda.Cliente = New clsDJPDVClientes.cClientes
                    With objPreVenda.Cliente
                        .Codigo = odr("CodCliente")
                        .Nome = odr("Nome")
                        .Endereco = odr("Endereco")
                        .Numero = odr("Numero")
                        .Complemento = odr("Complemento")
                        .Bairro = odr("Bairro")
                        .CodigoCidade = odr("Cidade")
                        .UF = odr("UF")
                        .CEP = odr("CEP")

                        ' Same document rule as in GeraClientes: a value that modi.RetornaZero
                        ' turns into 0 is sent as an empty string.
                        .CPF_CNPJ = If(Me.modi.RetornaZero(odr("CPF_CNPJ")) = 0, "", odr("CPF_CNPJ"))

                    End With

                    listaPreVenda.Add(objPreVenda)
                Next

            End If
        End If

        ' The item query needs only the company code, for the ICMS lookups and the stock
        ' expression. It has no date filter, because the pre-sale list already limits it.
        strSql = "DECLARE @CodEmpresas as Int " & vbNewLine
        strSql &= "SELECT @CodEmpresas = '" & CodEmpresas & "' " & vbNewLine & vbNewLine

        strSql &= " SELECT it.CodPreVenda as NumeroPreVenda," & vbNewLine
        strSql &= " it.CodProdutos, " & vbNewLine
        strSql &= " it.Quantidade, " & vbNewLine
        strSql &= " it.Preco as PrecoUnitario, " & vbNewLine
        strSql &= " isnull(it.DescontoValor,0) * it.Quantidade as ValorDesconto, " & vbNewLine
        strSql &= " isnull(it.AcrescimoValor,0) * it.Quantidade as ValorAcrescimo, " & vbNewLine
        strSql &= " it.Total as TotalLiquido, " & vbNewLine
        strSql &= " isnull(prod.NCM,'') as NCM, " & vbNewLine
        strSql &= " prod.Descricao as DescricaoProduto, " & vbNewLine
        strSql &= " ISNULL((Select top 1 prodICMS.CST " & vbNewLine
        strSql &= "    from TAB_ProdutosICMS prodICMS " & vbNewLine
        strSql &= "    where prodICMS.CodProdutos = prod.Cod " & vbNewLine
        strSql &= "        and prodICMS.UF = 'I' " & vbNewLine
        strSql &= "        and prodICMS.CodEmpresas in (0 , @CodEmpresas) " & vbNewLine
        strSql &= "    order by prodICMS.CodEmpresas DESC), '40') as SituacaoTributaria, " & vbNewLine
        strSql &= " 0 as CSOSN, " & vbNewLine
        strSql &= " ISNULL((Select top 1 prodICMS.Aliquota " & vbNewLine
        strSql &= "    from TAB_ProdutosICMS prodICMS " & vbNewLine
        strSql &= "    where prodICMS.CodProdutos = prod.Cod " & vbNewLine
        strSql &= "        and prodICMS.UF = 'I' " & vbNewLine
        strSql &= "        and prodICMS.CodEmpresas in (0 , @CodEmpresas) " & vbNewLine
        strSql &= "    order by prodICMS.CodEmpresas DESC), '0,00') as ICMS, " & vbNewLine

        strSql &= modi.SQLEstoqueAtual(CodEmpresas, 1, "prod.cod", "", "") & " as QuantidadeEstoque, " & vbNewLine
        strSql &= " isnull(prod.CEST,'') as CEST " & vbNewLine
        strSql &= " FROM TAB_PreVendaItens it " & vbNewLine
        strSql &= " INNER JOIN TAB_Produtos prod on prod.Cod = it.CodProdutos " & vbNewLine
        ' The IN list is the comma-joined pre-sale numbers. For example, numbers 7 and 9 give "in
        ' (7,9)".
        strSql &= " WHERE it.CodPreVenda in (" & String.Join(",", listaPreVenda.Select(Function(x) x.NumeroPreVenda).ToList) & ") "

        ' With no pre-sales the IN list would be empty, "in ()", so the query is skipped and the
        ' table treated as absent.
        If listaPreVenda.Count > 0 Then
            odtADO = Me.modi.WS_AlvoLin.GeraTabelaWeb(strSql)
        Else
            odtADO = Nothing
        End If
        Dim objPreVendaItens As clsDJPDVPreVenda.cPreVendaItens
        If Not odtADO Is Nothing Then
            If odtADO.Rows.Count > 0 Then
                For Each odr As DataRow In odtADO.Rows
                    objPreVendaItens = New clsDJPDVPreVenda.cPreVendaItens
                    objPreVendaItens.NumeroPreVenda = odr("NumeroPreVenda")
                    objPreVendaItens.CodProduto = odr("CodProdutos")
                    objPreVendaItens.PrecoUnitario = odr("PrecoUnitario")
                    objPreVendaItens.Quantidade = odr("Quantidade")
                    objPreVendaItens.ValorAcrescimo = odr("ValorAcrescimo")
                    objPreVendaItens.ValorDesconto = odr("ValorDesconto")
                    objPreVendaItens.TotalLiquido = odr("TotalLiquido")
                    objPreVendaItens.NCM = odr("NCM")

                    objPreVendaItens.Produto = New clsDJPDVProdutos.cProdutos
                    objPreVendaItens.Produto.Codigo = odr("CodProdutos")
                    ' The product code doubles as the barcode for pre-sale items, instead of the
                    ' barcode lookup used in GeraProdutos.
                    objPreVendaItens.Produto.CodigoBarras = odr("CodProdutos")
                    objPreVendaItens.Produto.DescricaoProduto = odr("DescricaoProduto")
                    'LEGENDA: I - SERVIÇO ISS;  F - SUBSTITUIDOS; T - TRIBUTADOS
                    '0=Tributada integralmente
                    '10=Tributada com cobrança de substituição tributária (ST)
                    '20=Com redução da BC 60 = Icms cobrado anteriormente por substituição tributária
                    '30=Isenta com cobrança ICMS ST
                    '40=Isenta sem cobrança ICMS ST
                    '41=Outros com cobrança de ICMS
                    '51=Outros sem cobrança de ICMS
                    If odr("SituacaoTributaria") = "60" Or odr("CSOSN") = "500" Then
                        objPreVendaItens.Produto.SituacaoTributaria = "F"
                    ElseIf odr("SituacaoTributaria") = "40" Or odr("CSOSN") = "102" Then
                        objPreVendaItens.Produto.SituacaoTributaria = "I"
                    ElseIf odr("SituacaoTributaria") = "00" Or odr("CSOSN") = "101" Then
                        objPreVendaItens.Produto.SituacaoTributaria = "T"
                    Else
                        objPreVendaItens.Produto.SituacaoTributaria = "I"
                    End If
                    objPreVendaItens.Produto.ICMS = odr("ICMS")
                    objPreVendaItens.Produto.QuantidadeEstoque = odr("QuantidadeEstoque")
                    objPreVendaItens.Produto.Cest = odr("CEST")
                    listaPreVendaItens.Add(objPreVendaItens)

                Next
            End If
        End If

        ' Both lists are assigned, and an empty item list is kept when there were no headers.
        clsPreVenda.ListaPreVenda = listaPreVenda
        clsPreVenda.ListaPreVendaItens = listaPreVendaItens

    End Sub

    ''' <summary>
    ''' Imports each *.djm file in the reading folder, one file at a time. Each file gets its own
    ''' lists of sales, items and payments, linked by Chave. Lines are dispatched on their first
    ''' three characters, and fields are split on "|". After the last line, each sale is sent with
    ''' its own items and payments, and the file is renamed into LIDOS. A failure in any file is
    ''' reported, and that file stays in place for the next tick.
    ''' </summary>
    Private Sub VerificaArquivos()

        ' The folder is used as a prefix when building the LIDOS path below, as well as for the
        ' file search.
        Dim diretorio As String = modi.Configuracao.DiretorioLeituraDJPDV
        Dim d As DirectoryInfo = New DirectoryInfo(diretorio)
        Dim vLinhaLidaDJMF As String = String.Empty
        Dim vTipoOperacao As String = String.Empty
        Dim vTipoDocumento As String = String.Empty
        Dim intNumeroNotaFiscal As Integer = 1 'deve criar chave de 1 a 99999
        Dim vIDCartao As String = String.Empty
        ' Holds the installment count from the most recent TEF line; the name does not match that
        ' use.
        Dim vTarifaCartao As Integer = 1
        Dim vTipoCartao As Char
        Dim vDebito As Decimal = 0
        Dim vCredito As Decimal = 0
        ' Reused for every line. Field positions below are zero-based indexes into this split
        ' list.
        Dim vDsCampos As New List(Of String)

        Dim ListaNotas As List(Of TAB_SincVendas)
        Dim ListaNotasItens As List(Of TAB_SincVendasItens)
        Dim ListaNotasFormas As List(Of TAB_SincVendasFormasPagamento)
        Dim objNotas As TAB_SincVendas
        Dim objNotasItens As TAB_SincVendasItens
        Dim objNotasFormas As TAB_SincVendasFormasPagamento

        'Para cada arquivo de venda
        For Each Arquivo As FileInfo In d.GetFiles("*.djm")

            ' Kept as the full path, for both reading and the final move.
            Dim NomeArquivoDJM As String = Arquivo.FullName

            Dim strArquivo As StreamReader = Nothing
            ' Each file has its own Try, so one bad file does not stop the others from being
            ' imported.
            Try ' importa itens
                strArquivo = New StreamReader(NomeArquivoDJM)
                ' The lists are recreated per file, but intNumeroNotaFiscal is not reset, so Chave
                ' keeps growing across all files in one call.
                ListaNotas = New List(Of TAB_SincVendas)
                ListaNotasFormas = New List(Of TAB_SincVendasFormasPagamento)
                ListaNotasItens = New List(Of TAB_SincVendasItens)

                Do While strArquivo.BaseStream.CanRead() = True
                    vLinhaLidaDJMF = strArquivo.ReadLine()
                    ' ReadLine returns Nothing only at the end of the file; a blank line is read on.
                    If vLinhaLidaDJMF Is Nothing Then Exit Do
                    ' faz verificações antes de gravar no banco de dados
                    vTipoDocumento = Mid(vLinhaLidaDJMF, 1, 3)
                    ' The codes are compared case-insensitively because of Option Compare Text.
                    ' Lines with any other prefix are ignored.
                    Select Case vTipoDocumento
                        Case "DOC" 'notas
                            vDsCampos = vLinhaLidaDJMF.Split("|").ToList
                            ' Field 5 is the operation code. Only "RV" creates a sale; this
                            ' comparison uses Equals and is case-sensitive.
                            vTipoOperacao = vDsCampos(5)
                            If vTipoOperacao.Equals("RV") Then
                                ' A sale is kept only when field 23 is "N". Otherwise the line is
                                ' skipped, but the key counter still advances.
                                If vDsCampos(23) = "N" Then
                                    objNotas = New TAB_SincVendas
                                    objNotas.CodEmpresa = modi.Configuracao.CodEmpresaDJPDV
                                    objNotas.CodClientes = vDsCampos(12)
                                    ' Field 26 is the seller. When modi.RetornaZero gives 0 or
                                    ' less, seller 1 is used.
                                    objNotas.CodFuncionarios = IIf(modi.RetornaZero(vDsCampos(26)) > 0, modi.RetornaZero(vDsCampos(26)), 1)
                                    ' Field 7 is the issue date, rearranged by AjustaData.
                                    objNotas.DataEmissao = AjustaData(vDsCampos(7))
                                    ' Field 4 is the note number, which the DIT, DPG, DPT and TPA
                                    ' lines use to check that their sale was accepted.
                                    objNotas.NumeroNota = vDsCampos(4)
                                    objNotas.Serie = "CF"
                                    objNotas.Modelo = vDsCampos(31)
                                    objNotas.Especie = "C1"
                                    objNotas.CodNaturezaOperacao = modi.Configuracao.CodNaturezaOperacaoDJPDV
                                    ' Field 17 is the products total. Dots are replaced by commas
                                    ' before conversion, and the result is rounded to two places.
                                    objNotas.ValorTotalProduto = Format(modi.RetornaZero(vDsCampos(17).Replace(".", ",")), "0.00")

                                    'Verifica se é acrescimo ou desconto
                                    If modi.RetornaZero(vDsCampos(18)) > 0 Then
                                        ' Field 18 is a signed adjustment: positive becomes an
                                        ' increase, and negative becomes a discount stored as a
                                        ' positive amount. For example, -5.50 gives a discount of
                                        ' 5.50 and no increase.
                                        vDebito = 0
                                        vCredito = Format(modi.RetornaZero(vDsCampos(18).Replace(".", ",")), "0.00")
                                    ElseIf modi.RetornaZero(vDsCampos(18)) < 0 Then
                                        vDebito = Format(modi.RetornaZero(vDsCampos(18).Replace(".", ",")), "0.00")
                                        vDebito = vDebito * (-1)
                                        vCredito = 0
                                    Else
                                        vDebito = 0
                                        vCredito = 0
                                    End If
                                    objNotas.ValorDescontos = vDebito
                                    objNotas.ValorAcrescimos = vCredito

                                    ' Note total = products total + increase − discount. For
                                    ' example, 100.00 with a -5.50 adjustment gives 94.50.
                                    objNotas.ValorTotalNota = Format(modi.RetornaZero(vDsCampos(17).Replace(".", ",")) + vCredito - vDebito, "0.00")
                                    objNotas.MensagemNota = vDsCampos(29)
                                    objNotas.CodTerminal = vDsCampos(1)
                                    ' Field 25 is the pre-sale number, converted to an integer
                                    ' through modi.RetornaZero.
                                    objNotas.CodPreVenda = Convert.ToInt32(modi.RetornaZero(vDsCampos(25)))

                                    ' The key links this sale to the item and payment lines that
                                    ' follow it in the file.
                                    objNotas.Chave = intNumeroNotaFiscal
                                    ListaNotas.Add(objNotas)

                                End If
                            End If

                            ' The counter advances on every DOC line, accepted or not, so keys
                            ' stay unique within a call.
                            intNumeroNotaFiscal = intNumeroNotaFiscal + 1
                        Case "DIT" 'Itens
                            vDsCampos = vLinhaLidaDJMF.Split("|").ToList
                            ' Field 13 must be "N" for the item to be used.
                            If vDsCampos(13) = "N" Then
                                ' The note number in field 4 must match an accepted sale. The item
                                ' is then attached to the last accepted sale, so it must follow
                                ' that sale's DOC line.
                                If (ListaNotas.Count > 0 And ListaNotas.Where(Function(x) x.NumeroNota = vDsCampos(4)).Count > 0) Then
                                    objNotasItens = New TAB_SincVendasItens
                                    objNotasItens.CodProdutos = vDsCampos(7)
                                    objNotasItens.Quantidade = Format(modi.RetornaZero(vDsCampos(8).Replace(".", ",")), "0.000")
                                    objNotasItens.Unitario = Format(modi.RetornaZero(vDsCampos(9).Replace(".", ",")), "0.000")
                                    ' Total = quantity (field 8) × unit price (field 9), rounded
                                    ' to two places. For example, 3 × 4.25 = 12.75.
                                    Dim TotalItem As Decimal = Format(modi.RetornaZero(vDsCampos(8).Replace(".", ",")) * modi.RetornaZero(vDsCampos(9).Replace(".", ",")), "0.00")
                                    objNotasItens.Total = TotalItem

                                    objNotasItens.ST = IIf(vDsCampos(11) = "F", "60", IIf(vDsCampos(11) = "I", "40", "00"))
                                    objNotasItens.CSOSN = IIf(vDsCampos(11) = "F", 500, IIf(vDsCampos(11) = "I", "102", "101"))

                                    ' Field 12 is the ICMS rate, and it decides whether the item
                                    ' is taxed or exempt.
                                    Dim Aliquota As Decimal = Format(modi.RetornaZero(vDsCampos(12).Replace(".", ",")), "0.00")
                                    objNotasItens.PercentualAliquotaICM = Aliquota
                                    objNotasItens.ValorBase = IIf(Aliquota > 0, TotalItem, 0)
                                    ' With rate 18 and total 12.75, the base is 12.75 and the ICMS
                                    ' is 12.75/100×18 = 2.295, with no exempt amount. With rate 0,
                                    ' the whole 12.75 is exempt.
                                    objNotasItens.ValorICM = IIf(Aliquota > 0, ((TotalItem / 100) * Aliquota), 0)
                                    objNotasItens.ValorIsentoICM = IIf(Aliquota = 0, TotalItem, 0)

                                    ' Letter F uses CFOP 5.405, and all other letters use 5.102.
                                    objNotasItens.CFOP = IIf(vDsCampos(11) = "F", "5.405", "5.102")

                                    'ValorDescontoUnitario
                                    Dim Desconto As Decimal = Format(modi.RetornaZero(vDsCampos(10).Replace(".", ",")), "0.00")
                                    ' Only a negative field 10 counts as a discount, stored as a
                                    ' positive amount. Zero or positive values give 0.
                                    objNotasItens.ValorDescontoUnitario = IIf(Desconto < 0, Desconto * (-1), 0)

                                    ' The item's key is taken from the last accepted sale, not
                                    ' from the sale that matched on note number.
                                    objNotasItens.Chave = ListaNotas.Last.Chave
                                    ListaNotasItens.Add(objNotasItens)
                                End If

                            End If

                        Case "DPG" 'pagamentos
                            vDsCampos = vLinhaLidaDJMF.Split("|").ToList
                            ' Only payment lines whose type in field 6 is "DH" are recorded, as
                            ' payment form 1 on the configured cash bank.
                            If vDsCampos(6) = "DH" Then
                                ' Same note-number check as DIT, with the payment attached to the
                                ' last accepted sale.
                                If (ListaNotas.Count > 0 And ListaNotas.Where(Function(x) x.NumeroNota = vDsCampos(4)).Count > 0) Then
                                    objNotasFormas = New TAB_SincVendasFormasPagamento
                                    objNotasFormas.CodFormaPagamento = 1
                                    objNotasFormas.CodBancos = modi.Configuracao.BancoCaixaVendasDJPDV
                                    ' The payment date is the sale's issue date. The value comes
                                    ' from field 8.
                                    objNotasFormas.Data = ListaNotas.Last.DataEmissao
                                    objNotasFormas.Valor = Format(modi.RetornaZero(vDsCampos(8).Replace(".", ",")), "0.00")
                                    objNotasFormas.Chave = ListaNotas.Last.Chave
                                    ListaNotasFormas.Add(objNotasFormas)
                                End If

                            End If
                        ' Adds field 8 of a "DH" line to the most recently recorded payment,
                        ' whichever sale that belongs to.
                        Case "DPT" 'pagamentos do dinheiro
                            vDsCampos = vLinhaLidaDJMF.Split("|").ToList
                            If vDsCampos(6) = "DH" Then
                                If (ListaNotas.Count > 0 And ListaNotas.Where(Function(x) x.NumeroNota = vDsCampos(4)).Count > 0) Then
                                    Try
                                        ' If there is no payment yet, Last throws, and the empty
                                        ' Catch drops the amount so reading can continue.
                                        ListaNotasFormas.Last.Valor = ListaNotasFormas.Last.Valor + Format(modi.RetornaZero(vDsCampos(8).Replace(".", ",")), "0.00")
                                    Catch ex As Exception

                                    End Try

                                End If
                            End If
                        ' Card payment recorded as form 5, with no note-number check.
                        Case "DPA" 'pagamentos cartão a vista
                            vDsCampos = vLinhaLidaDJMF.Split("|").ToList
                            ' Field 6 is the date and field 7 the value.
                            objNotasFormas = New TAB_SincVendasFormasPagamento
                            objNotasFormas.CodFormaPagamento = 5
                            objNotasFormas.CodBancos = modi.Configuracao.BancoCaixaVendasDJPDV
                            objNotasFormas.Data = AjustaData(vDsCampos(6))
                            objNotasFormas.Valor = Format(modi.RetornaZero(vDsCampos(7).Replace(".", ",")), "0.00")
                            ' If no sale has been accepted yet, Last throws, and the outer handler
                            ' abandons the whole file.
                            objNotasFormas.Chave = ListaNotas.Last.Chave
                            ListaNotasFormas.Add(objNotasFormas)

                        Case "TEF"
                            vDsCampos = vLinhaLidaDJMF.Split("|").ToList
                            vIDCartao = ""
                            vTarifaCartao = 1
                            vTipoCartao = Nothing
                            vIDCartao = vDsCampos(7)
                            ' Card data from this line (ID in field 7, installment count in field
                            ' 8, type in field 12) is kept for the TPA lines that follow, until
                            ' the next TEF line.
                            vTarifaCartao = Convert.ToInt32(modi.RetornaZero(vDsCampos(8)))
                            ' "C" gives type "0", and any other value gives type "1".
                            vTipoCartao = IIf(vDsCampos(12) = "C", "0", "1")
                        Case "TPA"
                            vDsCampos = vLinhaLidaDJMF.Split("|").ToList
                            ' Each TPA line becomes one installment of a form-3 card payment on
                            ' the last accepted sale. It carries the values from the latest TEF
                            ' line.
                            If (ListaNotas.Count > 0 And ListaNotas.Where(Function(x) x.NumeroNota = vDsCampos(4)).Count > 0) Then
                                objNotasFormas = New TAB_SincVendasFormasPagamento
                                ' Field 5 is the installment number, field 6 the date and field 7
                                ' the value.
                                objNotasFormas.CodFormaPagamento = 3
                                objNotasFormas.CodBancos = modi.Configuracao.BancoCaixaVendasDJPDV
                                objNotasFormas.Data = AjustaData(vDsCampos(6))
                                objNotasFormas.Valor = Format(modi.RetornaZero(vDsCampos(7).Replace(".", ",")), "0.00")
                                objNotasFormas.ParcelaCartao = vDsCampos(5)
                                objNotasFormas.IDCartao = vIDCartao
                                objNotasFormas.TipoCartao = vTipoCartao
                                objNotasFormas.TotalParcelasCartao = vTarifaCartao
                                objNotasFormas.CodBandeiraCartao = modi.Configuracao.CodBandeiraCartaoDJPDV
                                objNotasFormas.Chave = ListaNotas.Last.Chave
                                ListaNotasFormas.Add(objNotasFormas)
                            End If
                        ' A FIM line ends reading even if more lines follow.
                        Case "FIM"
                            Exit Do
                    End Select

                Loop
                ' The reader is closed before the file is moved, since the move cannot happen
                ' while the file is still open.
                strArquivo.Close()
                Dim ds As DataSet
                Dim dsItens As DataSet
                Dim dsNew As DataSet

                ' One GravaSinvVenda call per accepted sale, with an empty DataSet as dsNew.
                For Each nota In ListaNotas
                    ' Only the payments and items whose Chave matches this sale go into its
                    ' DataSets.
                    ds = CriaDataSetFormas(ListaNotasFormas.Where(Function(x) x.Chave = nota.Chave).ToList)
                    dsItens = CriaDataSetItens(ListaNotasItens.Where(Function(x) x.Chave = nota.Chave).ToList)
                    dsNew = New DataSet
                    Me.modi.WS_AlvoLin.GravaSinvVenda(nota.CodEmpresa, nota.CodClientes, "", "", nota.CodFuncionarios, nota.DataEmissao _
                                                     , nota.NumeroNota, nota.Serie, nota.Modelo, nota.Especie, nota.CodNaturezaOperacao _
                                                     , nota.ValorTotalProduto, "", nota.ValorTotalNota, nota.ValorDescontos, "" _
                                                     , nota.ValorAcrescimos, "", "", "", "", "" _
                                                     , "", nota.MensagemNota, nota.CodTerminal, "", "" _
                                                     , "", "", "", "", "" _
                                                     , "", 0, "", "", "" _
                                                     , dsItens, ds, "", modi.Configuracao.CodUsuario, 0, "", "", nota.CodPreVenda, dsNew, 0)
                Next


                ' The path is built by plain concatenation, so DiretorioLeituraDJPDV must end with
                ' a backslash and contain a LIDOS folder. The stamp is day, month, year, hour,
                ' minute and second. For example, "cx1.djm" becomes "cx1_", then those
                ' fourteen digits, then ".txt".
                Dim NomeArquivoLido As String = diretorio & "LIDOS\" & Arquivo.Name.Replace(Arquivo.Extension, "") & "_" & Format(DateTime.Now, "ddMMyyyyHHmmss") & ".txt"
                File.Move(NomeArquivoDJM, NomeArquivoLido)
                Thread.Sleep(500)

            Catch ex As Exception
                ' The file is not moved, so it is read again on the next tick. Sales already sent
                ' before the failure are sent again in that case.
                If strArquivo IsNot Nothing Then strArquivo.Close()
                MsgBox("Não foi possivel realizar a importação. " & ex.Message, MsgBoxStyle.Information, "Atenção!")
            End Try

        Next

    End Sub

    ''' <summary>
    ''' Builds the "Financeiro" DataSet for one sale, with one row per payment.
    ''' </summary>
    Private Function CriaDataSetFormas(listaFormas As List(Of TAB_SincVendasFormasPagamento)) As DataSet
        Dim ds As New DataSet
        ds.Tables.Add(CriaDTFormas())
        Dim dr As DataRow
        For Each forma In listaFormas
            dr = ds.Tables(0).NewRow()
            dr("CodFormasPagamento") = forma.CodFormaPagamento
            dr("Data") = forma.Data
            dr("Valor") = forma.Valor
            dr("CodBancos") = forma.CodBancos
            ' Card-only columns are left as DBNull when the property is Nothing.
            If Not IsNothing(forma.ParcelaCartao) Then
                dr("ParcelaCartao") = forma.ParcelaCartao
            End If
            If Not IsNothing(forma.TotalParcelasCartao) Then
                dr("TotalParcelasCartao") = forma.TotalParcelasCartao
            End If
            If Not IsNothing(forma.TipoCartao) Then
                dr("TipoCartao") = forma.TipoCartao
            End If

            ' IDCartao is always written. It holds the value from the latest TEF line for card
            ' installments.
            dr("IDCartao") = forma.IDCartao
            ' The card brand is written under the same TipoCartao test, not a test of its own.
            If Not IsNothing(forma.TipoCartao) Then
                dr("CodBandeirasCartao") = forma.CodBandeiraCartao
            End If
            ds.Tables(0).Rows.Add(dr)
        Next
        Return ds

    End Function

    ''' <summary>
    ''' Builds the "NotasItens" DataSet for one sale, with one row per item.
    ''' </summary>
    Private Function CriaDataSetItens(listaItens As List(Of TAB_SincVendasItens)) As DataSet
        Dim ds As New DataSet
        ' Only the columns assigned below are filled; every other column in CriaDTItens stays
        ' DBNull, including DescricaoProduto.
        ds.Tables.Add(CriaDTItens())
        Dim dr As DataRow
        For Each Item In listaItens
            dr = ds.Tables(0).NewRow()
            dr("CodProdutos") = Item.CodProdutos
            dr("Quantidade") = Item.Quantidade
            dr("Preco") = Item.Unitario
            dr("Total") = Item.Total
            dr("ST") = Item.ST
            dr("CSOSN") = Item.CSOSN
            dr("PercentualAliquotaICM") = Item.PercentualAliquotaICM
            dr("ValorBase") = Item.ValorBase
            dr("ValorICM") = Item.ValorICM
            dr("ValorIsentoICM") = Item.ValorIsentoICM
            dr("CFOP") = Item.CFOP
            dr("ValorDescontoUnitario") = Item.ValorDescontoUnitario
            ds.Tables(0).Rows.Add(dr)
        Next
        Return ds

    End Function

    ''' <summary>
    ''' Reorders an 8-character year-month-day value into day/month/year with slashes.
    ''' </summary>
    Private Function AjustaData(Data As String) As String
        Dim strAux As String = String.Empty

        If Data.Length = 8 Then 'dataNF
            strAux += Mid(Data, 7, 2) & "/" 'dia
            strAux += Mid(Data, 5, 2) & "/" 'mes
            strAux += Mid(Data, 1, 4) 'ano
        Else
            ' Values of any other length are returned unchanged.
            strAux = Data
        End If

        Return strAux

    End Function

    ''' <summary>
    ''' Schema of the items table handed to GravaSinvVenda through CriaDataSetItens. Assigned values
    ''' are converted to these column types when set.
    ''' </summary>
    Private Function CriaDTItens() As DataTable

        Dim dt As New DataTable
        dt.Columns.Add("CodProdutos", GetType(Integer))
        dt.Columns.Add("DescricaoProduto", GetType(String))
        dt.Columns.Add("Quantidade", GetType(Decimal))
        dt.Columns.Add("Preco", GetType(Decimal))
        dt.Columns.Add("Total", GetType(Decimal))
        dt.Columns.Add("ST", GetType(String))
        dt.Columns.Add("CSOSN", GetType(String))
        dt.Columns.Add("PercentualAliquotaICM", GetType(Decimal))
        dt.Columns.Add("ValorBase", GetType(Decimal))
        dt.Columns.Add("ValorICM", GetType(Decimal))
        dt.Columns.Add("ValorIsentoICM", GetType(Decimal))
        dt.Columns.Add("ValorOutrasICM", GetType(Decimal))
        dt.Columns.Add("ValorISSQN", GetType(Decimal))
        dt.Columns.Add("AliqISSQN", GetType(Decimal))
        dt.Columns.Add("CFOP", GetType(String))
        dt.Columns.Add("AliquotaTotalTributos", GetType(Decimal))
        dt.Columns.Add("ValorTotalTributos", GetType(Decimal))
        dt.Columns.Add("ObservacoesNF", GetType(String))
        dt.Columns.Add("CodProdutosGradeTipo", GetType(Integer))
        dt.Columns.Add("AliquotaTotalTributosFederal", GetType(Decimal))
        dt.Columns.Add("ValorTotalTributosFederal", GetType(Decimal))
        dt.Columns.Add("AliquotaTotalTributosEstadual", GetType(Decimal))
        dt.Columns.Add("ValorTotalTributosEstadual", GetType(Decimal))
        dt.Columns.Add("AliquotaTotalTributosMunicipal", GetType(Decimal))
        dt.Columns.Add("ValorTotalTributosMunicipal", GetType(Decimal))
        dt.Columns.Add("PercentualDesconto", GetType(Decimal))
        dt.Columns.Add("CodRegrasPromocoes", GetType(Integer))
        dt.Columns.Add("ValorFrete", GetType(Decimal))
        dt.Columns.Add("ValorDescontoUnitario", GetType(Decimal))
        ' The table name travels with the DataSet passed to GravaSinvVenda.
        dt.TableName = "NotasItens"
        Return dt

    End Function

    ''' <summary>
    ''' Schema of the payments table handed to GravaSinvVenda through CriaDataSetFormas.
    ''' </summary>
    Private Function CriaDTFormas() As DataTable

        Dim dtF As New DataTable
        dtF.Columns.Add("CodFormasPagamento", GetType(Integer))
        ' Data is a string column because payment dates come from AjustaData or the sale's issue
        ' date as text.
        dtF.Columns.Add("Data", GetType(String))
        dtF.Columns.Add("Valor", GetType(Decimal))
        dtF.Columns.Add("CodBancos", GetType(Integer))
        dtF.Columns.Add("CodBandeirasCartao", GetType(Integer))
        dtF.Columns.Add("ChequeNumero", GetType(String))
        dtF.Columns.Add("IDCartao", GetType(String))
        dtF.Columns.Add("TipoCartao", GetType(Integer))
        dtF.Columns.Add("ParcelaCartao", GetType(Integer))
        dtF.Columns.Add("TotalParcelasCartao", GetType(Integer))
        ' The table name travels with the DataSet passed to GravaSinvVenda.
        dtF.TableName = "Financeiro"
        Return dtF

    End Function

End Class
