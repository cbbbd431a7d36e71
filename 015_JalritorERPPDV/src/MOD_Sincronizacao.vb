''' <summary>
''' Synchronisation of the local database (Rede = 1) with the ERP through the web service.
''' Recebimento brings the master data the terminal sells with, each table from the date of its last
''' reception (DatasAtualizacao.xml); Envia sends the sales, cancellations and till movements not yet
''' integrated and marks them. Progress goes to the given text box.
''' </summary>
Public Class MOD_Sincronizacao

    ''' <summary>
    ''' modiPDV supplies the web service, the configuration and the error checks; modiDB does the
    ''' local reads and writes.
    ''' </summary>
    Private modiPDV As New MOD_PDV
    Private modiDB As New MOD_DB
    Private txtLog As TextBox

    ''' <summary>
    ''' Tables whose Cod is an identity column: they are replaced whole, their codes given by the
    ''' database.
    ''' </summary>
    Private Shared ReadOnly TabelasIdentity As String() = {"TAB_EmpresasNaturezaOperacao", "TAB_UsuariosNaturezaOperacao", "TAB_UsuariosBancos", "TAB_UsuariosCondicoes", "TAB_ProdutosEstoque", "TAB_RegrasPromocoes"}

    ''' <summary>
    ''' Columns of the local configuration that belong to the terminal, not to the ERP.
    ''' </summary>
    Private Shared ReadOnly ColunasLocais As String() = {"CodigoAtualizacaoDB", "DataIndice"}

    ''' <summary>
    ''' txtLog may be Nothing, in which case the class runs without showing progress.
    ''' </summary>
    Public Sub New(ByVal txtLog As TextBox)
        Me.txtLog = txtLog
    End Sub

    ''' <summary>
    ''' Appends a time-stamped line and calls DoEvents so the text box repaints during the long
    ''' loops. With no text box it does nothing.
    ''' </summary>
    Private Sub Log(ByVal texto As String)
        If txtLog Is Nothing Then Exit Sub
        txtLog.AppendText(Format(Now, "HH:mm:ss") & " " & texto & Environment.NewLine)
        Application.DoEvents()
    End Sub

#Region "Recebimento"

    ''' <summary>
    ''' Reads the whole list of tables and their last reception dates from the DatasAtualizacao file
    ''' on every call, so each lookup and each save sees what the last save wrote.
    ''' </summary>
    Private Function DatasAtualizacao() As List(Of Entidades.DatasAtualizacao)
        Dim datas As New List(Of Entidades.DatasAtualizacao)
        Entidades.Serializacao(Of Entidades.DatasAtualizacao).Deserialize(datas, Entidades.Enumerados.pathArquivo.DatasAtualizacao)
        Return datas
    End Function

    ''' <summary>
    ''' Gives the date from which a table's rows are asked for. A table with no entry, a value that
    ''' is not a date, or a table in TabelasIdentity gets 1 Jan 1900, so those tables are fetched
    ''' whole; for example, TAB_ProdutosEstoque always starts from 1900 even when the file holds a
    ''' later date.
    ''' </summary>
    Private Function DataUltima(ByVal tabela As String) As Date
        Dim data = DatasAtualizacao().FirstOrDefault(Function(d) d.Tabela = tabela)
        ' Example: an entry "15/03/2024 10:00:00" for TAB_Cidades is returned as that date, and
        ' the server is asked only for what changed since then.
        If data Is Nothing OrElse Not IsDate(data.Data) OrElse TabelasIdentity.Contains(tabela) Then Return New Date(1900, 1, 1)
        Return CDate(data.Data)
    End Function

    Private Sub GravaDataUltima(ByVal tabela As String, ByVal data As Date)
        Dim datas = DatasAtualizacao()
        ' Removes every entry for the table before adding the new one, so the file keeps at most
        ' one date per table and FirstOrDefault in DataUltima has only one to find.
        datas.RemoveAll(Function(d) d.Tabela = tabela)
        ' Stored as day/month/year with seconds; DataUltima reads it back through IsDate and
        ' CDate.
        datas.Add(New Entidades.DatasAtualizacao With {.Tabela = tabela, .Data = data.ToString("dd/MM/yyyy HH:mm:ss")})
        Entidades.Serializacao(Of Entidades.DatasAtualizacao).Serialize(datas, Entidades.Enumerados.pathArquivo.DatasAtualizacao)
    End Sub

    ''' <summary>
    ''' Writes the rows the server sent into the local table, with the columns both have: a row
    ''' whose Cod is already there is replaced, an identity table is replaced whole. A column the
    ''' server sends empty keeps the local table's default.
    ''' </summary>
    Private Function GravaTabela(ByVal tabela As String, ByVal ds As DataSet) As String
        ' A missing or table-less result counts as success: Recebimento then records the step's
        ' start date as the new last reception.
        If ds Is Nothing OrElse ds.Tables.Count = 0 Then Return ""
        Dim recebida = ds.Tables(0)
        ' The query with WHERE 1 = 0 returns no rows, only the local table's columns, which are
        ' used to filter what the server sent.
        Dim locais = modiDB.GeraTabela("SELECT * FROM " & tabela & " WHERE 1 = 0").Columns.Cast(Of DataColumn).Select(Function(c) c.ColumnName).ToList
        Dim identity = TabelasIdentity.Contains(tabela)
        ' Keeps a received column only if the local table has it under any letter case, it is not
        ' one of ColunasLocais, and, for identity tables, it is not Cod. Example: for a
        ' non-identity table whose server columns are Cod, Nome, DataIndice, Extra and whose local
        ' columns are Cod, Nome, DataIndice, the result is Cod and Nome.
        Dim colunas = recebida.Columns.Cast(Of DataColumn).Select(Function(c) c.ColumnName).
            Where(Function(c) locais.Contains(c, StringComparer.OrdinalIgnoreCase) AndAlso Not ColunasLocais.Contains(c, StringComparer.OrdinalIgnoreCase) AndAlso Not (identity AndAlso c.Equals("Cod", StringComparison.OrdinalIgnoreCase))).ToList
        ' Rows are replaced one by one by code only for non-identity tables whose received columns
        ' include Cod; any other table is emptied first and filled again.
        Dim porCodigo = Not identity AndAlso colunas.Contains("Cod", StringComparer.OrdinalIgnoreCase)

        ' One transaction: the rows go in with their values as parameters, all or none.
        Using conexao As New SqlClient.SqlConnection(modiDB.StrSql)
            ' Every delete and insert below runs on this connection and transaction, so a rollback
            ' puts the table back as it was before the call.
            conexao.Open()
            Dim transacao = conexao.BeginTransaction()
            Dim retorno As String = ""
            Try
                ' The general configuration table is never emptied; identity tables and tables
                ' without a received Cod lose all their rows here, inside the transaction.
                If Not porCodigo AndAlso tabela <> "TAB_ConfiguradorGeral" Then Call New SqlClient.SqlCommand("DELETE FROM " & tabela, conexao, transacao).ExecuteNonQuery()
                For Each linha As DataRow In recebida.Rows
                    Dim campos As New ArrayList
                    Dim valores As New ArrayList
                    ' Cod is never sent as a field, and a DBNull value is left out, so the local
                    ' column's default applies to it.
                    For Each coluna In colunas.Where(Function(c) Not c.Equals("Cod", StringComparison.OrdinalIgnoreCase) AndAlso Not IsDBNull(linha(c)))
                        campos.Add(coluna)
                        valores.Add(linha(coluna))
                    Next
                    If tabela = "TAB_ConfiguradorGeral" Then
                        ' Each received configuration row goes through GravaDados with the flag
                        ' True and code 1, rather than through the delete-and-insert used for
                        ' other tables.
                        retorno = modiDB.GravaDados(tabela, True, 1, "", False, campos, valores, "Cod", False, False, "", transacao)
                    ElseIf porCodigo Then
                        ' Deleting the row with the same code before inserting it turns the insert
                        ' into a replace, whether or not the row existed.
                        Dim apaga As New SqlClient.SqlCommand("DELETE FROM " & tabela & " WHERE Cod = @Cod", conexao, transacao)
                        apaga.Parameters.AddWithValue("@Cod", CInt(linha("Cod")))
                        apaga.ExecuteNonQuery()
                        retorno = modiDB.GravaDados(tabela, False, CInt(linha("Cod")), "", False, campos, valores, "Cod", False, False, "", transacao)
                    Else
                        ' Identity-table rows are inserted with code 0 into the table emptied
                        ' above, so the database gives each row its own code.
                        retorno = modiDB.GravaDados(tabela, False, 0, "", False, campos, valores, "Cod", False, True, "", transacao)
                    End If
                    ' Stops at the first row whose result VerificaErro flags; the rows written
                    ' before it are then handled by the commit or rollback below.
                    If modiPDV.VerificaErro(retorno) <> "" Then Exit For
                Next
                ' Commits only when the last value GravaDados returned is empty; any other value
                ' rolls back every row written in this call.
                If retorno = "" Then transacao.Commit() Else transacao.Rollback()
            Catch ex As Exception
                ' Any exception, from SQL or from reading a row's Cod, also undoes the whole
                ' table.
                transacao.Rollback()
                retorno = "Erro: " & ex.Message
            End Try
            ' Prefixes the table name so the caller can tell which step failed.
            Return If(retorno = "", "", tabela & ": " & retorno)
        End Using
    End Function

    ''' <summary>
    ''' Receives the chosen groups of tables. Usuarios brings users, their groups and permissions,
    ''' banks, natures and payment conditions, which login and sale need.
    ''' </summary>
    Public Function Recebimento(ByVal Manual As Boolean, ByVal ConfiguradorGeral As Boolean, ByVal Empresa As Boolean, ByVal Bancos As Boolean, ByVal Cidades As Boolean,
                                ByVal Clientes As Boolean, ByVal Funcionarios As Boolean, ByVal NaturezasOperacao As Boolean, ByVal Grupos As Boolean, ByVal Produtos As Boolean,
                                ByVal CodigosBarra As Boolean, ByVal Grades As Boolean, ByVal Estoques As Boolean, ByVal DetalheLote As Boolean, ByVal Precos As Boolean,
                                ByVal RegrasPromocoes As Boolean, ByVal Usuarios As Boolean) As String
        ' The web service and company code are read once and captured by every loader below.
        Dim ws = modiPDV.WS
        Dim codEmpresa As Integer = modiPDV.Configuracao.CodEmpresas
        ' Each step holds its flag, its local table and a loader that takes the since-date. Steps
        ' run in list order, and one flag can cover several tables. Loaders that ignore the date,
        ' such as the one for TAB_BandeirasCartao, return their full set on every run.
        Dim etapas As New List(Of Tuple(Of Boolean, String, Func(Of Date, DataSet))) From {
            Tuple.Create(ConfiguradorGeral, "TAB_ConfiguradorGeral", New Func(Of Date, DataSet)(Function(d) ws.CarregaConfiguradorGeral())),
            Tuple.Create(Empresa, "TAB_Empresas", New Func(Of Date, DataSet)(Function(d) ws.CarregaEmpresa(codEmpresa, d, False))),
            Tuple.Create(Empresa, "TAB_EmpresasNaturezaOperacao", New Func(Of Date, DataSet)(Function(d) ws.CarregaNaturezaOperacaoEmpresas(codEmpresa))),
            Tuple.Create(Bancos, "TAB_Bancos", New Func(Of Date, DataSet)(Function(d) ws.CarregaBancos(d))),
            Tuple.Create(Bancos, "TAB_BancosEmpresas", New Func(Of Date, DataSet)(Function(d) ws.CarregaBancosEmpresas(d))),
            Tuple.Create(Bancos, "TAB_BandeirasCartao", New Func(Of Date, DataSet)(Function(d) ws.CarregaBandeirasCartao(codEmpresa))),
            Tuple.Create(Cidades, "TAB_Cidades", New Func(Of Date, DataSet)(Function(d) ws.CarregaCidades(d))),
            Tuple.Create(Clientes, "TAB_Clientes", New Func(Of Date, DataSet)(Function(d) ws.CarregaClientes(d))),
            Tuple.Create(Clientes, "TAB_ClientesFuncionarios", New Func(Of Date, DataSet)(Function(d) ws.CarregaClientesFuncionarios(d))),
            Tuple.Create(Funcionarios, "TAB_Funcionarios", New Func(Of Date, DataSet)(Function(d) ws.CarregaFuncionarios(d))),
            Tuple.Create(NaturezasOperacao, "TAB_NaturezaOperacao", New Func(Of Date, DataSet)(Function(d) ws.CarregaNaturezas(d))),
            Tuple.Create(NaturezasOperacao, "TAB_Condicoes", New Func(Of Date, DataSet)(Function(d) ws.CarregaCondicoes(codEmpresa))),
            Tuple.Create(Grupos, "TAB_ProdutosGrupos", New Func(Of Date, DataSet)(Function(d) ws.CarregaGruposProdutos(d))),
            Tuple.Create(Produtos, "TAB_Produtos", New Func(Of Date, DataSet)(Function(d) ws.CarregaProdutos(d, codEmpresa))),
            Tuple.Create(Produtos, "TAB_ProdutosOrigemEmpresa", New Func(Of Date, DataSet)(Function(d) ws.CarregaProdutosOrigemEmpresa(codEmpresa))),
            Tuple.Create(CodigosBarra, "TAB_ProdutosCodigoBarra", New Func(Of Date, DataSet)(Function(d) ws.CarregaCodigoBarra(d))),
            Tuple.Create(Grades, "TAB_ProdutosGradeTipo", New Func(Of Date, DataSet)(Function(d) ws.CarregaProdutosGradeTipo(d))),
            Tuple.Create(Estoques, "TAB_ProdutosEstoque", New Func(Of Date, DataSet)(Function(d) ws.CarregaEstoque(d, codEmpresa))),
            Tuple.Create(DetalheLote, "TAB_ProdutosLotesDetalhes", New Func(Of Date, DataSet)(Function(d) ws.CarregaProdutosLotesDetalhes(d))),
            Tuple.Create(Precos, "TAB_ProdutosPrecos", New Func(Of Date, DataSet)(Function(d) ws.CarregaPrecos(d, codEmpresa, modiPDV.Configuracao.CodTabelaPreco, ""))),
            Tuple.Create(RegrasPromocoes, "TAB_RegrasPromocoes", New Func(Of Date, DataSet)(Function(d) ws.CarregaRegrasPromocoes(d, codEmpresa))),
            Tuple.Create(Usuarios, "TAB_Usuarios", New Func(Of Date, DataSet)(Function(d) ws.CarregaUsuarios(d))),
            Tuple.Create(Usuarios, "TAB_UsuariosGruposUsuarios", New Func(Of Date, DataSet)(Function(d) ws.CarregaUsuariosGrupos(d))),
            Tuple.Create(Usuarios, "TAB_UsuariosPermissoes", New Func(Of Date, DataSet)(Function(d) ws.CarregaUsuariosPermissoes(d))),
            Tuple.Create(Usuarios, "TAB_UsuariosBancos", New Func(Of Date, DataSet)(Function(d) ws.CarregaUsuariosBancos(d))),
            Tuple.Create(Usuarios, "TAB_UsuariosFuncionarios", New Func(Of Date, DataSet)(Function(d) ws.CarregaUsuariosFuncionarios(d))),
            Tuple.Create(Usuarios, "TAB_UsuariosCondicoes", New Func(Of Date, DataSet)(Function(d) ws.CarregaUsuariosCondicoes(codEmpresa))),
            Tuple.Create(Usuarios, "TAB_UsuariosNaturezaOperacao", New Func(Of Date, DataSet)(Function(d) ws.CarregaNaturezaOperacaoUsuarios(d)))}

        ' Only the steps whose flag is True run, still in list order.
        For Each etapa In etapas.Where(Function(t) t.Item1)
            Log("Recebendo " & etapa.Item2 & "...")
            ' The time is taken before the request, so the date saved afterwards is when this step
            ' began, not when it ended.
            Dim inicio = Now
            Dim mensagem As String
            Try
                ' DataUltima is evaluated first, its date is passed to the loader, and the DataSet
                ' returned is written by GravaTabela; an exception from the web service is caught
                ' just like a write error.
                mensagem = GravaTabela(etapa.Item2, etapa.Item3(DataUltima(etapa.Item2)))
            Catch ex As Exception
                mensagem = "Erro: " & etapa.Item2 & ": " & ex.Message
            End Try
            If mensagem <> "" Then
                Log(mensagem)
                ' The first failure ends the whole reception. Later steps do not run, and earlier
                ' steps keep their new dates. The result always starts with "Erro": for example,
                ' "TAB_Cidades: Erro: x" becomes "Erro: TAB_Cidades: Erro: x".
                Return If(mensagem.StartsWith("Erro"), mensagem, "Erro: " & mensagem)
            End If
            ' The date is saved only after a successful write, so a failed table is asked for
            ' again from its older date next time.
            GravaDataUltima(etapa.Item2, inicio)
        Next
        Log("Recebimento concluído.")
        Return ""
    End Function

#End Region

#Region "Envio"

    Private Function Texto(ByVal valor As Object) As String
        ' DBNull becomes an empty string, and numbers and dates are formatted with the invariant
        ' culture; for example, 12.5 is sent as "12.5" whatever the machine's regional settings
        ' are.
        Return If(IsDBNull(valor), "", Convert.ToString(valor, Globalization.CultureInfo.InvariantCulture))
    End Function

    Private Function Tabela(ByVal sql As String, ParamArray parametros() As SqlClient.SqlParameter) As DataTable
        ' Only the first table of the result is used.
        Return modiDB.ConsultaSQLDataSet(sql, parametros).Tables(0)
    End Function

    ''' <summary>
    ''' Sends what the terminal recorded and the server has not got. A sale the server already holds
    ''' is marked as sent when ApagarEncontradosNoServidor is on.
    ''' </summary>
    Public Function Envia(ByVal ApagarEncontradosNoServidor As Boolean) As String
        ' Unlike Recebimento, each failure here is collected and the loops go on with the next
        ' record, so one rejected sale does not hold back the others.
        Dim erros As New List(Of String)
        Dim ws = modiPDV.WS
        Dim usuario As Integer = modiPDV.Configuracao.CodUsuarioLogado

        ' Till openings first: the sales and movements refer to the code the server gives them.
        For Each caixa As DataRow In Tabela("SELECT * FROM TAB_FinanceiroBancosCaixaFechamento WHERE IntegradoAbertura = 0").Rows
            Log("Enviando abertura do caixa " & caixa("Cod") & "...")
            ' The opening is identified to the server by its IDGuid; HoraAbertura goes through
            ' Texto, so a null hour is sent as "".
            Dim retorno = ws.GravaSincCaixaFechamento_Abertura(Texto(caixa("IDGuid")), caixa("CodEmpresas"), caixa("CodBancos"), caixa("DataAbertura"), Texto(caixa("HoraAbertura")), caixa("CodUsuariosCriacao"), caixa("DataCriacao"))
            ' A rejected opening stays with IntegradoAbertura = 0 and is sent again on the next
            ' call.
            If modiPDV.VerificaErro(retorno) <> "" Then erros.Add(retorno) : Continue For
            ' Val reads the server's reply as the till's server code, for example "123" gives 123.
            ' The sales, movements, blind counts and closing below all send this stored code.
            modiDB.ExecutaSQLDBLocal("UPDATE TAB_FinanceiroBancosCaixaFechamento SET IntegradoAbertura = 1, CodSincCaixaFechamentoERP = @CodSinc WHERE Cod = @Cod",
                                     New SqlClient.SqlParameter("@CodSinc", CInt(Val(retorno))), New SqlClient.SqlParameter("@Cod", caixa("Cod")))
        Next

        ' The LEFT JOIN with isnull sends 0 as the till code when the sale has no till or its till
        ' has no server code yet. Only issued sales are sent, and with UsarControleEntrega on,
        ' only those marked delivered ('S').
        For Each venda As DataRow In Tabela("SELECT pre.*, isnull(cx.CodSincCaixaFechamentoERP, 0) AS CodSincCaixa FROM TAB_PreVenda pre LEFT JOIN TAB_FinanceiroBancosCaixaFechamento cx ON cx.Cod = pre.CodFinanceiroBancosCaixaFechamento " &
                                            "WHERE pre.Integrado = 0 AND pre.Emitido = 1" & If(modiPDV.Configuracao.UsarControleEntrega, " AND isnull(pre.Entregue, '') = 'S'", "")).Rows
            Log("Enviando venda " & venda("Cod") & "...")
            Dim cod As New SqlClient.SqlParameter("@Cod", venda("Cod"))
            Dim itens As New DataSet
            ' Copy detaches the table from the DataSet the query returned, since a DataTable can
            ' belong to only one DataSet at a time.
            itens.Tables.Add(Tabela("SELECT * FROM TAB_PreVendaItens WHERE CodPreVenda = @Cod", cod).Copy)
            Dim parcelas As New DataSet
            parcelas.Tables.Add(Tabela("SELECT * FROM TAB_PreVendaTitulos WHERE CodPreVenda = @Cod", New SqlClient.SqlParameter("@Cod", venda("Cod"))).Copy)
            Dim lotes As New DataSet
            lotes.Tables.Add(Tabela("SELECT lt.* FROM TAB_PreVendaItensLote lt INNER JOIN TAB_PreVendaItens it ON it.Cod = lt.CodPreVendaItens WHERE it.CodPreVenda = @Cod", New SqlClient.SqlParameter("@Cod", venda("Cod"))).Copy)
            ' Gives DBNull for a column the local sale table lacks, which Texto turns into "" and
            ' Val into 0, so these fields are optional in the local schema.
            Dim coluna = Function(nome As String) If(venda.Table.Columns.Contains(nome), venda(nome), DBNull.Value)
            Dim retorno = ws.GravaSinvVenda(venda("CodEmpresas"), venda("CodClientes"), Texto(coluna("DescricaoCliente")), Texto(coluna("CNPJCPFCliente")), venda("CodFuncionarios"), Texto(venda("Data")),
                                            Texto(venda("NumeroCupom")), Texto(venda("Serie")), Texto(coluna("Modelo")), Texto(coluna("Especie")), venda("CodNaturezaOperacao"),
                                            Texto(venda("ValorTotalProdutos")), Texto(coluna("ValorTotalServicos")), Texto(coluna("ValorContabil")), Texto(venda("DescontoValor")), Texto(venda("DescontoPercentual")),
                                            Texto(venda("AcrescimoValor")), Texto(venda("AcrescimoPercentual")), Texto(coluna("ValorBaseICM")), Texto(coluna("ValorICM")), Texto(coluna("ValorICMIsento")),
                                            Texto(coluna("ValorICMOutras")), Texto(coluna("ValorISSQN")), Texto(venda("Observacoes")), venda("CodTerminal"), Texto(venda("DataHoraVenda")),
                                            Texto(venda("DataHoraFaturamento")), Texto(venda("DataHoraEntrega")), Texto(venda("IDVenda")), Texto(coluna("NFeID")), Texto(coluna("NFeProtocoloEnvio")),
                                            Texto(coluna("NFeProtocoloCancelamento")), Texto(coluna("NFeLote")), CInt(Val(Texto(coluna("NFeContingencia")))), Texto(coluna("NFeTipoAmbiente")),
                                            Texto(coluna("NFeDataRecebimento")), Texto(coluna("NFeXMLDistribuicao")), itens, parcelas, Texto(coluna("UsuarioLiberacaoLimiteCredito")),
                                            CInt(Val(Texto(coluna("CodUsuariosCriacao")))), Val(Texto(coluna("ValorFrete"))), Texto(coluna("DescricaoTransportador")), Texto(coluna("UsuarioLiberacaoSaldoDevedor")),
                                            venda("Cod"), lotes, CInt(Val(Texto(coluna("EmailEnviado")))), Texto(coluna("NaoEnviaCpfCnpjSefaz")) = "True", CInt(Val(Texto(coluna("CodNumericoChaveAcesso")))),
                                            CInt(Val(Texto(coluna("CFeNumero")))), Texto(coluna("SerieEquipamentoSat")), Texto(coluna("CfeAssinaturaQrCode")), Texto(coluna("CfeXml")),
                                            Texto(coluna("CFeXmlCancelamento")), CInt(Val(Texto(coluna("CodFuncionariosAuxiliar")))), venda("CodSincCaixa"))
            ' A sale counts as sent when VerificaErro finds no error or, with
            ' ApagarEncontradosNoServidor on, when the reply contains "existe" in any letter case;
            ' any other reply leaves it pending and adds it to the errors.
            If modiPDV.VerificaErro(retorno) = "" OrElse (ApagarEncontradosNoServidor AndAlso InStr(retorno, "existe", CompareMethod.Text) > 0) Then
                ' Marking goes through SetaStatusIntegrado with the local sale code, which takes
                ' the sale out of this query's next run.
                modiPDV.SetaStatusIntegrado(venda("Cod"))
            Else
                erros.Add("Venda " & venda("Cod") & ": " & retorno)
            End If
        Next

        ' Each pending cancellation takes its IDVenda, protocol, XML and denial flag from the sale
        ' it cancels, with isnull giving "" or 0 when the sale lacks them.
        For Each cancelada As DataRow In Tabela("SELECT nc.Cod, nc.Motivo, nc.CodUsuariosCriacao, pre.IDVenda, isnull(pre.NFeProtocoloCancelamento, '') AS Protocolo, isnull(pre.NFeXmlCancelamento, '') AS Xml, " &
                                                "isnull(pre.Denegada, 0) AS Denegada FROM TAB_NotasCanceladas nc INNER JOIN TAB_PreVenda pre ON pre.Cod = nc.CodPreVenda WHERE nc.Integrado = 0").Rows
            Log("Enviando cancelamento " & cancelada("Cod") & "...")
            ' Texto, CBool and Val turn the row's values into the parameter types; a null creation
            ' user becomes 0.
            Dim retorno = ws.GravaSincVendaCancelada(Texto(cancelada("IDVenda")), Texto(cancelada("Protocolo")), Texto(cancelada("Xml")), Texto(cancelada("Motivo")), CBool(cancelada("Denegada")), CInt(Val(Texto(cancelada("CodUsuariosCriacao")))))
            ' A cancellation is marked only when the server accepts it; otherwise its reply joins
            ' the errors and it stays pending.
            If modiPDV.VerificaErro(retorno) = "" Then modiPDV.SetaStatusIntegradoCancelamentoNota(cancelada("Cod")) Else erros.Add(retorno)
        Next

        ' Only movements whose till opening is already integrated are sent, since they need its
        ' server code. The openings loop runs earlier in the same call, so a till opened just now
        ' already qualifies.
        For Each lancamento As DataRow In Tabela("SELECT l.*, cx.CodSincCaixaFechamentoERP FROM TAB_FinanceiroBancosCaixaFechamentoLancamento l INNER JOIN TAB_FinanceiroBancosCaixaFechamento cx ON cx.Cod = l.CodFinanceiroBancosCaixaFechamento " &
                                                 "WHERE l.Integrado = 0 AND cx.IntegradoAbertura = 1").Rows
            ' Both the server till code and the launch's IDGuid go with each movement; the
            ' TipoSangriaSuprimento value is converted with CBool.
            Dim retorno = ws.GravaSincCaixaFechamentoLancamento(Texto(lancamento("IDGuid")), lancamento("CodSincCaixaFechamentoERP"), lancamento("Data"), Texto(lancamento("Hora")), lancamento("Valor"),
                                                               Texto(lancamento("Observacao")), CBool(lancamento("TipoSangriaSuprimento")), lancamento("TipoLancamento"))
            ' A rejected movement keeps Integrado = 0 and is tried again next time.
            If modiPDV.VerificaErro(retorno) <> "" Then erros.Add(retorno) : Continue For
            ' Marking by local Cod after each success means a failure part-way leaves only the
            ' unsent movements pending.
            modiDB.ExecutaSQLDBLocal("UPDATE TAB_FinanceiroBancosCaixaFechamentoLancamento SET Integrado = 1 WHERE Cod = @Cod", New SqlClient.SqlParameter("@Cod", lancamento("Cod")))
        Next

        ' Blind counts follow the same rule as movements: pending, and only for tills whose
        ' opening has reached the server.
        For Each cego As DataRow In Tabela("SELECT cc.*, cx.CodSincCaixaFechamentoERP FROM TAB_FinanceiroBancosCaixaCego cc INNER JOIN TAB_FinanceiroBancosCaixaFechamento cx ON cx.Cod = cc.CodFinanceiroBancosCaixaFechamento " &
                                           "WHERE cc.Integrado = 0 AND cx.IntegradoAbertura = 1").Rows
            Dim retorno = ws.GravaSincCaixaCego(Texto(cego("IDGuid")), cego("CodSincCaixaFechamentoERP"), cego("CodUsuarios"), cego("CodBancos"), cego("CodEmpresas"), cego("ValorDinheiro"), cego("ValorCheque"),
                                               cego("ValorCartaoCredito"), cego("ValorCartaoDebito"), cego("ValorAPrazo"), cego("ValorPix"))
            If modiPDV.VerificaErro(retorno) <> "" Then erros.Add(retorno) : Continue For
            modiDB.ExecutaSQLDBLocal("UPDATE TAB_FinanceiroBancosCaixaCego SET Integrado = 1 WHERE Cod = @Cod", New SqlClient.SqlParameter("@Cod", cego("Cod")))
        Next

        ' Closing is sent last, after the movements and blind counts of the same call, and only
        ' for tills with Status 2 or 3 whose opening is integrated. A null DataFechamento is
        ' passed as Nothing.
        For Each caixa As DataRow In Tabela("SELECT * FROM TAB_FinanceiroBancosCaixaFechamento WHERE IntegradoFechamento = 0 AND IntegradoAbertura = 1 AND Status IN (2, 3)").Rows
            ' The server code saved when the opening was sent identifies the till to be closed.
            Dim retorno = ws.GravaSincCaixaFechamento_Fechamento(caixa("CodSincCaixaFechamentoERP"), caixa("Status"), If(IsDBNull(caixa("DataFechamento")), Nothing, CType(caixa("DataFechamento"), Date?)), Texto(caixa("HoraFechamento")))
            If modiPDV.VerificaErro(retorno) <> "" Then erros.Add(retorno) : Continue For
            ' Only a closing the server accepted is marked, so a rejected one is sent again.
            modiDB.ExecutaSQLDBLocal("UPDATE TAB_FinanceiroBancosCaixaFechamento SET IntegradoFechamento = 1 WHERE Cod = @Cod", New SqlClient.SqlParameter("@Cod", caixa("Cod")))
        Next

        ' The log gets either the completion message or every collected error, one per line.
        Log(If(erros.Count = 0, "Envio concluído.", String.Join(Environment.NewLine, erros)))
        ' An empty string means every record was sent; otherwise the joined errors follow "Erro:
        ' ".
        Return If(erros.Count = 0, "", "Erro: " & String.Join(Environment.NewLine, erros))
    End Function

#End Region

End Class
