Option Compare Text
Imports Jalritor.API
Imports System.ComponentModel
Imports Newtonsoft.Json
''' <summary>
''' Windows form that polls a staging table on a timer, hands each batch of pending rows to a
''' background thread that sends them one by one to a web service, writes the outcome back to the
''' row, and shows the rows still pending in a grid; the configured sync type picks between PDV
''' sales and order synchronization.
''' </summary>
Public Class frmPrincipal
    ''' <summary>
    ''' Shared result text: it holds the connection-test result, the web service response for the
    ''' current row, and the Status cell text on a grid click, and both the UI thread and the worker
    ''' thread write it.
    ''' </summary>
    Private Mensagem As String
    ''' <summary>
    ''' Shared query buffer used by the queue loaders and the worker loops; the display timer
    ''' declares its own local SQL so it does not overwrite this one while a batch runs.
    ''' </summary>
    Private SQL As String
    Private ModDB As New MOD_DB
    ''' <summary>
    ''' Recreated after the configuration dialog returns OK, so the sync type and connections are
    ''' read again from the new settings.
    ''' </summary>
    Private modi As New MOD_Modulo
    Private thread As Threading.Thread
    ''' <summary>
    ''' True from just before the worker starts until FinalizaImportacao; while set, the form cannot
    ''' close, the settings cannot open and no new batch is started.
    ''' </summary>
    Private threadExecutando As Boolean = False
    ''' <summary>
    ''' Start/Stop toggle; the timers do nothing while it is False, and the worker loops check it
    ''' before each row, so Stop ends a batch after the row in progress.
    ''' </summary>
    Private status As Boolean = False
    ''' <summary>
    ''' One-shot request from the button: the next PDV queue load includes rows that carry an error
    ''' Status, and the flag is then cleared.
    ''' </summary>
    Private sincronizarVendasComErro As Boolean = False

    ''' <summary>
    ''' Closing is cancelled while a batch is running, so a row is never left between the web
    ''' service call and its update.
    ''' </summary>
    Private Sub frmPrincipal_Closing(sender As Object, e As CancelEventArgs) Handles Me.Closing
        If threadExecutando = True Then
            MsgBox("Não é possível fechar o SINCRONIZADOR, existem dados sendo gravados!", vbInformation, "Atenção")
            e.Cancel = True
        End If
    End Sub

    ''' <summary>
    ''' When the connection test fails, the timers are never enabled and the form stays idle;
    ''' otherwise both timers first fire after 1 s.
    ''' </summary>
    Private Sub frmPrincipal_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        picConfiguracao.Image = New Drawing.Bitmap(My.Resources.process)
        AjustaLarguraTela()
        Mensagem = modi.TestaConexoes(True, True, True)
        If Mensagem <> String.Empty Then
            MsgBox(Mensagem, vbInformation, "Atenção")
        Else
            tmrExecucao.Interval = 1000
            tmrExecucao.Enabled = True
            tmrExibicao.Interval = 1000
            tmrExibicao.Enabled = True
            tmrAjaxLoader.Interval = 500
            tmrAjaxLoader.Enabled = False
            ' The forced-retry button only applies to PDV sales, so it is hidden in order mode.
            If modi.Configuracao.TipoSincronizador = Entidades.Enumerados.TipoSincronizador.Vendas_PDV Then
                Dim toolTip As New ToolTip()
                toolTip.SetToolTip(btnSincronizarVendasComErro, "Força a sincronização das vendas que estão com erro")
            Else
                btnSincronizarVendasComErro.Visible = False
            End If
            ' status starts False, so this toggle switches sync on automatically, provided the
            ' connection test inside MudaStatus passes a second time.
            MudaStatus()
        End If
    End Sub
    ''' <summary>
    ''' Settings open only when no batch is running; a stopped sync whose last batch is still
    ''' finishing is refused too.
    ''' </summary>
    Private Sub picConfiguracao_Click(sender As Object, e As EventArgs) Handles picConfiguracao.Click
        Dim frm As frmConfiguracoes
        If threadExecutando = True Then
            MsgBox("Para acessar os configurações o SINCRONIZADOR deve estar pausado!", vbInformation, "Atenção")
            Exit Sub
        End If
        If IsNothing(frm) Then
            frm = New frmConfiguracoes
            If frm.ShowDialog() = DialogResult.OK Then
                ' A new module object is created so the changed sync type takes effect on the next
                ' timer ticks; the layout is then adjusted to match.
                modi = New MOD_Modulo
                AjustaLarguraTela()

            End If
            frm.Dispose()
        End If

    End Sub
    ''' <summary>
    ''' Two fixed layouts: the wider PDV one leaves room for the seven grid columns, and the display
    ''' timer sizes Status as Me.Width - 480, for example 1042 - 480 = 562 pixels.
    ''' </summary>
    Private Sub AjustaLarguraTela()
        If modi.Configuracao.TipoSincronizador = Entidades.Enumerados.TipoSincronizador.Vendas_PDV Then
            Me.Width = 1042
            dgwVendas.Width = 1028


            lblTotalVenas.Location = New Drawing.Point(695, lblTotalVenas.Location.Y)
            picAjaxLoader.Location = New Drawing.Point(698, picAjaxLoader.Location.Y)
            btnStatus.Location = New Drawing.Point(748, btnStatus.Location.Y)
            picConfiguracao.Location = New Drawing.Point(978, picConfiguracao.Location.Y)
        Else
            Me.Width = 550
            dgwVendas.Width = 550

            lblTotalVenas.Location = New Drawing.Point(203, lblTotalVenas.Location.Y)
            picAjaxLoader.Location = New Drawing.Point(350, picAjaxLoader.Location.Y)
            btnStatus.Location = New Drawing.Point(398, btnStatus.Location.Y)
            picConfiguracao.Location = New Drawing.Point(486, picConfiguracao.Location.Y)

        End If
    End Sub
    ''' <summary>
    ''' Builds the PDV queue from TAB_SincVendas, oldest Cod first. isnull defaults keep most fields
    ''' from reaching the web service calls as DBNull. Top is pasted in as text; the timer passes
    ''' 30, giving "select Top 30".
    ''' </summary>
    Public Function CarregaFilaVendasPDV(Optional Top As String = "", Optional SincronizarVendasComErro As Boolean = False) As DataTable
        SQL = "select "
        If Top <> "" Then
            SQL += " Top " & Top
        End If
        SQL += " cod, "
        SQL += " IDVenda, "
        SQL += " CodEmpresas, "
        SQL += " codClientes, "
        SQL += " DataEmissao, "
        SQL += " isnull(HoraEmissao,'') as HoraEmissao, "
        SQL += " isnull(NumeroNota,'') as NumeroNota, "
        SQL += " isnull(Serie,'') as Serie, "
        SQL += " isnull(CodNaturezaOperacao,0) as CodNaturezaOperacao, "
        SQL += " isnull(DataSaida,DataEmissao) as DataSaida, "
        SQL += " isnull(HoraSaida,'') as HoraSaida, "
        SQL += " isnull(Especie,'') as Especie, "
        SQL += " isnull(ValorTotalProduto,0) as ValorTotalProduto, "
        SQL += " isnull(ValorTotalServico,0) as ValorTotalServico, "
        SQL += " isnull(ValorTotalNota,0) as ValorTotalNota,"
        SQL += " isnull(CodFuncionarios,0) as CodFuncionarios, "
        SQL += " isnull(CodFuncionariosSuplente,0) as CodFuncionariosSuplente, "
        SQL += " isnull(ValorFrete,0) as ValorFrete, "
        SQL += " isnull(CodTransportadores,0) as CodTransportadores, "
        SQL += " isnull(ValorDesconto,0) as ValorDesconto, "
        SQL += " isnull(PercentualDesconto,0) as PercentualDesconto, "
        SQL += " isnull(ValorAcrescimo,0) as ValorAcrescimo, "
        SQL += " isnull(PercentualAcrescimo,0) as PercentualAcrescimo, "
        SQL += " isnull(ValorDespesas,0) as ValorDespesas, "
        SQL += " isnull(codBancos,0) as CodBancos, "
        SQL += " isnull(CodPlanoContas,0) as CodPlanoContas, "
        SQL += " isnull(MensagemNota,'') as MensagemNota, "
        SQL += " isnull(CodTerminal,0) as CodTerminal, "
        SQL += " isnull(CodPreVenda,'') as CodPreVenda, "
        SQL += " isnull(CodCentrosCusto,0) as CodCentrosCusto, "
        SQL += " isnull(UsuarioLiberacao,'') as UsuarioLiberacao, "
        SQL += " isnull(SenhaLiberacao,'') as SenhaLIberacao, "
        SQL += " isnull(ValorIRRF,0) as ValorIRRF, "
        SQL += " isnull(Origem,'') as Origem, "
        SQL += " isnull(PercentualComissaoNota,0) as PercentualComissaoNota, "
        SQL += " isnull(DataHoraVenda,'01/01/200') as DataHoraVenda, "
        SQL += " isnull(DataHoraFaturamento,'01/01/200') as DataHoraFaturamento, "
        SQL += " isnull(DataHoraEntrega,'') as DataHoraEntrega, "
        SQL += " isnull(CNPJCPFCliente,'') as CNPJCPFCliente, "
        SQL += " isnull(DescricaoCliente,'') as DescricaoCliente, "
        SQL += " isnull(Modelo,'') as Modelo, "
        SQL += " isnull(ValorBaseICM,0) as ValorBaseICM, "
        SQL += " isnull(ValorICM,0) as ValorICM, "
        SQL += " isnull(ValorICMIsento,0) as ValorICMIsento, "
        SQL += " isnull(ValorICMOutras,0) as ValorICMOutras, "
        SQL += " isnull(ValorISSQN,0) as ValorISSQN, "
        SQL += " isnull(NFeID,'') as NFeID, "
        SQL += " isnull(NFeProtocoloEnvio,'') as NFeProtocoloEnvio, "
        SQL += " isnull(NFeProtocoloCancelamento,'') as NFeProtocoloCancelamento, "
        SQL += " isnull(NFeLote,'') as NFeLote, "
        SQL += " isnull(NFeContingencia,1) as NFeContingencia, "
        SQL += " isnull(NFeTipoAmbiente,0) as NFeTipoAmbiente, "
        SQL += " NFeDataRecebimento, "
        SQL += " isnull(NFeXMLDistribuicao,'') as NFeXMLDistribuicao, "
        SQL += " AlvoLin, "
        SQL += " Cancelamento, "
        SQL += " EmailAlertaEnviado, "
        SQL += " isnull(CodUsuariosCriacao,0) as CodUsuariosCriacao, "
        SQL += " isnull(DescricaoTransportador, '') as DescricaoTransportador, "
        SQL += " isnull(EmailEnviado,0) as EmailEnviado "
        SQL += " From TAB_SincVendas "
        ' Rows with Atualizado 0 or null are pending; ImportaNotas sets it to 1 only after a
        ' successful send.
        SQL += " Where isnull(Atualizado,0) = 0 "
        ' By default, rows whose Status already holds an error text are skipped, so a failing sale
        ' is not resent every batch; the forced mode drops this filter.
        If Not SincronizarVendasComErro Then
            SQL += " And isnull(Status, '') = '' "
        End If
        SQL += " Order By Cod "

        Return ModDB.GeraTabela(SQL, "Vendas")
    End Function
    ''' <summary>
    ''' Worker entry point for PDV mode. Each row is sent as a sale or a cancellation, the response
    ''' decides success or error, and the row is updated accordingly.
    ''' </summary>
    Public Sub ImportaNotas(dt As DataTable)
        IniciaImportacao()
        ' When IniciaImportacao fails its connection test, it clears threadExecutando and this
        ' returns without FinalizaImportacao, so the timer can try again later.
        If Not threadExecutando Then Exit Sub
        Dim x As Integer = 0
        For Each dr As DataRow In dt.Rows
            If Not status Then
                Exit For
            End If
            ' New DataSets for each row keep one sale's items, payments and lots out of the next
            ' call.
            Dim dt_it As New DataSet
            Dim dt_fp As New DataSet
            Dim dt_itlt As New DataSet
            ' Cancelled sales skip the detail queries and go to CancelaCupom.
            If Not ModDB.RetornaBoolean(dr("Cancelamento")) Then
                ' Doubling single quotes keeps IDVenda valid inside the quoted SQL literals below.
                Dim idVendaLiteral As String = Replace(Convert.ToString(dr("IDVenda")), "'", "''")
                SQL = "Select * from tab_SincVendasItens where IDVenda = '" & idVendaLiteral & "'"
                dt_it.Tables.Add(ModDB.GeraTabela(SQL, "it"))
                SQL = "Select * from tab_SincVendasFormasPagamento where IDVenda = '" & idVendaLiteral & "'"
                dt_fp.Tables.Add(ModDB.GeraTabela(SQL, "fp"))
                SQL = "Select * from TAB_SincVendasItensLote where IDVenda = '" & idVendaLiteral & "'"
                dt_itlt.Tables.Add(ModDB.GeraTabela(SQL, "itl"))
                ' Rows flagged AlvoLin (any case of "true") go to GravaCupomNFCe, which also
                ' receives the lot table. The item columns Unitario and Total are renamed first,
                ' so that call gets ValorUnitario and ValorTotal.
                If ModDB.RetornaBranco(dr("AlvoLin")).ToUpper = "TRUE" Then
                    dt_it.Tables(0).Columns("Unitario").ColumnName = "ValorUnitario"
                    dt_it.Tables(0).Columns("Total").ColumnName = "ValorTotal"
                    ' DataEmissao is passed both raw and formatted as dd/MM/yyyy, and HoraEmissao
                    ' appears twice as well.
                    Mensagem = modi.WS_AlvoLin.GravaCupomNFCe(dr("CodEmpresas"),
                                                             dr("CodClientes"),
                                                             dr("DescricaoCliente"),
                                                             dr("CNPJCPFCliente"),
                                                             dr("DataEmissao"),
                                                             dr("HoraEmissao"),
                                                             dr("NumeroNota"),
                                                             dr("Serie"),
                                                             dr("CodNaturezaOperacao"),
                                                             Format(dr("DataEmissao"), "dd/MM/yyyy"),
                                                             dr("HoraEmissao"),
                                                             dr("Especie"),
                                                             dr("CodFuncionarios"),
                                                             dr("ValorDesconto"),
                                                             dr("ValorAcrescimo"),
                                                             dr("MensagemNota"),
                                                             dr("CodTerminal"),
                                                             ModDB.RetornaZero(dr("CodPreVenda")),
                                                             dt_it,
                                                             dt_fp,
                                                             "",
                                                             dr("DataHoraVenda"),
                                                             dr("DataHoraFaturamento"),
                                                             dr("DataHoraEntrega"),
                                                             0,
                                                             dr("NFeID"),
                                                             dr("NFeProtocoloEnvio"),
                                                             dr("NFeProtocoloCancelamento"),
                                                             dr("NFeLote"),
                                                             dr("NFeContingencia"),
                                                             dr("NFeTipoAmbiente"),
                                                             dr("NFeDataRecebimento"),
                                                             dr("NFeXMLDistribuicao"),
                                                             dt_itlt,
                                                             True,
                                                             True,
                                                             dr("CodUsuariosCriacao"),
                                                             dr("ValorFrete"),
                                                             dr("DescricaoTransportador"),
                                                             True,
                                                             True,
                                                             "",
                                                             False,
                                                             0,
                                                             0,
                                                             False,
                                                             dr("EmailEnviado"))


                Else
                    ' Other sales go through AtualizaCupomPDV with the header fields plus the item
                    ' and payment DataSets; the lot DataSet is not sent on this path.
                    Mensagem = modi.WS.AtualizaCupomPDV(dr("codEmpresas"), dr("codClientes"),
                                      dr("DataEmissao"), dr("NumeroNota"),
                                      dr("Serie"), dr("codNaturezaOperacao"), dr("DataSaida"),
                                      dr("HoraSaida"), dr("Especie"), dr("ValorTotalProduto"), dr("ValorTotalServico"), dr("ValorTotalNota"),
                                      dr("codFuncionarios"), dr("codFuncionariosSuplente"), dr("ValorFrete"), dr("CodTransportadores"), dr("ValorDesconto"),
                                      dr("PercentualDesconto"), dr("ValorAcrescimo"), dr("PercentualAcrescimo"), dr("ValorDespesas"), dr("CodBancos"), dr("CodPlanoContas"),
                                      dr("MensagemNota"), dr("codTerminal"), dr("codPreVenda"), dt_it, dt_fp,
                                      dr("codCentrosCusto"), dr("UsuarioLiberacao"), dr("SenhaLiberacao"), True, Nothing, dr("ValorIRRF"), dr("Origem"), dr("PercentualComissaoNota"),
                                      dr("DataHoraVenda"), dr("DataHoraFaturamento"), dr("DataHoraEntrega"), 0, dr("DescricaoCliente"), dr("CNPJCPFCliente"), True, "S")
                End If
            Else
                ' A cancellation is identified by company, note number, series and terminal only.
                Mensagem = modi.WS.CancelaCupom(dr("CodEmpresas"), dr("NumeroNota"), dr("Serie"), dr("CodTerminal"), 0)
            End If
            ' Any response containing "Erro" (case-insensitive) counts as a failure; any other
            ' response is taken as the note number.
            If InStr(Mensagem, "Erro", CompareMethod.Text) > 0 Then
                ' InStr returns a position, and a nonzero value counts as True. The credit-limit
                ' message is cut down to its fixed text, dropping whatever detail followed it.
                If InStr(Mensagem, "Erro: O Cliente ultrapassou o limite de crédito", CompareMethod.Text) Then
                    Mensagem = "Erro: O Cliente ultrapassou o limite de crédito"
                End If
                ' The support alert goes out at most once per row, because EmailAlertaEnviado is
                ' stored with the row. If sending throws, the flag stays False and the next
                ' failure tries again.
                Dim alertaEnviado As Boolean = modi.RetornaBoolean(dr("EmailAlertaEnviado"))
                If alertaEnviado = False Then
                    Try
                        Dim email = New Email()
                        email.EnviarEmail("Vendas pendentes no sincronizador", "suporte@empresa.example",
                            "Suporte",
                            "Cliente " & modi.RetornaBranco(ModDB.PegaCampo("TAB_Empresas", "RazaoSocial", dr("CodEmpresas"), "", "", "Cod")) & " possuí vendas pendentes no sincronizador, por favor verifique.", "", Nothing, Nothing, False)
                        alertaEnviado = True
                    Catch ex As Exception
                    End Try
                End If
                ' The row stays pending, and Status gets the first 200 characters of the error
                ' with quotes doubled. A non-empty Status then keeps it out of normal batches
                ' until a forced sync.
                ModDB.ExecutaSQL("Update TAB_SincVendas set Atualizado = 0, EmailAlertaEnviado=" & IIf(alertaEnviado, "1", "0") & ",Status = '" & Replace(Mid(Mensagem, 1, 200), "'", "''") & "' where cod = " & dr("Cod"), "")
            Else
                ' On success, the response text is written unquoted as NumeroNota; for example, a
                ' response of "4521" stores note 4521 and marks the row done.
                ModDB.ExecutaSQL("Update TAB_SincVendas set Atualizado = 1, NumeroNota = " & Mensagem & " where cod = " & dr("Cod"), "")
            End If
            ' Between 07:00 and 18:59, the worker pauses 15 s after every 10 rows. A 30-row batch
            ' at 10h waits after rows 10, 20 and 30, adding 45 s; outside those hours there is no
            ' pause.
            If Now.Hour > 6 And Now.Hour < 19 Then
                x += 1
                If x >= 10 Then
                    x = 0
                    System.Threading.Thread.Sleep(15000)
                    Application.DoEvents()
                End If
            End If
            Application.DoEvents()
        Next
        ' Clearing the running flag here lets the next execution tick start another batch.
        FinalizaImportacao()
    End Sub
    ''' <summary>
    ''' Order-mode queue: orders not yet written to the ERP (idnGravadoErp 0 or null), lowest
    ''' idPedido first. Failed orders keep the flag at 0, so they come back in every batch.
    ''' </summary>
    Private Function CarregaFilaPorjetoQion(Optional Top As String = "") As DataTable
        SQL = "select "
        If Top <> "" Then
            SQL += " Top " & Top
        End If
        SQL += " idPedido, "
        SQL += " numeroPedido, "
        SQL += " observacaoPedido, "
        SQL += " observacaoEntrega, "
        SQL += " dataPedido, "
        SQL += " idTipoPedido, "
        SQL += " idLocal, "
        SQL += " idUsuario, "
        SQL += " idLocalFilialVenda, "
        SQL += " isnull(IDCondicaoPagamento,0) as IDCondicaoPagamento "
        SQL += " From qion.Qion_Pedido "
        SQL += " Where isnull(idnGravadoErp,0) = 0 "
        SQL += " Order by idPedido "
        Return ModDB.GeraTabela(SQL, "Vendas")
    End Function
    ''' <summary>
    ''' Worker entry point for order mode. Each order is sent to GravaPedido; on success the order
    ''' and its items are stamped with the ERP codes in one multi-statement run.
    ''' </summary>
    Private Sub ImportaPedidosProjetoQion(dt As DataTable)
        IniciaImportacao()
        If Not threadExecutando Then Exit Sub
        Dim x As Integer = 0
        ' One DataSet is reused across rows, so the previous row's "it" table is removed before
        ' the new one is added.
        Dim dt_it As New DataSet
        Dim dt_tab As DataTable
        Dim codPedido As Integer
        Dim ExibeMensagem As String
        ' Parallel lists of column names and values for GravaDados; SQL_Comandos gathers the
        ' statements run together at the end of each row.
        Dim SQLUpd As New ArrayList
        Dim SQL_ValoresUpd As New ArrayList
        Dim SQL_Comandos As New ArrayList
        For Each dr As DataRow In dt.Rows
            If Not status Then
                Exit For
            End If
            If dt_it.Tables.Contains("it") = True Then
                dt_it.Tables.Remove("it")
            End If
            ' Item columns are aliased to the names used by GravaPedido's item table, and a null
            ' price table becomes 0.
            SQL = " Select idProduto as CodProdutos, "
            SQL += " isnull(idTabelaPreco,0) as CodProdutosPrecosTipos, "
            SQL += " precoVenda as ValorUnidade, "
            SQL += " quantidade as Quantidade "
            SQL += " From qion.Qion_PedidoProduto "
            SQL += " Where idPedido = " & dr("idPedido")
            dt_it.Tables.Add(ModDB.GeraTabela(SQL, "it"))

            ' The order note and the delivery note are joined with a space; "A" and "B" give "A
            ' B", and an empty order note with "B" gives " B".
            With ModDB
                ExibeMensagem = .RetornaBranco(dr("observacaoPedido"))
                If .RetornaBranco(dr("observacaoEntrega")) <> "" Then
                    ExibeMensagem &= " " & dr("observacaoEntrega")
                End If
            End With

            Mensagem = modi.WS_AlvoLin.GravaPedido(dr("idLocalFilialVenda"),
                                                  0, dr("numeroPedido"), dr("dataPedido"),
                                                  "V", 1, dr("idLocal"),
                                                  ModDB.RetornaZero(dr("idTipoPedido")),
                                                  dr("idUsuario"),
                                                  ExibeMensagem,
                                                  "", 0, 1, 0.00, 0, dt_it, dr("IDCondicaoPagamento"), 0)
            ' A response without "Erro" is the new ERP order number; it is converted to Integer
            ' when assigned to codPedido.
            If InStr(Mensagem, "Erro", CompareMethod.Text) = 0 Then
                codPedido = Mensagem
                SQLUpd.Clear()
                SQL_ValoresUpd.Clear()
                ' A fresh command list for each row keeps the previous order's statements from
                ' running again.
                SQL_Comandos = New ArrayList
                SQLUpd.Add("idnGravadoErp")
                SQL_ValoresUpd.Add(1)
                SQLUpd.Add("dataHoraAtualizacaoErp")
                SQL_ValoresUpd.Add(Now)
                SQLUpd.Add("numeroPedidoERP")
                SQL_ValoresUpd.Add(dr("numeroPedido"))
                SQLUpd.Add("codigoERP")
                SQL_ValoresUpd.Add(codPedido)
                ' The text returned by GravaDados for the order header goes first in the command
                ' list, ahead of the item updates.
                Mensagem = ModDB.GravaDados("qion.Qion_Pedido", True, dr("idPedido"), "",
                                            True, SQLUpd, SQL_ValoresUpd, "idPedido", False, False)
                If InStr(Mensagem, "Erro", CompareMethod.Text) = 0 Then
                    SQL_Comandos.Add(Mensagem)
                    ' Each ERP item of the new order is matched to its source item by product, and
                    ' the ERP item Cod is written back. Setting dateformat dmy together with style
                    ' 103 makes the dd/MM/yyyy HH:mm:ss text parse as day first.
                    SQL = " Select Cod, CodProdutos From TAB_PedidosItens "
                    SQL &= " Where CodPedidos = " & codPedido
                    dt_tab = ModDB.GeraTabela(SQL, "tab")
                    For Each dr2 As DataRow In dt_tab.Rows
                        SQL = " Set dateformat dmy; "
                        SQL &= " Update qion.Qion_PedidoProduto "
                        SQL &= " Set idnGravadoErp = 1, "
                        SQL &= " dataHoraAtualizacaoErp = convert(datetime,'" & Format(Now, "dd/MM/yyyy HH:mm:ss") & "',103), "
                        SQL &= " codigoERP = " & dr2("Cod")
                        SQL &= " Where idPedido = " & dr("idPedido")
                        SQL &= " And idProduto = " & dr2("CodProdutos")
                        SQL_Comandos.Add(SQL)
                    Next
                    Dim arraySQL() As String = SQL_Comandos.ToArray(System.Type.GetType("System.String"))
                    Mensagem = ModDB.VariasEtapasSQL(arraySQL)
                End If
            End If

            ' Same daytime throttle as the sales loop: 15 s after every 10 orders between 07:00
            ' and 18:59.
            If Now.Hour > 6 And Now.Hour < 19 Then
                x += 1
                If x >= 10 Then
                    x = 0
                    System.Threading.Thread.Sleep(15000)
                    Application.DoEvents()
                End If
            End If
            Application.DoEvents()
        Next
        FinalizaImportacao()
    End Sub
    ''' <summary>
    ''' Runs on the worker thread. It retests the connections, shows the loader through Invoke
    ''' because controls belong to the UI thread, and waits 10 s before the first row is sent.
    ''' </summary>
    Private Sub IniciaImportacao()
        Mensagem = modi.TestaConexoes(True, True, True)
        If Mensagem <> String.Empty Then
            MsgBox(Mensagem, vbInformation, "Atenção")
            ' Clearing the flag here undoes the True set by the timer, so the next execution tick
            ' may start a batch again.
            threadExecutando = False
            Exit Sub
        End If

        threadExecutando = True
        Dim mostraLoader As New MethodInvoker(Sub()
                                                  tmrAjaxLoader.Enabled = True
                                                  picAjaxLoader.Image = New Drawing.Bitmap(My.Resources.ajax_loader)
                                              End Sub)
        If InvokeRequired Then Me.Invoke(mostraLoader) Else mostraLoader()
        Application.DoEvents()
        System.Threading.Thread.Sleep(10000)

    End Sub
    ''' <summary>
    ''' The loader is hidden on the UI thread before the flag is cleared, so a new batch cannot
    ''' start while the previous loader is still showing.
    ''' </summary>
    Private Sub FinalizaImportacao()
        Dim ocultaLoader As New MethodInvoker(Sub()
                                                  picAjaxLoader.Image = Nothing
                                                  tmrAjaxLoader.Enabled = False
                                              End Sub)
        If InvokeRequired Then Me.Invoke(ocultaLoader) Else ocultaLoader()
        Application.DoEvents()
        threadExecutando = False
    End Sub
    ''' <summary>
    ''' While a batch runs, this timer only pumps pending UI messages every 500 ms.
    ''' </summary>
    Private Sub tmrAjaxLoader_Tick(sender As Object, e As EventArgs) Handles tmrAjaxLoader.Tick
        Application.DoEvents()
    End Sub
    ''' <summary>
    ''' The timer disables itself while it works and is re-enabled at Final. The next tick comes
    ''' after 50 s when the queue is empty or null, and after 15 s when a batch started or one is
    ''' still running. While stopped, it keeps its current interval.
    ''' </summary>
    Private Sub tmrExecucao_Tick(sender As Object, e As EventArgs) Handles tmrExecucao.Tick
        tmrExecucao.Enabled = False
        If Not status Then
            GoTo Final
        End If
        If Not threadExecutando Then
            Dim dt = New DataTable

            If modi.Configuracao.TipoSincronizador = Entidades.Enumerados.TipoSincronizador.Vendas_PDV Then
                ' The forced-error flag is consumed by a single load, so it covers at most one
                ' batch of 30 rows.
                dt = CarregaFilaVendasPDV(30, sincronizarVendasComErro)
                sincronizarVendasComErro = False
            Else
                dt = CarregaFilaPorjetoQion(30)
            End If
            If dt Is Nothing Then
                tmrExecucao.Interval = 50000
                GoTo Final
            Else
                If dt.Rows.Count = 0 Then
                    tmrExecucao.Interval = 50000
                    GoTo Final
                End If
            End If
            If modi.Configuracao.TipoSincronizador = Entidades.Enumerados.TipoSincronizador.Vendas_PDV Then
                ' Threading.Thread receives the methods as a parameterized start; the DataTable
                ' arrives through Start(dt).
                thread = New Threading.Thread(AddressOf ImportaNotas)
            Else
                thread = New Threading.Thread(AddressOf ImportaPedidosProjetoQion)
            End If

            ' The flag is set before Start, so a tick 15 s later cannot launch a second worker
            ' before IniciaImportacao has run.
            threadExecutando = True
            thread.Start(dt)
        End If
        tmrExecucao.Interval = 15000
Final:
        tmrExecucao.Enabled = True
    End Sub

    ''' <summary>
    ''' Refreshes the pending-rows grid while sync is on. It polls every 10 s when rows exist, and
    ''' every 30 s (sales) or 120 s (orders) when the list is empty. Exceptions are swallowed and
    ''' the timer is always re-enabled.
    ''' </summary>
    Private Sub tmrExibicao_Tick(sender As Object, e As EventArgs) Handles tmrExibicao.Tick
        Dim SQL As String
        tmrExibicao.Enabled = False
        If status Then
            Try
                If modi.Configuracao.TipoSincronizador = Entidades.Enumerados.TipoSincronizador.Vendas_PDV Then
                    ' Tipo labels each row as a sale or a cancellation from the Cancelamento flag,
                    ' with null treated as a sale.
                    SQL = " Select Case isnull(Cancelamento, 0) When 0 "
                    SQL += "        Then 'Venda' "
                    SQL += "        Else 'Cancelamento' "
                    SQL += " End Tipo, "
                    SQL += " IDVenda, "
                    SQL += " codEmpresas as Emp, "
                    SQL += " CodClientes as Cli, "
                    SQL += " DataEmissao as Data, "
                    SQL += " NumeroNota as Nota, "
                    SQL += " ValorTotalNota as Valor, "
                    SQL += " Status as Status "
                    SQL += " From TAB_SincVendas "
                    SQL += " Where isnull(Atualizado,0) = 0 "
                    SQL += " Order by cod "
                    dgwVendas.DataSource = ModDB.GeraTabela(SQL, "tab")
                    If dgwVendas.RowCount > 0 Then
                        tmrExibicao.Interval = 10000
                        dgwVendas.Columns("Tipo").Width = 100
                        dgwVendas.Columns("Emp").Width = 100
                        dgwVendas.Columns("Cli").Width = 100
                        dgwVendas.Columns("Data").Width = 100
                        dgwVendas.Columns("Nota").Width = 70
                        dgwVendas.Columns("Valor").Width = 150
                        dgwVendas.Columns("Status").Width = Me.Width - 480
                        ' IDVenda stays in the grid but hidden, because the cell-click handler
                        ' reads it for the lot popup.
                        dgwVendas.Columns("IDVenda").Visible = False
                    Else
                        tmrExibicao.Interval = 30000
                    End If
                Else
                    SQL = " Select numeroPedido as Pedido, "
                    SQL += " idLocal as Cli, "
                    SQL += " dataPedido as Data, "
                    SQL += " valorTotal as Valor "
                    SQL += " From qion.Qion_Pedido "
                    SQL += " Where isnull(idnGravadoErp,0) = 0 "
                    SQL += " Order by idPedido "
                    dgwVendas.DataSource = ModDB.GeraTabela(SQL, "tab")
                    If dgwVendas.RowCount > 0 Then
                        tmrExibicao.Interval = 10000
                        dgwVendas.Columns("Pedido").Width = 150
                        dgwVendas.Columns("Cli").Width = 150
                        dgwVendas.Columns("Data").Width = 100
                        dgwVendas.Columns("Valor").Width = 150
                    Else
                        tmrExibicao.Interval = 120000
                    End If
                End If
                ' The label shows the grid row count, for example "12 Vendas Pendentes" in PDV
                ' mode or "3 Pedidos Pendentes" in order mode.
                lblTotalVenas.Text = String.Format("{0} {1} Pendentes", dgwVendas.RowCount, IIf(modi.Configuracao.TipoSincronizador = Entidades.Enumerados.TipoSincronizador.Vendas_PDV, "Vendas", "Pedidos"))
            Catch ex As Exception
            End Try
        End If
        tmrExibicao.Enabled = True
    End Sub

    ''' <summary>
    ''' The grid is pinned to the left edge and stretched to the form width on every resize.
    ''' </summary>
    Private Sub frmPrincipal_Resize(sender As Object, e As EventArgs) Handles Me.Resize
        dgwVendas.Left = 0
        dgwVendas.Width = Me.Width
    End Sub
    Private Sub btnStatus_Click(sender As Object, e As EventArgs) Handles btnStatus.Click
        MudaStatus()
    End Sub

    ''' <summary>
    ''' The request is only recorded while sync is on; it takes effect on the next queue load in
    ''' tmrExecucao_Tick.
    ''' </summary>
    Private Sub btnSincronizarVendasComErro_Click(sender As Object, e As EventArgs) Handles btnSincronizarVendasComErro.Click
        If Not status Then
            MsgBox("Para sincronizar as vendas é necessário iniciar o sincronizador!", vbInformation, "Atenção")
            Exit Sub
        End If
        sincronizarVendasComErro = True
    End Sub

    ''' <summary>
    ''' The state toggles only after a successful connection test; a failure leaves Start/Stop
    ''' unchanged. Stopping does not abort the worker, which exits at its next per-row check.
    ''' </summary>
    Private Sub MudaStatus()
        Mensagem = modi.TestaConexoes(True, True, True)
        If Mensagem <> String.Empty Then
            MsgBox(Mensagem, vbInformation, "Atenção")
            Exit Sub
        End If
        status = Not status
        If status Then
            btnStatus.Text = "Stop"
            btnStatus.ForeColor = Color.DarkRed
        Else
            btnStatus.Text = "Start"
            btnStatus.ForeColor = Color.Green
        End If
    End Sub

    ''' <summary>
    ''' Closing this form ends the whole application.
    ''' </summary>
    Private Sub frmPrincipal_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        Application.Exit()
    End Sub

    ''' <summary>
    ''' A click on a PDV row whose Status mentions Lote/Nro.Série opens a popup for the product
    ''' named in that message. Order mode has no Status column, so the guard below exits there.
    ''' </summary>
    Private Sub dgwVendas_CellContentClick(sender As Object, e As DataGridViewCellEventArgs) Handles dgwVendas.CellContentClick

        Dim frm As frmPopUpProdutoErro
        If e.RowIndex < 0 OrElse Not dgwVendas.Columns.Contains("Status") Then
            Exit Sub
        End If
        Mensagem = Convert.ToString(dgwVendas.Rows(e.RowIndex).Cells("Status").Value)

        If Mensagem.ToString.Contains("Lote/Nro.Série") Then
            ' IndexOf is zero-based and Mid is one-based, and "<BR>Produto" is 11 characters long.
            ' Adding 12 therefore starts Mid at the character right after the marker. From 6
            ' characters such as " 1234 ", only the digits are kept, giving product 1234.
            Dim CodProduto As Integer = Convert.ToInt32(ModDB.RetornaZero(modi.SomenteNumeros(Mid(Mensagem, Mensagem.IndexOf("<BR>Produto") + 12, 6))))
            Dim IDVenda As String = ModDB.RetornaBranco(dgwVendas.Rows(e.RowIndex).Cells("IDVenda").Value)
            If IsNothing(frm) Then
                frm = New frmPopUpProdutoErro(CodProduto, IDVenda)
                frm.ShowDialog()
                frm.Dispose()
            End If
        End If

    End Sub
End Class
