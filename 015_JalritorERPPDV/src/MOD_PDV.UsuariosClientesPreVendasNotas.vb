''' <summary>
''' Members of MOD_PDV the forms call: users and permissions, customers, payment conditions,
''' natures, pre-sales and parcels, and the prints the web service renders. As everywhere in
''' MOD_PDV, Rede = 0 goes through the web service and Rede = 1 reads the local database.
''' </summary>
Partial Public Class MOD_PDV

    ''' <summary>
    ''' Runs a query on the local database with its parameters, or on the web service, which takes
    ''' SQL text only, with the values written in as literals.
    ''' </summary>
    Private Function ConsultaSQL(ByVal sql As String, ParamArray parametros() As SqlClient.SqlParameter) As DataSet
        ' Server mode sends plain SQL text to the web service, so each parameter's value is
        ' written into the text. Local mode passes the parameters through unchanged to modiDB.
        If Configuracao.Rede = Entidades.Enumerados.TipoRede.Servidor Then
            ' Longer names are replaced first, so a shorter name cannot eat the start of a longer
            ' one. With @Cod and @CodPreVenda, @CodPreVenda becomes its value before @Cod is
            ' replaced; in the other order it would turn into "5PreVenda".
            For Each parametro In parametros.OrderByDescending(Function(p) p.ParameterName.Length)
                ' Strings are quoted with their single quotes doubled, so O'Neil is written as
                ' 'O''Neil'. Other values go through the invariant culture, so a decimal 1.5 is
                ' written as 1.5 and not 1,5 under a comma-decimal culture.
                Dim valor As String = If(TypeOf parametro.Value Is String, "'" & Replace(parametro.Value, "'", "''") & "'", Convert.ToString(parametro.Value, Globalization.CultureInfo.InvariantCulture))
                sql = sql.Replace(parametro.ParameterName, valor)
            Next
            Return WS.ConsultaSQLDataset(sql)
        End If
        ' The local database gets the untouched SQL with its parameters.
        Return modiDB.ConsultaSQLDataSet(sql, parametros)
    End Function

    ''' <summary>
    ''' Gives the first table of the result, or Nothing when there is no DataSet or it has no
    ''' tables. Every caller in this class checks for Nothing or hands it on.
    ''' </summary>
    Private Shared Function Tabela(ByVal ds As DataSet) As DataTable
        ' Server answers can come back as Nothing or with no tables. Both read as "no data"
        ' instead of raising on Tables(0).
        If ds Is Nothing OrElse ds.Tables.Count = 0 Then Return Nothing
        Return ds.Tables(0)
    End Function

    ''' <summary>
    ''' One object per row, each property taken from the column of the same name.
    ''' </summary>
    Private Shared Function ListaDe(Of T As New)(ByVal dt As DataTable) As List(Of T)
        ' A Nothing table yields an empty list rather than Nothing, so callers can loop without
        ' checking.
        Dim lista As New List(Of T)
        If dt Is Nothing Then Return lista
        For Each linha As DataRow In dt.Rows
            Dim obj As New T
            ' Only writable properties whose name matches a column are filled. Other properties
            ' keep whatever New T gave them.
            For Each prop In GetType(T).GetProperties().Where(Function(p) p.CanWrite AndAlso dt.Columns.Contains(p.Name))
                ' A NULL column leaves the property at its default instead of failing the
                ' conversion.
                If IsDBNull(linha(prop.Name)) Then Continue For
                ' For a nullable property such as Integer?, the target of the conversion is the
                ' inner type.
                Dim tipo = If(Nullable.GetUnderlyingType(prop.PropertyType), prop.PropertyType)
                ' Enums are built with Enum.ToObject because Convert.ChangeType does not convert
                ' to enum types. Everything else converts with the invariant culture.
                prop.SetValue(obj, If(tipo.IsEnum, [Enum].ToObject(tipo, linha(prop.Name)), Convert.ChangeType(linha(prop.Name), tipo, Globalization.CultureInfo.InvariantCulture)))
            Next
            lista.Add(obj)
        Next
        Return lista
    End Function

#Region "Usuários"

    ''' <summary>
    ''' Login of the terminal: the user must exist, be active and have this password. The user
    ''' becomes the logged one and is remembered for the next login.
    ''' </summary>
    Public Function VerificaUsuario(ByVal Login As String, ByVal Senha As String) As String
        Dim dt As DataTable
        Try
            ' Goes through ConsultaSQL, so it works in both modes. A NULL password reads as empty,
            ' and a NULL Ativo counts as active.
            dt = Tabela(ConsultaSQL("SELECT Cod, isnull(Senha, '') AS Senha, isnull(Ativo, 1) AS Ativo FROM TAB_Usuarios WHERE Login = @Login", New SqlClient.SqlParameter("@Login", Login)))
        Catch ex As Exception
            ' A failed query returns the error text instead of raising it. Like every error in
            ' this class, the text starts with "Erro:".
            Return "Erro: Não foi possível verificar o usuário. " & ex.Message
        End Try
        ' The password is compared here, not in SQL. An unknown login and a wrong password give
        ' the same message.
        If dt Is Nothing OrElse dt.Rows.Count = 0 OrElse CStr(dt.Rows(0)("Senha")) <> Senha Then Return "Erro: Usuário ou Senha Inválidos! Verifique."
        ' Activity is checked only once the password has matched.
        If Not CBool(dt.Rows(0)("Ativo")) Then Return "Erro: Usuário Inativo! Verifique."

        ' The logged user is saved to the configuration before the web service's authentication is
        ' set. From then on, every web-service call carries this user's code.
        Configuracao.CodUsuarioLogado = CInt(dt.Rows(0)("Cod"))
        Configuracao.UltimoUsuarioLogin = Login
        SalvaConfiguracao(Configuracao)
        WS.AuthenticationValue.CodUsuario = Configuracao.CodUsuarioLogado
        ' An empty string means success.
        Return ""
    End Function

    ''' <summary>
    ''' The logged user's permission Campo, from the user's own row or one of the user's groups;
    ''' TipoCampo "N" (number) and "B" (yes/no) give "0" when none is set.
    ''' </summary>
    Public Function VerificaPermissao(ByVal Campo As String, ByVal TipoCampo As String) As String
        ' Server mode asks the web service, passing the logged user.
        If Configuracao.Rede = Entidades.Enumerados.TipoRede.Servidor Then Return WS.VerificaPermissoesUsuario(Campo, TipoCampo, Configuracao.CodUsuarioLogado)

        ' Campo is written into the SQL as a column name, so it must be a column of
        ' TAB_UsuariosPermissoes. MAX over the user's own row and every group row means the
        ' highest grant wins. For example, user 0 and group 1 gives "1".
        Dim dt = Tabela(modiDB.ConsultaSQLDataSet("SELECT MAX(CAST(" & Campo & " AS INT)) AS Valor FROM TAB_UsuariosPermissoes WHERE CodUsuarios = @CodUsuarios " &
                                                 "OR CodUsuariosGrupos IN (SELECT CodUsuariosGrupos FROM TAB_UsuariosGruposUsuarios WHERE CodUsuarios = @CodUsuarios)",
                                                 New SqlClient.SqlParameter("@CodUsuarios", Configuracao.CodUsuarioLogado)))
        ' With no row, or no value set anywhere, number and yes/no fields give "0" and other types
        ' give "".
        If dt Is Nothing OrElse dt.Rows.Count = 0 OrElse IsDBNull(dt.Rows(0)("Valor")) Then Return If(TipoCampo = "N" Or TipoCampo = "B", "0", "")
        Return CStr(dt.Rows(0)("Valor"))
    End Function

    ''' <summary>
    ''' Code of the user whose release password this is, 0 when none.
    ''' </summary>
    Public Function VerificaSenhaLiberacao(ByVal Login As String, ByVal Senha As String) As Integer
        ' Server mode asks the web service. Locally, the user must exist with this login and this
        ' release password.
        If Configuracao.Rede = Entidades.Enumerados.TipoRede.Servidor Then Return WS.VerificaSenhaLiberacao(Login, Senha)

        ' The isnull test keeps a user with an empty release password from ever matching.
        Dim dt = Tabela(modiDB.ConsultaSQLDataSet("SELECT Cod FROM TAB_Usuarios WHERE Login = @Login AND SenhaLiberacao = @Senha AND isnull(SenhaLiberacao, '') <> ''",
                                                 New SqlClient.SqlParameter("@Login", Login), New SqlClient.SqlParameter("@Senha", Senha)))
        ' No match gives 0, which no user code takes from this query.
        If dt Is Nothing OrElse dt.Rows.Count = 0 Then Return 0
        Return CInt(dt.Rows(0)("Cod"))
    End Function

#End Region

#Region "Clientes, Condições e Naturezas"

    Public Function PegaDadosCliente(ByVal CodClientes As Integer) As DataTable
        ' The whole customer row. Locally, an unknown code gives an empty table, not Nothing.
        If Configuracao.Rede = Entidades.Enumerados.TipoRede.Servidor Then Return Tabela(WS.DadosCliente(CodClientes))
        Return Tabela(modiDB.ConsultaSQLDataSet("SELECT * FROM TAB_Clientes WHERE Cod = @Cod", New SqlClient.SqlParameter("@Cod", CodClientes)))
    End Function

    ''' <summary>
    ''' Active customers by code, or else whose name, CPF or CNPJ holds Qualquer.
    ''' </summary>
    Public Function RetornaClientes(ByVal CodClientes As Integer, ByVal Descricao As String, ByVal Qualquer As String) As DataTable
        ' Server mode delegates. Locally, only active customers are listed; a NULL Ativo counts as
        ' active.
        If Configuracao.Rede = Entidades.Enumerados.TipoRede.Servidor Then Return Tabela(WS.RetornaClientes(CodClientes, Descricao, Qualquer))

        ' The customer pop-up lays out Endereco, Cidade and UF as well.
        Dim sql = "SELECT cli.Cod, cli.Descricao, isnull(cli.Endereco, '') AS Endereco, isnull(cid.Descricao, '') AS Cidade, isnull(cid.Estado, '') AS UF, " &
                  "isnull(cli.CPF, '') AS CPF, isnull(cli.CNPJ, '') AS CNPJ, isnull(cli.Telefone, '') AS Telefone " &
                  "FROM TAB_Clientes cli LEFT JOIN TAB_Cidades cid ON cid.Cod = cli.CodCidades WHERE isnull(cli.Ativo, 1) = 1"
        ' A positive code searches by code alone and ignores the text filters.
        If CodClientes > 0 Then
            sql &= " AND cli.Cod = @Cod"
        Else
            ' One pattern is matched against name, CPF and CNPJ.
            sql &= " AND (cli.Descricao LIKE @Qualquer OR cli.CPF LIKE @Qualquer OR cli.CNPJ LIKE @Qualquer)"
        End If
        ' The pattern joins Descricao and Qualquer between wildcards. Descricao "" and Qualquer
        ' "Silva" give "%Silva%", and both empty give "%%", which matches every customer with a
        ' non-null name. @Cod is always sent, even when the SQL does not use it.
        Return Tabela(modiDB.ConsultaSQLDataSet(sql & " ORDER BY cli.Descricao", New SqlClient.SqlParameter("@Cod", CodClientes), New SqlClient.SqlParameter("@Qualquer", "%" & Descricao & Qualquer & "%")))
    End Function

    Public Function RetornaCondicoes(ByVal Cod As Integer) As DataSet
        If Configuracao.Rede = Entidades.Enumerados.TipoRede.Servidor Then Return WS.RetornaCondicoes(Cod)
        ' Locally, Carencia is always 0.
        Return modiDB.ConsultaSQLDataSet("SELECT Cod, Descricao, Parcelas, TaxaJuros, IntervaloDias, 0 AS Carencia FROM TAB_Condicoes WHERE Cod = @Cod", New SqlClient.SqlParameter("@Cod", Cod))
    End Function

    ''' <summary>
    ''' The operation nature with the payment forms it allows. The local table has no credit or
    ''' gift voucher columns: there they read as not allowed.
    ''' </summary>
    Public Function RetornaDadosNatureza(ByVal Cod As Integer) As DataTable
        Dim dt As DataTable
        If Configuracao.Rede = Entidades.Enumerados.TipoRede.Servidor Then
            ' The web service also receives the company and the logged user.
            dt = Tabela(WS.RetornaNaturezas(Cod, Configuracao.CodEmpresas, Configuracao.CodUsuarioLogado))
        Else
            dt = Tabela(modiDB.ConsultaSQLDataSet("SELECT * FROM TAB_NaturezaOperacao WHERE Cod = @Cod", New SqlClient.SqlParameter("@Cod", Cod)))
        End If
        ' Nothing means no answer at all. An empty table still passes through and gets the extra
        ' columns.
        If dt Is Nothing Then Return Nothing
        For Each coluna In {"FormaPagamentoCredito", "GerarValePresente", "Especie"}
            ' Missing columns are added: Especie as a String defaulting to "", the others as
            ' Integer defaulting to 0.
            If Not dt.Columns.Contains(coluna) Then dt.Columns.Add(coluna, If(coluna = "Especie", GetType(String), GetType(Integer))).DefaultValue = If(coluna = "Especie", CObj(""), CObj(0))
        Next
        ' DefaultValue only applies to rows created later, so existing rows are filled here. In
        ' added columns they get the default; in columns already present, a NULL gets that
        ' column's own DefaultValue.
        For Each linha As DataRow In dt.Rows
            For Each coluna In {"FormaPagamentoCredito", "GerarValePresente", "Especie"}
                If IsDBNull(linha(coluna)) Then linha(coluna) = dt.Columns(coluna).DefaultValue
            Next
        Next
        Return dt
    End Function

    Public Function ObrigarInformarValePresente(ByVal CodNaturezaOperacao As Integer) As Boolean
        ' Locally there is no such setting, so the answer is always False.
        If Configuracao.Rede <> Entidades.Enumerados.TipoRede.Servidor Then Return False
        ' True only when the field, passed through RetornaZero, equals 1.
        Return RetornaZero(WS.PegaCampo("TAB_NaturezaOperacao", "ObrigarInformarValePresente", CodNaturezaOperacao, "")) = 1
    End Function

    Public Function UtilizarControleCondicaoPagamentoVendas() As Boolean
        ' Locally always False. In server mode the setting is read from row 1 of
        ' TAB_ConfiguradorGeral.
        If Configuracao.Rede <> Entidades.Enumerados.TipoRede.Servidor Then Return False
        Return RetornaZero(WS.PegaCampo("TAB_ConfiguradorGeral", "UtilizarControleCondicaoPagamentoVendas", 1, "")) = 1
    End Function

    ''' <summary>
    ''' Credit left to the customer after ValorVenda (negative when the sale goes over it).
    ''' </summary>
    Public Function RetornaLimiteCredito(ByVal CodClientes As Integer, ByVal ValorVenda As Decimal) As Decimal
        ' Server mode delegates the whole calculation.
        If Configuracao.Rede = Entidades.Enumerados.TipoRede.Servidor Then Return WS.RetornaLimiteCredito(CodClientes, ValorVenda)

        Dim dt = Tabela(modiDB.ConsultaSQLDataSet("SELECT isnull(LimiteCredito, 0) AS LimiteCredito FROM TAB_Clientes WHERE Cod = @Cod", New SqlClient.SqlParameter("@Cod", CodClientes)))
        ' An unknown customer counts as a limit of 0, so the result is minus the sale.
        If dt Is Nothing OrElse dt.Rows.Count = 0 Then Return -ValorVenda
        ' A limit of 500 with a sale of 620 gives -120, and a negative result means the sale goes
        ' over the limit.
        Return CDec(dt.Rows(0)("LimiteCredito")) - ValorVenda
    End Function

    ''' <summary>
    ''' Overdue debt of the customer. The local database holds no receivables, so it is 0 there.
    ''' </summary>
    Public Function RetornaSaldoDevedor(ByVal CodClientes As Integer, ByVal ToleranciaAtrasoTitulos As Integer, ByVal TipoDiasToleranciaAtrasoTitulos As Integer) As Decimal
        ' Server mode passes the tolerance for overdue titles to the web service.
        If Configuracao.Rede = Entidades.Enumerados.TipoRede.Servidor Then Return WS.RetornaSaldoDevedor(CodClientes, ToleranciaAtrasoTitulos, TipoDiasToleranciaAtrasoTitulos)
        Return 0
    End Function

    Public Function RetornaPromocoesAtivas(ByVal Produto As String) As DataSet
        ' Server mode filters by company as well.
        If Configuracao.Rede = Entidades.Enumerados.TipoRede.Servidor Then Return WS.RetornaPromocoesAtivas(Configuracao.CodEmpresas, Produto)
        ' An empty Produto returns every active rule. Otherwise only rules whose product name
        ' contains the text are returned, so rules tied only to a group have no product name and
        ' drop out.
        Return modiDB.ConsultaSQLDataSet("SELECT reg.*, isnull(gru.Descricao, '') AS GrupoProdutos, isnull(pro.Descricao, '') AS Produto FROM TAB_RegrasPromocoes reg " &
                                         "LEFT JOIN TAB_ProdutosGrupos gru ON gru.Cod = reg.CodProdutosGrupos LEFT JOIN TAB_Produtos pro ON pro.Cod = reg.CodProdutos " &
                                         "WHERE isnull(reg.Ativo, 0) = 1 AND (@Produto = '' OR pro.Descricao LIKE @Filtro)", New SqlClient.SqlParameter("@Produto", Produto), New SqlClient.SqlParameter("@Filtro", "%" & Produto & "%"))
    End Function

    Public Function RetornaNaoImprimirEspacoDataPagamentoIdentificacaoCarne() As Boolean
        ' Reads row 1 of TAB_ConfiguradorGeral through the class's own PegaCampo. True only when
        ' the value equals 1.
        Return RetornaZero(PegaCampo("TAB_ConfiguradorGeral", "NaoImprimirEspacoDataPagamentoIdentificacaoCarne", 1)) = 1
    End Function

    Public Function RetornaLayoutPreVenda() As Integer
        ' Always asks the web service; there is no local branch.
        Return WS.RetornaLayoutPreVenda()
    End Function

#End Region

#Region "Pré-Vendas e Parcelas"

    ''' <summary>
    ''' Pre-sales of the company not yet billed nor cancelled, with the columns of the pending list.
    ''' </summary>
    Public Function RetornaPreVendasPendentes() As DataSet
        ' Server mode also passes the service-order status and whether an attendance number is
        ' used.
        If Configuracao.Rede = Entidades.Enumerados.TipoRede.Servidor Then Return WS.RetornaPreVendasPendentes(Configuracao.CodOrdensServicosStatus, Configuracao.CodEmpresas, Configuracao.UsarNumeroAtendimento)

        ' ValorLiquido is the product total minus discount, plus surcharge and freight, for
        ' example 100 - 10 + 5 + 8 = 103. The customer name falls back to the name stored on the
        ' pre-sale. Origem is always 'PV' locally, with CodCondicoesPagamento and
        ' FaturarPeloValorLiquido fixed at 0.
        Dim sql = "SELECT pre.Cod, pre.NumeroControle, pre.NumeroControle AS NumeroControleOrdenacao, pre.CodClientes, isnull(cli.Descricao, pre.DescricaoCliente) AS Cliente, " &
                  " isnull(pre.CNPJCPFCliente, '') AS CPFCNPJ, pre.CodNaturezaOperacao, pre.CodFuncionarios, pre.CodFuncionariosAuxiliar, isnull(aux.Descricao, '') AS VendedorAux, " &
                  " isnull(pre.Observacoes, '') AS Observacao, 'PV' AS Origem, 0 AS FaturarPeloValorLiquido, 0 AS CodCondicoesPagamento, " &
                  " isnull(pre.ValorTotalProdutos, 0) AS TotalVenda, isnull(pre.ValorTotalProdutos, 0) - isnull(pre.DescontoValor, 0) + isnull(pre.AcrescimoValor, 0) + isnull(pre.ValorFrete, 0) AS ValorLiquido, " &
                  " isnull(pre.DescontoValor, 0) AS DescontoValor, isnull(pre.DescontoPercentual, 0) AS DescontoPercentual, isnull(pre.AcrescimoValor, 0) AS AcrescimoValor, " &
                  " isnull(pre.ValorFrete, 0) AS ValorFrete, isnull(pre.ValorDescontoPromocoes, 0) AS ValorDescontoPromocoes " &
                  " FROM TAB_PreVenda pre LEFT JOIN TAB_Clientes cli ON cli.Cod = pre.CodClientes LEFT JOIN TAB_Funcionarios aux ON aux.Cod = pre.CodFuncionariosAuxiliar " &
                  " WHERE isnull(pre.Emitido, 0) = 0 AND isnull(pre.Status, 0) = 0 AND pre.CodEmpresas = @CodEmpresas " &
                  " AND (isnull(pre.VendaReservada, 0) = 0 OR pre.CodTerminalVendaReservada = @CodTerminal) ORDER BY pre.Cod"
        ' Only rows neither emitted nor cancelled are listed, so Status 2 from CancelaPreVenda
        ' takes a pre-sale off the list. A reserved pre-sale is shown only to the terminal that
        ' reserved it.
        Return modiDB.ConsultaSQLDataSet(sql, New SqlClient.SqlParameter("@CodEmpresas", Configuracao.CodEmpresas), New SqlClient.SqlParameter("@CodTerminal", Configuracao.CodTerminal))
    End Function

    ''' <summary>
    ''' Writes the pre-sale's items to the sale's item file, where the sale screen reads them.
    ''' </summary>
    Public Sub GravaItensVenda(ByVal CodPreVenda As Integer, ByVal Origem As String)
        Dim dt As DataTable
        If Configuracao.Rede = Entidades.Enumerados.TipoRede.Servidor Then
            ' The web service takes the origin and the company.
            dt = Tabela(WS.RetornaPreVendaItens(CodPreVenda, Origem, Configuracao.CodEmpresas))
        Else
            ' Locally the origin is not used; the items come from TAB_PreVendaItens under
            ' ItemVenda's names.
            dt = Tabela(modiDB.ConsultaSQLDataSet(SqlItensPreVenda, New SqlClient.SqlParameter("@CodPreVenda", CodPreVenda)))
        End If
        ' Columns become ItemVenda properties by name, items are renumbered 1..n, and the list is
        ' written to the ItemVenda file. The numbering is done in both modes.
        Entidades.Serializacao(Of Entidades.ItemVenda).Serialize(Numera(ListaDe(Of Entidades.ItemVenda)(dt)), Entidades.Enumerados.pathArquivo.ItemVenda)
    End Sub

    ''' <summary>
    ''' Items of a pre-sale under the names of ItemVenda.
    ''' </summary>
    Private Const SqlItensPreVenda As String = "SELECT it.*, it.Preco AS ValorUnitario, it.Total AS ValorTotal, it.DescontoValor AS ValorDesconto, " &
                                               " isnull(it.DescricaoProduto, pro.Descricao) AS Descricao, isnull(pro.UnidadeVenda, '') AS Unidade " &
                                               " FROM TAB_PreVendaItens it LEFT JOIN TAB_Produtos pro ON pro.Cod = it.CodProdutos WHERE it.CodPreVenda = @CodPreVenda ORDER BY it.Cod"

    ''' <summary>
    ''' Overwrites Item with each entry's position, in list order. The list is changed in place and
    ''' the same list is returned.
    ''' </summary>
    Private Shared Function Numera(ByVal itens As List(Of Entidades.ItemVenda)) As List(Of Entidades.ItemVenda)
        ' The order comes from the query's ORDER BY it.Cod, so the first item stored becomes Item
        ' 1.
        For i = 0 To itens.Count - 1
            itens(i).Item = i + 1
        Next
        Return itens
    End Function

    Public Function RetornaPreVendaParcelas(ByVal CodPreVenda As Integer, ByVal Origem As String) As List(Of Entidades.ParcelasVenda)
        ' Both modes map rows to ParcelasVenda by column name.
        If Configuracao.Rede = Entidades.Enumerados.TipoRede.Servidor Then Return ListaDe(Of Entidades.ParcelasVenda)(Tabela(WS.RetornaPreVendaTitulos(CodPreVenda, Origem)))
        ' Local parcels are ordered by date and then code. Origem is not used locally.
        Return ListaDe(Of Entidades.ParcelasVenda)(Tabela(modiDB.ConsultaSQLDataSet("SELECT * FROM TAB_PreVendaTitulos WHERE CodPreVenda = @CodPreVenda ORDER BY Data, Cod", New SqlClient.SqlParameter("@CodPreVenda", CodPreVenda))))
    End Function

    ''' <summary>
    ''' Adds a parcel to the sale's parcel file. Returns "" or the error.
    ''' </summary>
    Public Function GravaParcelas(ByVal Data As String, ByVal Valor As Decimal, ByVal CodFormasPagamento As Integer, Optional ByVal CodBandeirasCartao As Integer = 0, Optional ByVal CodBancos As Integer = 0,
                                  Optional ByVal ChequeNumero As String = "", Optional ByVal DataTransacaoTef As String = "", Optional ByVal HoraTransacaoTef As String = "",
                                  Optional ByVal IDTransacaoCartao As String = "", Optional ByVal DescricaoBandeiraCartao As String = "", Optional ByVal RedeAdquirente As String = "",
                                  Optional ByVal CodigoFinalizacaoTransacaoCartao As String = "", Optional ByVal ComprovanteCartaoCliente As String = "", Optional ByVal ComprovanteCartaoEstabelecimento As String = "",
                                  Optional ByVal CreditoCodFinanceiroTitulos As Integer = 0, Optional ByVal TipoCartao As Integer = 0, Optional ByVal ParcelaCartao As Integer = 0,
                                  Optional ByVal TotalParcelasCartao As Integer = 0, Optional ByVal UtilizaTef As Boolean = False, Optional ByVal CodValesPresente As Integer = 0,
                                  Optional ByVal ValorTotalParcelamento As Decimal = 0, Optional ByVal IDTransacaoPix As String = "", Optional ByVal DataTransacaoPOS As String = "",
                                  Optional ByVal HoraTransacaoPOS As String = "", Optional ByVal TipoPosTransacao As Object = Nothing, Optional ByVal TEFConfirmado As Boolean = False,
                                  Optional ByVal NSUCartao As String = "") As String
        ' Checks run before the file is touched, so a rejected parcel leaves the file as it was.
        ' Zero or negative values are refused.
        If Valor <= 0 Then Return "Erro: Valor da Parcela Inválido! Verifique."
        ' IsDate and the later CDate both follow the current culture.
        If Not IsDate(Data) Then Return "Erro: Data da Parcela Inválida! Verifique."
        Try
            Dim parcelas As New List(Of Entidades.ParcelasVenda)
            ' Read, add, write: the existing parcels are loaded, this one appended and the whole
            ' list saved, so each successful call adds exactly one parcel.
            Entidades.Serializacao(Of Entidades.ParcelasVenda).Deserialize(parcelas, Entidades.Enumerados.pathArquivo.ParcelasVenda)
            Dim parcela As New Entidades.ParcelasVenda With {
                .Data = CDate(Data), .Valor = Valor, .CodFormasPagamento = CodFormasPagamento, .CodBandeirasCartao = CodBandeirasCartao, .CodBancos = CodBancos,
                .DescricaoFormaPagamento = If([Enum].IsDefined(GetType(Entidades.Enumerados.FormasPagto), CodFormasPagamento), [Enum].GetName(GetType(Entidades.Enumerados.FormasPagto), CodFormasPagamento), ""),
                .ChequeNumero = ChequeNumero, .DataTransacaoTef = DataTransacaoTef, .HoraTransacaoTef = HoraTransacaoTef, .IDTransacaoCartao = IDTransacaoCartao,
                .DescricaoBandeiraCartao = DescricaoBandeiraCartao, .RedeAdquirente = RedeAdquirente, .CodigoFinalizacaoTransacaoCartao = CodigoFinalizacaoTransacaoCartao,
                .ComprovanteCartaoCliente = ComprovanteCartaoCliente, .ComprovanteCartaoEstabelecimento = ComprovanteCartaoEstabelecimento,
                .CreditoCodFinanceiroTitulos = CreditoCodFinanceiroTitulos, .TipoCartao = TipoCartao, .ParcelaCartao = ParcelaCartao, .TotalParcelasCartao = TotalParcelasCartao,
                .UtilizaTef = UtilizaTef, .CodValesPresente = CodValesPresente, .ValorTotalParcelamento = ValorTotalParcelamento, .IDTransacaoPix = IDTransacaoPix,
                .DataTransacaoPOS = DataTransacaoPOS, .HoraTransacaoPOS = HoraTransacaoPOS, .TEFConfirmado = TEFConfirmado, .NSUCartao = NSUCartao}
            ' TipoPosTransacao is only set when one is passed, and passing one also marks the
            ' parcel as POS.
            If TipoPosTransacao IsNot Nothing Then
                parcela.TipoPosTransacao = TipoPosTransacao
                parcela.UtilizaPos = True
            End If
            parcelas.Add(parcela)
            Entidades.Serializacao(Of Entidades.ParcelasVenda).Serialize(parcelas, Entidades.Enumerados.pathArquivo.ParcelasVenda)
            Return ""
        Catch ex As Exception
            ' An error in reading, building or saving is returned as text. A failure before
            ' Serialize leaves the file unchanged.
            Return "Erro: " & ex.Message
        End Try
    End Function

    ''' <summary>
    ''' Cancels a pre-sale that was not billed. Returns "" or the error.
    ''' </summary>
    Public Function CancelaPreVenda(ByVal CodPreVenda As Integer, ByVal Motivo As String) As String
        Try
            ' Goes through ConsultaSQL, so it works in both modes. Only rows not emitted are
            ' updated; an emitted or unknown code changes nothing and still returns "".
            ConsultaSQL("UPDATE TAB_PreVenda SET Status = 2, MotivoCancelamento = @Motivo WHERE Cod = @Cod AND isnull(Emitido, 0) = 0",
                        New SqlClient.SqlParameter("@Motivo", Motivo), New SqlClient.SqlParameter("@Cod", CodPreVenda))
            Return ""
        Catch ex As Exception
            Return "Erro: " & ex.Message
        End Try
    End Function

#End Region

#Region "Notas e Impressões"

    Public Function RetornaDadosNF(ByVal CodNotas As Integer) As DataSet
        If Configuracao.Rede = Entidades.Enumerados.TipoRede.Servidor Then Return WS.RetornaDadosNF(CodNotas)
        ' Locally, CodNotas is read as the code of a TAB_PreVenda row.
        Return modiDB.ConsultaSQLDataSet(SqlDadosPreVenda, New SqlClient.SqlParameter("@Cod", CodNotas))
    End Function

    ''' <summary>
    ''' A sale of the local database under the names of the web service's note: its number, its
    ''' customer, salesperson and operation nature by name, discount, surcharge, freight and note.
    ''' </summary>
    Private Const SqlDadosPreVenda As String = "SELECT pre.Cod, isnull(pre.NumeroCupom, '') AS NumeroNota, isnull(pre.DescontoValor, 0) AS ValorDesconto, " &
                                               " isnull(pre.AcrescimoValor, 0) AS ValorAcrescimo, isnull(pre.Observacoes, '') AS Mensagem, isnull(pre.ValorFrete, 0) AS ValorFrete, " &
                                               " isnull(nat.Descricao, '') AS Natureza, isnull(fun.Descricao, '') AS Funcionario, isnull(cli.Endereco, '') AS EnderecoCliente, " &
                                               " isnull(nullif(pre.CNPJCPFCliente, ''), isnull(nullif(cli.CPF, ''), isnull(cli.CNPJ, ''))) AS CNPJCPFCliente, isnull(nullif(pre.DescricaoCliente, ''), isnull(cli.Descricao, '')) AS DescricaoCliente, " &
                                               " convert(varchar(10), pre.CodClientes) + ' - ' + isnull(nullif(pre.DescricaoCliente, ''), isnull(cli.Descricao, '')) AS ClienteDescricaoCodigo " &
                                               " FROM TAB_PreVenda pre LEFT JOIN TAB_Clientes cli ON cli.Cod = pre.CodClientes LEFT JOIN TAB_Funcionarios fun ON fun.Cod = pre.CodFuncionarios " &
                                               " LEFT JOIN TAB_NaturezaOperacao nat ON nat.Cod = pre.CodNaturezaOperacao WHERE pre.Cod = @Cod"

    ''' <summary>
    ''' Server items keep the numbering they came with; local items are renumbered 1..n.
    ''' </summary>
    Public Function RetornaDadosNFItens(ByVal CodNotas As Integer) As List(Of Entidades.ItemVenda)
        If Configuracao.Rede = Entidades.Enumerados.TipoRede.Servidor Then Return ListaDe(Of Entidades.ItemVenda)(Tabela(WS.RetornaDadosNFItens(CodNotas)))
        Return Numera(ListaDe(Of Entidades.ItemVenda)(Tabela(modiDB.ConsultaSQLDataSet(SqlItensPreVenda, New SqlClient.SqlParameter("@CodPreVenda", CodNotas)))))
    End Function

    Public Function RetornaDadosNFPagamentos(ByVal CodNotas As Integer) As List(Of Entidades.ParcelasVenda)
        If Configuracao.Rede = Entidades.Enumerados.TipoRede.Servidor Then Return ListaDe(Of Entidades.ParcelasVenda)(Tabela(WS.RetornaDadosNFPagamentos(CodNotas)))
        ' Locally the payments are the pre-sale's parcels, read under origin "PV".
        Return RetornaPreVendaParcelas(CodNotas, "PV")
    End Function

    ''' <summary>
    ''' Shows a document the web service rendered as PDF.
    ''' </summary>
    Private Function MostraPDF(ByVal pdf As Byte()) As String
        ' A missing or empty document returns an error and never opens the viewer.
        If pdf Is Nothing OrElse pdf.Length = 0 Then Return "Erro: Documento não gerado."
        Dim impressao As New Jalritor.Util.Forms.Impressao.ReportViewer()
        ' "" is returned once the viewer has been given the document.
        impressao.Gerar(pdf)
        Return ""
    End Function

    Public Function ImprimirNFe(ByVal CodNotas As Integer, ByVal AbrePDF As Boolean, ByVal SomenteEnviar As Boolean) As String
        Try
            ' The web service renders or sends the note; SomenteEnviar is passed through
            ' unchanged.
            Dim pdf = WS.ImprimirNFe(CodNotas, AbrePDF, SomenteEnviar)
            ' With AbrePDF False nothing is shown and "" is returned, whatever came back.
            Return If(AbrePDF, MostraPDF(pdf), "")
        Catch ex As Exception
            ' Only this print method turns exceptions into "Erro:" text; the other prints let them
            ' propagate.
            Return "Erro: " & ex.Message
        End Try
    End Function

    Public Function ImprimirValePresente(ByVal CodNotas As Integer) As String
        ' Always the web service, in PDF mode, as with the two prints below.
        Return MostraPDF(WS.ImprimirComprovanteValePresente(CodNotas, WS_AlvoLin.ModoImpressao.PDF))
    End Function

    Public Function ImprimirReciboRetirada(ByVal CodNotas As Integer) As String
        Return MostraPDF(WS.ImprimirReciboRetirada(CodNotas, WS_AlvoLin.ModoImpressao.PDF))
    End Function

    Public Function ImprimirListagemConferencia(ByVal CodNotas As Integer) As String
        Return MostraPDF(WS.ImprimirListagemConferencia(CodNotas, WS_AlvoLin.ModoImpressao.PDF))
    End Function

    Public Function ImprimirTicketTroca(ByVal CodNotas As Integer) As String
        ' Server mode shows the web service's PDF. Locally, the ticket is printed by TicketTroca
        ' and the result is always "".
        If Configuracao.Rede = Entidades.Enumerados.TipoRede.Servidor Then Return MostraPDF(WS.ImprimirTicketTroca(CodNotas, WS_AlvoLin.ModoImpressao.PDF))
        Dim ticket As New Impressao.TicketTroca.TicketTroca
        ticket.Imprimir(CodNotas)
        Return ""
    End Function

#End Region

End Class
