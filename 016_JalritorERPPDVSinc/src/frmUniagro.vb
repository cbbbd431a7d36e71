' Builds three Uniagro text exports (branches, products and stock positions) from ERP queries,
' either automatically from a one-minute timer or manually over a typed date range. Both paths
' disable the timer, call GerarArquivos and read its returned string, where any text containing
' "Erro" counts as failure. GerarArquivos fills all three export objects through the GeraDados*
' methods and then calls Gerar on each. The shared modi instance supplies directory, company list,
' supplier list, save time and last generation date. After a successful run modi is replaced, so
' later reads go through a new instance. Option Compare Text makes string comparisons in this file
' case-insensitive.
Option Compare Text

Imports Jalritor.Util.Forms.Menssagens
Imports Jalritor.Util

Public Class frmUniagro

    ''' <summary>
    ''' Replaced with a new instance after the settings dialog returns OK and after each successful
    ''' generation, so later reads of Configuracao go through that new instance.
    ''' </summary>
    Dim modi As New MOD_Modulo
    Dim modiDB As New MOD_DB
    Dim mensagem As String
    ''' <summary>
    ''' DataCorrente is today's date with no time part and dates every export file name.
    ''' </summary>
    Dim DataCorrente, DataMovimento As Date
    ''' <summary>
    ''' Set only when the user confirms closing, so the Disposed handler ends the whole application
    ''' only in that case.
    ''' </summary>
    Dim flgFechar As Boolean = False

    ''' <summary>
    ''' GetProcessesByName includes the current process, so UBound is 0 when only this instance runs
    ''' and 1 or more when another process has the same name.
    ''' </summary>
    Public Function PrevInstance() As Boolean
        If UBound(Process.GetProcessesByName(Process.GetCurrentProcess.ProcessName)) > 0 Then
            Return True
        End If

        Return False
    End Function

    Private Sub frmUniagro_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        If MsgBox("Confirma fechamento da aplicação?", vbYesNo, "Atenção") = MsgBoxResult.Yes Then
            e.Cancel = False
            flgFechar = True
        Else
            e.Cancel = True
        End If
    End Sub

    ''' <summary>
    ''' The timer starts only if the Uniagro ERP module is active at load, and the manual button is
    ''' shown only then. Only RegraDeNegocioException is caught here and reported, so any other
    ''' exception leaves this handler.
    ''' </summary>
    Private Sub frmUniagro_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        Try

            DataCorrente = Format(Now, "dd/MM/yyyy")
            DataMovimento = DataCorrente.AddDays(-1)

            btnGerar.Visible = False
            If PDVSinc.UtilPDVSinc.ModuloAtivoERP(UtilPDVSinc.ModulosERP.Uniagro) Then
                tmrUniagro.Enabled = True
                tmrUniagro.Interval = 60000
                msn.Text = "Serviço Em Operação..."
                msn.ForeColor = Color.Green
                btnGerar.Visible = True
            Else
                tmrUniagro.Enabled = False
                msn.Text = "Módulo não contratado! Entre em contato com o suporte."
                msn.ForeColor = Color.Red
            End If


        Catch ex As Util.Forms.Menssagens.RegraDeNegocioException
            Dim n As New Util.Forms.Menssagens.Notificator
            n.asButtonOK() _
            .notification(ex)
        End Try

    End Sub

    Private Sub frmUniagro_Disposed(sender As Object, e As EventArgs) Handles Me.Disposed

        If flgFechar = True Then
            Application.Exit()
        End If

    End Sub

    ''' <summary>
    ''' On OK, modi is rebuilt so later ticks and generations read through the new instance.
    ''' </summary>
    Private Sub picConfiguracao_Click(sender As Object, e As EventArgs) Handles picConfiguracao.Click


        Dim frm As frmConfiguracoes
        If IsNothing(frm) Then
            frm = New frmConfiguracoes
            If frm.ShowDialog() = Windows.Forms.DialogResult.OK Then
                modi = New MOD_Modulo
            End If
            frm.Dispose()
        End If

    End Sub

    ''' <summary>
    ''' The tray icon is shown on every resize, and minimizing hides the form, so the icon is then
    ''' the only way back in.
    ''' </summary>
    Private Sub frmUniagro_Resize(sender As Object, e As EventArgs) Handles Me.Resize

        NotifyIcon1.Visible = True
        NotifyIcon1.Text = Me.Text
        NotifyIcon1.BalloonTipTitle = Me.Text
        NotifyIcon1.BalloonTipText = Me.Text

        If Me.WindowState = FormWindowState.Minimized Then
            Me.Hide()
        End If
    End Sub

    ''' <summary>
    ''' Restores the window from the tray, hides the icon again and puts the form back on the
    ''' taskbar.
    ''' </summary>
    Private Sub NotifyIcon1_MouseDoubleClick(sender As Object, e As MouseEventArgs) Handles NotifyIcon1.MouseDoubleClick
        If Me.WindowState = FormWindowState.Minimized Then
            Me.Show()
        End If
        NotifyIcon1.Visible = False
        Me.WindowState = FormWindowState.Normal
        Me.ShowInTaskbar = True
    End Sub

    ''' <summary>
    ''' The timer is switched off for the whole check so a long generation cannot start another tick
    ''' before it ends.
    ''' </summary>
    Private Sub tmrUniagro_Tick(sender As Object, e As EventArgs) Handles tmrUniagro.Tick

        DataCorrente = Format(Now, "dd/MM/yyyy")
        DataMovimento = DataCorrente.AddDays(-1)
        tmrUniagro.Enabled = False

        Dim hora As String
        hora = modi.Configuracao.HorarioSalvar

        Dim dataUltimaGeracao As Date = modi.Configuracao.DataUltimaGeracao

        ' Both sides are zero-padded 24-hour "HH:mm" strings, so text order matches time order:
        ' with HorarioSalvar "02:00", a tick at "02:01" passes and one at "02:00" does not. The
        ' date test stops a second run on the same day once GerarArquivos has saved today as
        ' DataUltimaGeracao. CDate raises if HorarioSalvar is not a time.
        If Format(Now, "HH:mm") > Format(CDate(hora), "HH:mm") And CDate(Format(Now, "dd/MM/yyyy")) > dataUltimaGeracao Then

            mensagem = GerarArquivos(False)

            ' GerarArquivos returns an empty string on success, where InStr gives 0. On failure
            ' this handler returns with the timer still disabled, so no further automatic runs
            ' occur until the manual button path enables it again.
            If InStr(mensagem, "Erro", CompareMethod.Text) > 0 Then
                msn.Text = mensagem
                msn.ForeColor = Color.Red
                Exit Sub
            End If

            msn.Text = "Serviço Em Operação..."
            msn.Text &= vbNewLine & "Arquivos Gerados Com Sucesso!!"
            msn.Text &= vbNewLine & Now()
            msn.ForeColor = Color.Green

        End If

        ' Reached on success or when the time and date test fails, so the next check comes one
        ' interval later.
        tmrUniagro.Enabled = True

    End Sub

    ''' <summary>
    ''' Manual generation needs both dates to be typed and to pass modi.ValidaData. Each early
    ''' return re-enables the timer that was switched off above.
    ''' </summary>
    Private Sub btnGerar_Click(sender As Object, e As EventArgs) Handles btnGerar.Click

        DataCorrente = Format(Now, "dd/MM/yyyy")
        DataMovimento = DataCorrente
        tmrUniagro.Enabled = False

        If txtDataInicial.Text <> "" Then
            mensagem = modi.ValidaData(txtDataInicial.Text)
            If InStr(mensagem, "Erro", CompareMethod.Text) > 0 Then
                MsgBox(mensagem)
                tmrUniagro.Enabled = True
                Exit Sub
            End If
        Else
            MsgBox("Erro: Para gerar é necessário informar a data inicial. Verifique")
            tmrUniagro.Enabled = True
            Exit Sub
        End If

        If txtDataFinal.Text <> "" Then
            mensagem = modi.ValidaData(txtDataFinal.Text)
            If InStr(mensagem, "Erro", CompareMethod.Text) > 0 Then
                MsgBox(mensagem)
                tmrUniagro.Enabled = True
                Exit Sub
            End If
        Else
            MsgBox("Erro: Para gerar é necessário informar a data final. Verifique")
            tmrUniagro.Enabled = True
            Exit Sub
        End If

        ' A successful manual run also saves today as DataUltimaGeracao, so an automatic run later
        ' the same day is skipped by the tick's date test.
        mensagem = GerarArquivos(True)

        If InStr(mensagem, "Erro", CompareMethod.Text) > 0 Then
            msn.Text = mensagem
            msn.ForeColor = Color.Red
            tmrUniagro.Enabled = True
            Exit Sub
        Else
            MsgBox("Arquivos Gerados com Sucesso!")
            msn.Text = "Serviço Em Operação..."
            msn.Text &= vbNewLine & "Arquivos Gerados Manualmente Com Sucesso!!"
            msn.Text &= vbNewLine & Now()
            msn.ForeColor = Color.Green
            tmrUniagro.Enabled = True
        End If

    End Sub

    ''' <summary>
    ''' All three collections are filled before any Gerar call, so an exception from a query ends
    ''' the method before any Gerar runs. Any exception becomes an "Erro:" message, and the last
    ''' generation date is then not saved.
    ''' </summary>
    Private Function GerarArquivos(ByVal manual As Boolean) As String
        Try

            Dim clsUniagroFiliais As New clsUniagroFiliais
            Dim clsUniagroProdutos As New clsUniagroProdutos
            Dim clsUniagroEstoques As New clsUniagroEstoques

            GeraDadosArquivoFiliais(clsUniagroFiliais, manual)
            GeraDadosArquivoProdutos(clsUniagroProdutos, manual)
            GeraDadosArquivoEstoques(clsUniagroEstoques, manual)

            clsUniagroFiliais.Gerar()
            clsUniagroProdutos.Gerar()
            clsUniagroEstoques.Gerar()


        Catch ex As Exception
            Return "Erro: Ao gerar os arquivos! Fora de Operacao. " & vbCrLf & ex.Message.ToString
        End Try

        ' Saving today's date here is what limits automatic generation to once per day, and the
        ' settings are persisted before modi is rebuilt.
        modi.Configuracao.DataUltimaGeracao = Format(Now, "dd/MM/yyyy")
        modi.SalvaConfiguracao(modi.Configuracao)
        modi = New MOD_Modulo

        Return String.Empty

    End Function

    Private Sub GeraDadosArquivoFiliais(ByRef clsUniagroFiliais As clsUniagroFiliais, ByVal geraManual As Boolean)

        Dim SQL As String = String.Empty

        ' Diretorio is joined directly to the name, so it must end with a path separator:
        ' "D:\Saida\" yields "D:\Saida\UNIAGRO_CADFILIAL_" followed by the eight-digit date.
        clsUniagroFiliais.Arquivo = modi.Configuracao.Diretorio & "UNIAGRO_CADFILIAL_" & Format(ConversorHelper.Date(DataCorrente), "yyyyMMdd") & ".txt"
        SQL = "Select isnull(emp.CNPJ, '') as CNPJ," & Environment.NewLine
        SQL &= " isnull(emp.RazaoSocial, '') as RazaoSocial," & Environment.NewLine
        SQL &= " isnull(emp.Descricao, '') as NomeFantasia," & Environment.NewLine
        SQL &= " isnull(emp.Email, '') as Email," & Environment.NewLine
        SQL &= " isnull(emp.Endereco, '') as Endereco," & Environment.NewLine
        SQL &= " isnull(emp.EnderecoNr, '') as EnderecoNr," & Environment.NewLine
        SQL &= " '' as Complemento," & Environment.NewLine
        SQL &= " isnull(emp.Bairro, '') as Bairro," & Environment.NewLine
        SQL &= " isnull(emp.CEP, '') as CEP," & Environment.NewLine
        SQL &= " isnull(emp.Telefone, '') as Telefone," & Environment.NewLine
        SQL &= " cid.Descricao As Cidade," & Environment.NewLine
        ' A null Ativo counts as active, so only an explicit non-1 value gives 'I'.
        SQL &= " Case When isnull(emp.Ativo,1) = 1 Then 'A' Else 'I' End As Status" & Environment.NewLine
        SQL &= " From TAB_Empresas emp" & Environment.NewLine
        ' The inner join leaves out companies whose CodCidades has no matching city.
        SQL &= " Inner Join TAB_Cidades cid On emp.CodCidades = cid.Cod" & Environment.NewLine
        ' CodEmpresas is inserted as raw text, so it must be a comma-separated list of codes that
        ' is valid inside the IN clause.
        SQL &= " Where emp.Cod In (" & modi.Configuracao.CodEmpresas & ")"

        Dim Dt As DataTable = PDVSinc.UtilPDVSinc.ConsultaSQLERP(SQL)

        ' A null table or one without rows simply leaves the Empresas collection empty.
        If Not Dt Is Nothing Then
            If Dt.Rows.Count > 0 Then

                For Each Dr As Object In Dt.Rows

                    Dim clsFiliais As New clsUniagroFiliais.cEmpresas

                    ' The CNPJ, after ConversorHelper.SomenteNumeros, is what identifies the
                    ' distributor in the export.
                    clsFiliais.CodigoDistribuidor = ConversorHelper.SomenteNumeros(Dr("CNPJ"))
                    clsFiliais.RazaoSocial = Dr("RazaoSocial")
                    clsFiliais.NomeFantasia = Dr("NomeFantasia")
                    clsFiliais.Email = Dr("Email")
                    clsFiliais.Endereco = Dr("Endereco")
                    clsFiliais.Numero = Dr("EnderecoNr")
                    clsFiliais.Complemento = Dr("Complemento")
                    clsFiliais.Bairro = Dr("Bairro")
                    clsFiliais.CEP = ConversorHelper.SomenteNumeros(Dr("CEP"))
                    clsFiliais.Cidade = Dr("Cidade")
                    clsFiliais.Telefone = Dr("Telefone")
                    clsFiliais.Status = Dr("Status")

                    clsUniagroFiliais.Empresas.ADD(clsFiliais)

                Next

            End If

        End If

    End Sub

    Private Sub GeraDadosArquivoProdutos(ByRef clsUniagroProdutos As clsUniagroProdutos, ByVal geraManual As Boolean)

        Dim SQL As String = String.Empty

        clsUniagroProdutos.Arquivo = modi.Configuracao.Diretorio & "UNIAGRO_CADPROD_" & Format(ConversorHelper.Date(DataCorrente), "yyyyMMdd") & ".txt"
        SQL = " Select isnull(prod.Descricao, '') As Descricao," & Environment.NewLine
        SQL &= " isnull(prod.CodExterno, 0) As CodigoUniAgro," & Environment.NewLine
        SQL &= " prod.Cod As CodProdutos," & Environment.NewLine
        ' An embalagem value stored as '0' is exported as an empty string.
        SQL &= " Case When prod.UnidadeVendaEmbalagem = '0' Then '' Else isnull(prod.UnidadeVendaEmbalagem, '') End As TipoEmbalagemVenda," & Environment.NewLine
        SQL &= " isnull(prod.QuantidadeProdutosEmbalagem, 0) As VolumeEmbalagemVenda," & Environment.NewLine
        SQL &= " Case When isnull(prod.Ativo,1) = 1 Then 'A' Else 'I' End As Status" & Environment.NewLine
        SQL &= " From TAB_Produtos prod" & Environment.NewLine
        ' Only products with a positive CodExterno that are linked to at least one configured
        ' supplier in CodFornecedores are exported.
        SQL &= " Where isnull(prod.CodExterno, 0) > 0" & Environment.NewLine
        SQL &= " And Exists (Select 1 From TAB_ProdutosFornecedores prdF where prdf.CodProdutos = prod.Cod And prdf.CodClientes in (" & modi.Configuracao.CodFornecedores & ")) " & Environment.NewLine

        Dim Dt As DataTable = PDVSinc.UtilPDVSinc.ConsultaSQLERP(SQL)

        If Not Dt Is Nothing Then
            If Dt.Rows.Count > 0 Then

                For Each Dr As Object In Dt.Rows

                    Dim clsProdutos As New clsUniagroProdutos.cProdutos

                    clsProdutos.Descricao = Dr("Descricao")
                    clsProdutos.CodigoUniAgro = Dr("CodigoUniAgro")
                    clsProdutos.CodigoProduto = Dr("CodProdutos")
                    clsProdutos.TipoEmbalagemVenda = Dr("TipoEmbalagemVenda")
                    clsProdutos.VolumeEmbalagemVenda = Dr("VolumeEmbalagemVenda")
                    clsProdutos.Status = Dr("Status")

                    clsUniagroProdutos.Produtos.ADD(clsProdutos)

                Next
            End If
        End If

    End Sub

    ''' <summary>
    ''' For each company in CodEmpresas, one physical-stock query (EF) runs per day from DataInicio
    ''' to DataFim inclusive, and then one committed-stock query (EC) runs. Two companies over a
    ''' three-day range give six EF queries and two EC queries. The automatic path covers yesterday
    ''' only.
    ''' </summary>
    Private Sub GeraDadosArquivoEstoques(ByRef clsUniagroEstoques As clsUniagroEstoques, ByVal geraManual As Boolean)

        Dim matEmpresas() As String = modi.Configuracao.CodEmpresas.Split(","c)
        Dim SQL As String = String.Empty
        Dim DataInicio, DataFim As String
        Dim Dt, Dt1 As DataTable
        Dim d As Date
        Dim Estoque As Decimal = 0


        If geraManual Then
            DataInicio = txtDataInicial.Text
            DataFim = txtDataFinal.Text
        Else
            DataInicio = Format(Now.AddDays(-1), "dd/MM/yyyy")
            DataFim = Format(Now.AddDays(-1), "dd/MM/yyyy")
        End If

        d = ConversorHelper.Date(DataInicio)


        clsUniagroEstoques.Arquivo = modi.Configuracao.Diretorio & "UNIAGRO_POSEST_" & Format(ConversorHelper.Date(DataCorrente), "yyyyMMdd") & ".txt"
        For iCont As Integer = 0 To matEmpresas.Length - 1
            Do While d <= ConversorHelper.Date(DataFim)
                Dt = PDVSinc.UtilPDVSinc.ConsultaSQLERP(SQLEstoqueFisicoProdutosUniagro(matEmpresas(iCont).ToString, d))
                For Each dr As DataRow In Dt.Rows

                    Estoque = dr("EstoqueAtual")

                    Dim clsUniagroEstoquesDetalhes As New clsUniagroEstoques.cEstoques

                    ' A negative kardex balance is exported as zero.
                    If Estoque < 0 Then
                        Estoque = 0
                    End If

                    ' Converts units into sale packages when a volume is set: 120 units with
                    ' volume 12 become 10, written as "10.000000", and 100 with volume 12 becomes
                    ' "8.333333".
                    If modi.RetornaZero(dr("VolumeEmbalagemVenda")) > 0 And Estoque > 0 Then
                        Estoque = Estoque / dr("VolumeEmbalagemVenda")
                    End If

                    clsUniagroEstoquesDetalhes.TipoEstoque = "EF"
                    clsUniagroEstoquesDetalhes.CodigoDistribuidor = dr("CodigoDistribuidor")
                    clsUniagroEstoquesDetalhes.DataReferencia = Format(d, "dd/MM/yyyy")
                    clsUniagroEstoquesDetalhes.Quantidade = Format(Estoque, "0.000000")
                    clsUniagroEstoquesDetalhes.Lote = dr("Lote")
                    clsUniagroEstoquesDetalhes.DataValidadeLote = dr("ValidadeLote").ToString
                    clsUniagroEstoquesDetalhes.CodigoProduto = dr("CodProdutos")

                    clsUniagroEstoques.Estoques.ADD(clsUniagroEstoquesDetalhes)

                Next
                d = d.AddDays(1)
            Loop

            Dt1 = PDVSinc.UtilPDVSinc.ConsultaSQLERP(SQLEstoqueComprometidoProdutosUniagro(matEmpresas(iCont).ToString))

            For Each dr1 As DataRow In Dt1.Rows

                Dim clsUniagroEstoquesDetalhes As New clsUniagroEstoques.cEstoques

                ' Rows are kept only if at least one balance is positive. The negatives still
                ' enter the sum, and a net negative is clamped, for example 5 + (-8) + 0 = -3
                ' becomes 0.
                If dr1("SaldoVendaEntregaFutura") > 0 Or dr1("SaldoPedidosVenda") > 0 Or dr1("SaldoPreVenda") > 0 Then

                    Estoque = dr1("SaldoPedidosVenda") + dr1("SaldoVendaEntregaFutura") + dr1("SaldoPreVenda")

                    If Estoque < 0 Then
                        Estoque = 0
                    End If

                    clsUniagroEstoquesDetalhes.TipoEstoque = "EC"
                    clsUniagroEstoquesDetalhes.CodigoDistribuidor = dr1("CodigoDistribuidor")
                    ' Committed stock is one snapshot per company, dated with the range's end date
                    ' and carrying no lot.
                    clsUniagroEstoquesDetalhes.DataReferencia = DataFim
                    clsUniagroEstoquesDetalhes.Quantidade = Estoque
                    clsUniagroEstoquesDetalhes.Lote = String.Empty
                    clsUniagroEstoquesDetalhes.DataValidadeLote = String.Empty
                    clsUniagroEstoquesDetalhes.CodigoProduto = dr1("CodProdutos")

                    clsUniagroEstoques.Estoques.ADD(clsUniagroEstoquesDetalhes)

                End If
            Next
            ' The day loop leaves d one day after DataFim, so it is reset before the next
            ' company's days are walked.
            d = ConversorHelper.Date(DataInicio)

        Next
    End Sub

    ''' <summary>
    ''' Returns one row per product and lot for the company, with the kardex balance as of
    ''' dataMovimento built by modi.RetornaSQLKardex.
    ''' </summary>
    Private Function SQLEstoqueFisicoProdutosUniagro(ByVal codEmpresas As Integer, ByVal dataMovimento As String) As String
        Dim SQL As String
        SQL = "Select Distinct " & Environment.NewLine
        SQL &= " prod.Cod as CodProdutos, " & Environment.NewLine
        SQL &= " isnull(prod.QuantidadeProdutosEmbalagem, 0) As VolumeEmbalagemVenda," & Environment.NewLine
        SQL &= " (Select CNPJ From TAB_Empresas Where Cod = " & codEmpresas & ") as CodigoDistribuidor, " & Environment.NewLine
        SQL &= " isnull(k.Lote, '') as Lote, " & Environment.NewLine
        ' Picks the lot's expiry as dd/mm/yyyy (style 103). The descending CodEmpresas order makes
        ' a company-specific row win over a generic one with null or 0, and an empty string is
        ' returned when neither exists.
        SQL &= " isnull((Select top 1 Case ISNULL(Validade, '') WHEN '' THEN '' Else CONVERT(varchar(10), Validade, 103) End as Validade  " & Environment.NewLine
        SQL &= "         From TAB_ProdutosLotesDetalhes pld " & Environment.NewLine
        SQL &= "         Where pld.CodProdutos = prod.Cod " & Environment.NewLine
        SQL &= "         And pld.Lote = k.Lote" & Environment.NewLine
        SQL &= "         And (isnull(pld.CodEmpresas, 0) = 0 Or isnull(pld.CodEmpresas, 0) = " & codEmpresas & ") " & Environment.NewLine
        SQL &= "         Order by pld.CodEmpresas Desc),'') as ValidadeLote," & Environment.NewLine
        SQL += modi.RetornaSQLKardex(codEmpresas, dataMovimento, "") & " as EstoqueAtual " & Environment.NewLine
        SQL &= " From TAB_Produtos prod " & Environment.NewLine
        SQL &= " Left Join TAB_kardex k on k.CodProdutos = prod.Cod " & Environment.NewLine
        ' This Where clause on the joined kardex drops products that have no kardex rows for the
        ' company, despite the Left Join.
        SQL &= " where k.CodEmpresas = " & codEmpresas & Environment.NewLine
        SQL &= " And isnull(prod.CodExterno, 0) > 0 " & Environment.NewLine
        SQL &= " And Exists (Select 1 From TAB_ProdutosFornecedores prdF where prdf.CodProdutos = prod.Cod And prdf.CodClientes in (" & modi.Configuracao.CodFornecedores & ")) " & Environment.NewLine
        ' Kardex rows with an empty lot are excluded for lot-controlled products.
        SQL += " And (Case When prod.ControlarLote = 1 And k.Lote = '' Then 0 Else 1 End) = 1 "
        Return SQL
    End Function

    ''' <summary>
    ''' One row per exported product, with the sales-order, future-delivery and pre-sale balances
    ''' for the company, each built by a modi SQL helper that is correlated on prod.cod.
    ''' </summary>
    Private Function SQLEstoqueComprometidoProdutosUniagro(ByVal codEmpresas As Integer) As String
        Dim SQL As String
        SQL = "Select Distinct " & Environment.NewLine
        SQL &= " prod.Cod as CodProdutos, " & Environment.NewLine
        SQL &= " (Select CNPJ From TAB_Empresas Where Cod = " & codEmpresas & ") as CodigoDistribuidor, " & Environment.NewLine
        SQL &= modi.SQLPedidosVenda(codEmpresas, "prod.cod", 0, "", "") & " as SaldoPedidosVenda, " & Environment.NewLine
        SQL &= modi.SQLVendaEntregaFutura(codEmpresas, "prod.cod", "") & " as SaldoVendaEntregaFutura, " & Environment.NewLine
        SQL &= modi.SQLPreVendas(codEmpresas, "prod.cod", "", "") & "as SaldoPreVenda " & Environment.NewLine
        SQL &= " From TAB_Produtos prod " & Environment.NewLine
        SQL &= " where isnull(prod.CodExterno, 0) > 0 " & Environment.NewLine
        SQL &= " And Exists (Select 1 From TAB_ProdutosFornecedores prdF where prdf.CodProdutos = prod.Cod And prdf.CodClientes in (" & modi.Configuracao.CodFornecedores & ")) " & Environment.NewLine
        Return SQL
    End Function

End Class
