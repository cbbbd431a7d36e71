Option Compare Text

''' <summary>
''' Windows form that imports pre-sale text files from a configured folder, either on demand or from
''' a timer. Each file is parsed into headers and items, customers and products are looked up
''' through the module's web service, and each header not already recorded is sent with its items.
''' The file is then moved to a LIDOS subfolder.
''' </summary>
Public Class frmImportacaoPreVenda
    ''' <summary>
    ''' Shared module instance that supplies the connection test, the configuration values and the
    ''' web service used by every method here. It is replaced after the settings dialog returns OK.
    ''' </summary>
    Private modi As New MOD_Modulo
    Private mensagem As String
    Private Sub frmImportacaoPreVenda_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        'VERIFICA SE EXISTE PARAMETROS CADASTRADO
        mensagem = modi.TestaConexoes(False, True, True)
        ' A non-empty result from the connection test means the parameters are not usable, so the
        ' form shows the error in red and leaves the timer untouched.
        If mensagem <> String.Empty Then
            msn.Text = mensagem
            msn.ForeColor = Color.Red
            Exit Sub
        End If

        tmrImportacaoPreVenda.Enabled = False
        ' 10 * 60 * 1000 = 600000 ms, so a tick comes every ten minutes once the timer is enabled.
        ' Load itself leaves it disabled.
        tmrImportacaoPreVenda.Interval = 10 * 60 * 1000
        msn.Text = "Em Operação."
        msn.ForeColor = Color.Green
    End Sub

    Private Sub frmImportacaoPreVenda_Resize(sender As Object, e As EventArgs) Handles Me.Resize
        NotifyIcon1.Visible = True
        NotifyIcon1.Text = Me.Text
        NotifyIcon1.BalloonTipTitle = Me.Text
        NotifyIcon1.BalloonTipText = Me.Text
        ' Minimizing hides the form, leaving only the tray icon made visible above.
        ' Double-clicking that icon restores the form.
        If Me.WindowState = FormWindowState.Minimized Then
            Me.Hide()
        End If
    End Sub

    Private Sub frmImportacaoPreVenda_MouseDoubleClick(sender As Object, e As MouseEventArgs) Handles NotifyIcon1.DoubleClick
        If Me.WindowState = FormWindowState.Minimized Then Me.Show()
        NotifyIcon1.Visible = False
        Me.WindowState = FormWindowState.Normal
        Me.ShowInTaskbar = True
    End Sub

    Private Sub frmImportacaoPreVenda_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        ' Closing this form ends the whole application, not just this window.
        Application.Exit()
    End Sub

    Private Sub picConfiguracao_Click(sender As Object, e As EventArgs) Handles picConfiguracao.Click
        ' The timer is stopped first so a scheduled import cannot start while the settings dialog
        ' is open.
        tmrImportacaoPreVenda.Enabled = False

        Dim t As frmConfiguracoes = Nothing
        If IsNothing(t) Then
            t = New frmConfiguracoes
            If t.ShowDialog = DialogResult.OK Then
                ' A new module instance is created only when the dialog is confirmed, so later
                ' imports work through that fresh instance.
                modi = New MOD_Modulo
            End If
            t.Dispose()
        End If
    End Sub

    Private Sub btnImportar_Click(sender As Object, e As EventArgs) Handles btnImportar.Click
        ' A manual import disables the timer and does not re-enable it, whatever the outcome.
        tmrImportacaoPreVenda.Enabled = False

        mensagem = LerArquivos()
        If mensagem <> String.Empty Then
            msn.Text = mensagem
            msn.ForeColor = Color.Red
        Else
            MsgBox("Arquivos Gerados com Sucesso!")
        End If
    End Sub

    Private Sub tmrImportacaoPreVenda_Tick(sender As Object, e As EventArgs) Handles tmrImportacaoPreVenda.Tick
        tmrImportacaoPreVenda.Enabled = False

        mensagem = LerArquivos()
        ' The timer is switched back on only when the returned text contains "Erro", compared
        ' without regard to case. After any other result it stays off.
        If InStr(mensagem, "Erro", CompareMethod.Text) > 0 Then
            msn.Text = mensagem
            msn.ForeColor = Color.Red
            tmrImportacaoPreVenda.Enabled = True
        Else

        End If

    End Sub

    ''' <summary>
    ''' Returns an empty string when every file imported, otherwise the connection error or one
    ''' accumulated message line per failed file.
    ''' </summary>
    Private Function LerArquivos() As String

        'VERIFICA SE EXISTE PARAMETROS CADASTRADO
        mensagem = modi.TestaConexoes(False, True, True)
        If mensagem <> String.Empty Then
            Return mensagem
        End If

        Dim msg As String = String.Empty
        Dim caminhoFisico As String = modi.Configuracao.DiretorioLeituraDJPDV
        Dim pasta As New System.IO.DirectoryInfo(caminhoFisico)

        Dim LinhaArquivo As String = String.Empty
        Dim codigoECF As String = String.Empty
        Dim ListLinha As New List(Of String)
        Dim X As Integer
        ' The sets hold one file's headers and items. They are cleared at the start of each file,
        ' so nothing leaks between files.
        Dim HASH_PreVenda As New HashSet(Of TAB_PreVenda)
        Dim HASH_PreVendaItens As New HashSet(Of TAB_PreVendaItens)
        Dim PreVendaCab As TAB_PreVenda
        Dim PreVendaIte As TAB_PreVendaItens

        For Each itemDeArquivo As System.IO.FileInfo In pasta.GetFiles("*.txt")
            Dim nomeArquivoComExtensao As String = itemDeArquivo.FullName
            HASH_PreVenda.Clear()
            HASH_PreVendaItens.Clear()
            Dim txt As System.IO.StreamReader = Nothing
            Try
                txt = New System.IO.StreamReader(nomeArquivoComExtensao)
                ' Reading ends when ReadLine returns Nothing at end of file. The CanRead test
                ' alone does not stop the loop.
                Do While txt.BaseStream.CanRead
                    LinhaArquivo = txt.ReadLine()
                    If LinhaArquivo Is Nothing Then Exit Do

                    codigoECF = Mid(LinhaArquivo, 1, 1)

                    ' The first character picks the record type. Option Compare Text lets
                    ' lowercase "p" and "i" match too, and lines starting with anything else are
                    ' skipped.
                    Select Case codigoECF
                        Case "P"
                            ' P line fields by position: 0 is the control number with its P
                            ' prefix, and 2 is the CPF or CNPJ used to find the customer.
                            ListLinha = LinhaArquivo.Split(";").ToList

                            PreVendaCab = New TAB_PreVenda

                            'TRATAMENTO PARA GERAR O CABECALHO DO CUPOM FISCAL
                            X += 1
                            Dim dtClientes = RetornaDt_Dados(ListLinha.Item(2).ToString)
                            If dtClientes.Rows.Count < 1 Then
                                ' Any thrown error aborts the rest of this file, since sending
                                ' happens only after the whole file is parsed. The file is left in
                                ' place and nothing from it is sent.
                                Throw New System.Exception("Erro: Cliente não encontrado verifique! CPF/CNPJ = " & ListLinha.Item(2).ToString)
                            End If
                            PreVendaCab.CodClientes = dtClientes.Rows(0)("Cod")
                            PreVendaCab.DescricaoClientes = dtClientes.Rows(0)("Descricao")
                            PreVendaCab.CPF_CNPJClientes = ListLinha.Item(2).ToString
                            PreVendaCab.CodEmpresas = modi.Configuracao.CodEmpresaDJPDV
                            'remove zeros a esquerda
                            PreVendaCab.NumeroControle = Convert.ToInt32(modi.RetornaZero(ListLinha.Item(0).Replace("P", String.Empty)))
                            PreVendaCab.Status = modi.Configuracao.CodStatusPreVenda
                            ' X is declared outside the file loop, so header keys keep rising
                            ' across files within one run. The key is what ties items to their
                            ' header.
                            PreVendaCab.Chave = X
                            HASH_PreVenda.Add(PreVendaCab)

                        Case "I"
                            ListLinha = LinhaArquivo.Split(";").ToList

                            PreVendaIte = New TAB_PreVendaItens
                            'TRATAMENTO DA LINHA ITEM (DETALHE PRODUTO)
                            Dim dtProduto = RetornaDt_Dados(ListLinha.Item(1).ToString, True)
                            If dtProduto.Rows.Count < 1 Then
                                Throw New System.Exception("Erro: Produto não encontrado verifique! Cód. Externo = " & ListLinha.Item(1).ToString)
                            End If
                            PreVendaIte.CodProduto = dtProduto.Rows(0)("Cod")
                            PreVendaIte.DescricaoProduto = dtProduto.Rows(0)("Descricao")
                            PreVendaIte.CodTabelaPreco = modi.Configuracao.CodTabelaPrecoDJPDV
                            ' Dots in the file's numbers become commas before conversion, e.g.
                            ' "2.5" becomes "2,5".
                            PreVendaIte.Quantidade = modi.RetornaZero(ListLinha.Item(2).Replace(".", ","))
                            PreVendaIte.ValorUnitario = modi.RetornaZero(ListLinha.Item(3).Replace(".", ","))
                            PreVendaIte.ObservacoesNF = ListLinha.Item(4).ToString
                            ' Each item takes the key of the most recent P line. Items before any
                            ' P line keep key 0 in the first file and match no header.
                            PreVendaIte.Chave = X
                            HASH_PreVendaItens.Add(PreVendaIte)
                    End Select
                Loop

                txt.Close()

                For Each cab As TAB_PreVenda In HASH_PreVenda
                    ' Headers whose control number is already recorded for the company are
                    ' skipped. A file re-read after a partial failure therefore does not resend
                    ' pre-sales that already went through.
                    If Not (TestaPreVendaExiste(cab.NumeroControle, cab.CodEmpresas)) Then
                        modi.WS_AlvoLin.GravaPreVenda(
                            cab.CodEmpresas,
                        Date.Now,
                        cab.CodClientes,
                        0,
                        0,
                        0,
                        cab.NumeroControle,
                        String.Empty,
                        0,
                        MontaDataSetItens(HASH_PreVendaItens.Where(Function(item) item.Chave = cab.Chave).ToList),
                        Nothing,
                        False,
                        String.Empty,
                        Nothing,
                        cab.DescricaoClientes,
                        cab.CPF_CNPJClientes,
                        modi.Configuracao.CodUsuario,
                        0,
                        cab.Status, 0, 0, 0, 0, 0, 0, 0)
                    End If
                Next

                'Move o arquivo lido para a pasta LIDOS
                System.IO.Directory.CreateDirectory(caminhoFisico + "LIDOS\")
                ' Adds a timestamp so repeated names do not collide, e.g. pedido.txt becomes
                ' LIDOS\pedido_<ddMMyyyyHHmmss>.txt. The configured directory must end with a path
                ' separator.
                Dim caminhoLinhaArquivoEncerrados As String = caminhoFisico + "LIDOS\" + itemDeArquivo.Name.Replace(itemDeArquivo.Extension, "") + "_" + Format(Date.Now, "ddMMyyyyHHmmss") + itemDeArquivo.Extension

                ' The move is reached only when parsing and sending succeeded. Failed files stay
                ' in the folder for the next run.
                System.IO.File.Move(nomeArquivoComExtensao, caminhoLinhaArquivoEncerrados)

            Catch ex As Exception
                If txt IsNot Nothing Then txt.Close()
                ' The error is recorded and the loop continues with the next file.
                msg = msg & "Não foi possivel realizar a importação. " & ex.Message & " " & Environment.NewLine
            End Try
        Next

        Return msg

    End Function

    ''' <summary>
    ''' Builds the single "Itens" table passed to GravaPreVenda. Discounts and surcharges are always
    ''' zero, and the total is quantity times unit price.
    ''' </summary>
    Private Function MontaDataSetItens(ListaItens As List(Of TAB_PreVendaItens)) As DataSet
        Dim dt As New DataTable
        Dim ds As New DataSet
        Dim dr As DataRow

        dt.Columns.Add("CodProdutos", GetType(Integer))
        dt.Columns.Add("Descricao", GetType(String))
        dt.Columns.Add("Quantidade", GetType(Decimal))
        dt.Columns.Add("ValorUnitario", GetType(Decimal))
        dt.Columns.Add("DescontoPercentual", GetType(Decimal))
        dt.Columns.Add("AcrescimoValor", GetType(Decimal))
        dt.Columns.Add("DescontoValor", GetType(Decimal))
        dt.Columns.Add("ValorTotal", GetType(Decimal))
        dt.Columns.Add("ObservacoesNF", GetType(String))
        dt.Columns.Add("CodProdutosPrecosTipos", GetType(Integer))
        dt.TableName = "Itens"

        For Each iten In ListaItens
            dr = dt.NewRow()
            dr("CodProdutos") = iten.CodProduto
            dr("Descricao") = iten.DescricaoProduto
            dr("Quantidade") = iten.Quantidade
            dr("ValorUnitario") = iten.ValorUnitario
            dr("DescontoPercentual") = 0
            dr("AcrescimoValor") = 0
            dr("DescontoValor") = 0
            ' For example, 2.5 units at 4.00 give a ValorTotal of 10.00.
            dr("ValorTotal") = iten.Quantidade * iten.ValorUnitario
            dr("ObservacoesNF") = iten.ObservacoesNF
            dr("CodProdutosPrecosTipos") = iten.CodTabelaPreco
            dt.Rows.Add(dr)
        Next

        ds.Tables.Add(dt)
        Return ds
    End Function

    Private Function TestaPreVendaExiste(numeroControle As Integer, codEmpresas As Integer) As Boolean
        Dim sql As String = String.Empty
        sql = sql & " SELECT pre.Cod "
        sql = sql & " From TAB_PreVenda pre "
        sql = sql & " Where pre.NumeroControle = '" & numeroControle & "' "
        sql = sql & " AND pre.CodEmpresas = '" & codEmpresas & "' "

        ' Any returned row means a pre-sale with this control number already exists for the
        ' company.
        Dim dt = modi.WS_AlvoLin.GeraTabelaWeb(sql)

        If dt.Rows.Count > 0 Then Return True
        Return False
    End Function

    ''' <summary>
    ''' Looks up at most one row (Cod, Descricao). By default it searches customers by CPF or CNPJ,
    ''' and by product external code when PesquisaProduto is True.
    ''' </summary>
    Public Function RetornaDt_Dados(Parametro As String, Optional PesquisaProduto As Boolean = False) As DataTable

        Dim sql As String = String.Empty
        ' Doubling single quotes keeps the value from ending the SQL string literal it is placed
        ' in.
        Dim valor As String = Replace(Parametro, "'", "''")

        If PesquisaProduto Then
            sql = sql & " SELECT top 1 prod.Cod, prod.Descricao "
            sql = sql & " From TAB_Produtos prod "
            ' A product with no external code is compared as 0.
            sql = sql & " WHERE ISNULL(prod.CodExterno, 0) ='" & valor & "' "
        Else
            sql = sql & " SELECT top 1 cli.Cod, cli.Descricao "
            sql = sql & " From TAB_Clientes cli "
            ' A customer matches when the value equals either its CPF or its CNPJ, with missing
            ' values treated as empty text.
            sql = sql & " WHERE ISNULL(cli.CPF, '') = '" & valor & "' "
            sql = sql & " or ISNULL(cli.CNPJ, '') = '" & valor & "' "
        End If

        Return modi.WS_AlvoLin.GeraTabelaWeb(sql)
    End Function

End Class
