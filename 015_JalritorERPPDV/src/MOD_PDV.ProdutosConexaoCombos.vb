' Product lookups, connection checks, configuration setup, pre-sale and cancelled-note status
' flags, "Erro:" message checks and combo loading for the point-of-sale module. Most methods
' branch on Configuracao.Rede: in Servidor mode the work is handed to WS and its result is used as
' is, and otherwise SQL is built as text and run through modiDB. RetornaProdutos uses
' ConsultaProdutoCodigoBarras to turn a barcode into product codes, and the combo loaders reuse
' the SQL from RetornaQueryCodBancosUsuarioGrupo and PegaSqlCondicaoPagamento. The Mensagem field
' is shared: the setup and status methods write to it. SetaStatusEmitido and SetaStatusIntegrado
' decide which pre-sale items count against the stock that RetornaProdutos reports.
Imports Jalritor.ERP.PDV.Entidades
Imports Jalritor.ERP.PDV.NFeModelo
Imports Jalritor.NFe.Entidades
Imports Jalritor.PAF.Entidades
Imports Evvavex.Util
Imports Jalritor.Integracoes
Imports Evvavex.Util.Security.Cryptography.Algorithms.HELPER
Imports AtualizacaoDataBase

Partial Public Class MOD_PDV

#Region "Filtro Prudutos"

    ''' <summary>
    ''' Returns one row per matching product, with its stock, three prices, control flags and three
    ''' empty selection columns. The filters for code, description, reference, barcode and stock are
    ''' all joined with AND. Any error gives Nothing, while a search with no matches gives an empty
    ''' table.
    ''' </summary>
    Public Function RetornaProdutos(ByVal CodEmpresas As Integer,
                                    ByVal CodProdutos As Integer,
                                    ByVal Descricao As String,
                                    ByVal CodigoBarras As String,
                                    ByVal Referencia As String,
                                    ByVal Estoque As Boolean,
                                    Optional LerProdutoCodigoGeradoBalanca As Boolean = False,
                                    Optional codClientes As Integer = 0
                                    ) As DataTable
        ' ds is only ever replaced. So the checks at the end handle a Nothing from the catch block
        ' and a DataSet with no tables the same way.
        Dim ds As New DataSet

        If Configuracao.Rede = Entidades.Enumerados.TipoRede.Servidor Then 'WEB
            ' In Servidor mode all filters go to WS, together with the three configured price
            ' tables and MostrarEstoqueDisponivel, and the local query below is skipped. Only the
            ' first-table handling at the end is shared.
            ds = WS.RetornaProdutos(CodEmpresas, Configuracao.CodTabelaPreco, CodProdutos, Descricao, CodigoBarras, Referencia, Estoque, Configuracao.CodTabelaPreco2, Configuracao.CodTabelaPreco3, Configuracao.MostrarEstoqueDisponivel, LerProdutoCodigoGeradoBalanca, codClientes)

        Else
            Try
                Dim SQL As String

                SQL = "Select prod.cod, prod.descricao, prod.UnidadeVenda as UN,  "
                ' Stock is the company's summed EstoqueAtual minus the item quantities on
                ' pre-sales that are emitted but not yet integrated. For example, 10 in stock with
                ' an emitted, unintegrated pre-sale of 3 gives 7. The isnull calls make a missing
                ' stock row or a missing pre-sale count as 0.
                SQL += " isnull((select sum(est.EstoqueAtual) From TAB_ProdutosEstoque est where est.codProdutos = prod.cod And est.CodEmpresas = " & CodEmpresas & "),0) - isnull((Select sum(it.quantidade) from tab_prevenda p INNER JOIN TAB_PreVendaItens it On p.cod = it.codPreVenda where p.Integrado = 0 And p.emitido = 1 And it.codProdutos = prod.cod And p.codEmpresas = " & CodEmpresas & "),0) As EstoqueAtual, "

                ' The local query always reports 0 here, because it has no available-stock figure
                ' of its own.
                SQL += " 0 As EstoqueDisponivel, "

                ' Each price column takes the top 1 price from its configured price table. A
                ' product with no row in that table gets NULL.
                SQL += " (Select top 1 pr.Preco From TAB_ProdutosPrecos pr where pr.codProdutos = prod.cod And pr.CodProdutosPrecosTipos = " & Configuracao.CodTabelaPreco & ") As Preco, "
                SQL += " (Select top 1 pr.Preco From TAB_ProdutosPrecos pr where pr.codProdutos = prod.cod And pr.CodProdutosPrecosTipos = " & Configuracao.CodTabelaPreco2 & ") As Preco2, "
                SQL += " (Select top 1 pr.Preco From TAB_ProdutosPrecos pr where pr.codProdutos = prod.cod And pr.CodProdutosPrecosTipos = " & Configuracao.CodTabelaPreco3 & ") As Preco3, "

                SQL += " prod.Marca,"
                SQL += " isnull(prod.CodProdutosMarcas,0) as CodProdutosMarcas,"
                SQL += " prod.Referencia, prod.PermiteVendaFracionada, "
                SQL += " isnull(prod.ControlarLote, 0)  As ControlarLote, "
                SQL += " isnull(prod.ControlarGrade, 0) As ControlarGrade, 0 As ControlaLMC, "
                SQL += " isnull(prod.CodProdutosGrupos, 0) As CodProdutosGrupos, "
                SQL += " isnull(prod.UsarPesoBalanca, 0) As UsarPesoBalanca, "
                SQL += " 0 As KitProdutos, "
                SQL += " isnull(prod.ObservacoesNF, '') As ObservacoesNF, "
                SQL += " isnull(prod.DescricaoReduzida, '') As DescricaoReduzida, "

                ' These placeholder columns give callers somewhere to store a chosen lot, quantity
                ' and price. LoteSelecionar can be filled below from a barcode match.
                SQL += " '' as LoteSelecionar, "
                SQL += " 0.0 as QuantidadeSelecionar, "
                SQL += " 0.0 as PrecoSelecionar "

                SQL += " From TAB_Produtos prod "
                ' Inactive products are excluded from every search.
                SQL += " where prod.Ativo <> 0 "

                ' When the scale flag is set, CodProdutos is matched against CodigoProdutoBalanca,
                ' even when it is 0. Without the flag, a CodProdutos of 0 adds no code filter.
                If LerProdutoCodigoGeradoBalanca Then
                    SQL += " And prod.CodigoProdutoBalanca = " & CodProdutos
                ElseIf CodProdutos <> 0 And Not LerProdutoCodigoGeradoBalanca Then
                    SQL += " And prod.Cod = " & CodProdutos
                End If

                If Descricao <> "" Then
                    ' Doubling single quotes keeps a typed apostrophe inside the SQL string
                    ' literal.
                    Descricao = Descricao.Replace("'", "''")
                    Dim Filtro As String = " ("

                    ' The text is split on spaces. A row matches when every word appears in
                    ' Descricao, in any order, or every word appears in DescricaoReduzida, or the
                    ' whole text appears in Referencia. For example, "arroz 5kg" matches "ARROZ
                    ' TIPO 1 5KG" through Descricao. Two spaces in a row give an empty word, which
                    ' becomes like '%%'.
                    Dim arrDescricao = Split(Descricao, " ")

                    For i As Integer = 0 To arrDescricao.Length - 1
                        If i > 0 Then
                            Filtro += " AND "
                        End If

                        Filtro += " prod.Descricao like '%" & arrDescricao(i) & "%' "
                    Next

                    Filtro += " ) OR ("

                    For i As Integer = 0 To arrDescricao.Length - 1
                        If i > 0 Then
                            Filtro += " AND "
                        End If

                        Filtro += " prod.DescricaoReduzida like '%" & arrDescricao(i) & "%' "
                    Next

                    Filtro += " ) "

                    Filtro += " OR prod.Referencia like '%" + Descricao + "%' "

                    SQL += " and ( " & Filtro & ") "

                End If

                ' The reference field's search, which the web service takes as Referencia.
                Dim Parametros As New List(Of SqlClient.SqlParameter)
                ' This is an exact, parameterised match. The Referencia test inside the
                ' description filter above is only a partial match.
                If Referencia <> "" Then
                    SQL += " And prod.Referencia = @Referencia "
                    Parametros.Add(New SqlClient.SqlParameter("@Referencia", Referencia))
                End If

                ' The lookup result is kept after the query runs, so that a single barcode hit can
                ' give its lot to the result row.
                Dim listBarra As List(Of ProdutoCodigoBarras) = Nothing
                ' Barcodes are ignored when a scale code is being read. If the lookup finds
                ' nothing, no barcode condition is added, and the search is not narrowed by the
                ' barcode at all.
                If CodigoBarras <> "" And Not LerProdutoCodigoGeradoBalanca Then
                    listBarra = ConsultaProdutoCodigoBarras(CodigoBarras)
                    If listBarra IsNot Nothing AndAlso listBarra.Count > 0 Then
                        ' For example, lookup rows for products 12 and 40 add " And prod.Cod in
                        ' (12,40)".
                        SQL += String.Format(" And prod.Cod in ({0})", String.Join(",", listBarra.Select(Function(x) x.Cod).ToList()))
                    End If

                End If

                ' The Estoque filter keeps only products whose summed stock for the company is
                ' above 0. Unlike the EstoqueAtual column, it does not subtract pre-sales. A
                ' product with no stock rows sums to NULL and is left out.
                If Estoque Then
                    SQL += " AND (select sum(est.EstoqueAtual) From TAB_ProdutosEstoque est where est.codProdutos = prod.cod and est.CodEmpresas = " & CodEmpresas & ") > 0 "
                End If

                'quando houver o código do produto, mostra os produtos de acordo com a similaridade na prioridade de cima para baixo.
                If CodProdutos > 0 Then SQL += "Order By PATINDEX('" & CodProdutos & "%', convert(varchar, prod.Cod)) Desc, prod.Cod "
                'quando houver a descrição do produto, mostra os produtos de acordo com a similaridade na prioridade de cima para baixo.
                If Descricao <> "" Then SQL += If(CodProdutos > 0, ", ", " Order By ") & "PATINDEX('" & Descricao.Split(" ")(0) & "%', prod.Descricao) Desc, prod.Descricao "

                ' In the ordering appended just above, PATINDEX('12%', code) is 1 when the code
                ' starts with 12 and 0 otherwise. So for the digits 12, codes 12, 120 and 1234
                ' come before 312. The description ordering uses only the first word, with its
                ' quotes already doubled.
                ds = modiDB.ConsultaSQLDataSet(SQL, Parametros.ToArray)
                ' The lot is copied only when there is exactly one result row, exactly one barcode
                ' match, and the two share the same Cod. A Nothing lot is stored as "".
                If ds.Tables(0).Rows.Count = 1 Then
                    'Codigo balanca
                    If listBarra IsNot Nothing AndAlso listBarra.Count = 1 Then
                        If ds.Tables(0).Rows(0).Item("Cod") = listBarra(0).Cod Then
                            ds.Tables(0).Rows(0).Item("LoteSelecionar") = IIf(listBarra(0).Lote Is Nothing, "", listBarra(0).Lote)
                        End If
                    End If
                End If
            Catch ex As Exception
                ' Nothing is returned whether the SQL build, the barcode lookup or the query
                ' failed.
                ds = Nothing
            End Try

        End If

        ' Only the first table is returned. The same checks apply whether ds came from WS or from
        ' the local query.
        If ds IsNot Nothing Then
            If ds.Tables.Count > 0 Then
                Return ds.Tables(0)
            Else
                Return Nothing
            End If
        Else
            Return Nothing
        End If

    End Function
    ''' <summary>
    ''' Blank or non-numeric input returns Nothing. Input shorter than 8 characters is read as a
    ''' product code, and 8 or more characters as a barcode. For example, "123" searches prod.Cod =
    ''' 123, and "7891234567890" searches CodigoBarra. When no row is found the method returns
    ''' Nothing, not an empty list.
    ''' </summary>
    Public Function ConsultaProdutoCodigoBarras(ByVal codigoPesquisa As String) As List(Of ProdutoCodigoBarras)
        If String.IsNullOrWhiteSpace(codigoPesquisa) OrElse Not ConversorHelper.IsNumeric(codigoPesquisa) Then Return Nothing

        Dim codigoPesquisaProduto As Integer = 0
        Dim codigoPesquisaBarra As String = ""

        If codigoPesquisa.Length < 8 Then
            codigoPesquisaProduto = ConversorHelper.Int(codigoPesquisa)
        Else
            codigoPesquisaBarra = codigoPesquisa
        End If

        ' In the product-code branch both extra columns are selected as '', so the loop below can
        ' read the same four columns from either query.
        Dim strSQL As String = " Select prod.Cod, "
        strSQL += " prod.Descricao, "
        If Not String.IsNullOrEmpty(codigoPesquisaBarra) Then
            strSQL += " isnull(bar.CodigoBarra,'') as CodigoBarra, "
            strSQL += " isnull(bar.CodProdutosGradeTipo,'') as Lote "
        Else
            strSQL += " '' as CodigoBarra, "
            strSQL += " '' as Lote "
        End If
        strSQL += " From TAB_Produtos prod "
        If Not String.IsNullOrEmpty(codigoPesquisaBarra) Then
            ' The WHERE clause on bar.CodigoBarra drops any product without that barcode, so only
            ' products that carry it come back. Matching rows are returned one per barcode row.
            ' The code branch does not test prod.Ativo.
            strSQL += " Left Outer Join TAB_ProdutosCodigoBarra bar on prod.Cod = bar.CodProdutos "
            strSQL += String.Format(" Where bar.CodigoBarra = '{0}' ", codigoPesquisaBarra)
        Else
            strSQL += String.Format(" Where prod.Cod = {0} ", codigoPesquisaProduto)
        End If

        ' The result is read through GeraTabela here, while RetornaProdutos uses
        ' ConsultaSQLDataSet.
        Dim dtBarra = modiDB.GeraTabela(strSQL, "tab")
        Dim ret As List(Of ProdutoCodigoBarras) = Nothing

        If dtBarra IsNot Nothing AndAlso dtBarra.Rows.Count > 0 Then
            ret = New List(Of ProdutoCodigoBarras)

            For Each dr As DataRow In dtBarra.Rows
                Dim barra As New ProdutoCodigoBarras
                barra.Cod = dr("Cod")
                barra.Descricao = dr("Descricao")
                barra.CodigoBarra = dr("CodigoBarra")
                barra.Lote = dr("Lote")
                ret.Add(barra)
            Next
        End If

        Return ret

    End Function

    ''' <summary>
    ''' Returns True only in Servidor mode with the PAF online module active, and then only from the
    ''' current company's UtilizaPaf value. Every other case returns False.
    ''' </summary>
    Friend Function VerificarSeEmpresaUsaPaf() As Boolean
        If Configuracao.Rede = Entidades.Enumerados.TipoRede.Servidor _
            AndAlso VerificarModuloAtivo(AtualizacaoDataBase.Enumerados.ModuloMenuEnum.ModuloMenu.Jalritor_PDV_Online_PAF) Then
            Return ConversorHelper.Bool(PegaCampo("TAB_Empresas", "UtilizaPaf", Configuracao.CodEmpresas, "", "Cod"))
        End If

        Return False
    End Function

    ''' <summary>
    ''' Lists the description, barcode and price of products flagged ExportaBalanca whose barcode
    ''' Tipo is 0 or 1. A product with several such barcodes appears once per barcode.
    ''' </summary>
    Public Function RetornaProdutosGertec(ByVal CodEmpresas As Integer, ByVal CodTabelaPreco As Integer, Optional ByVal codTabelaPreco2 As Integer = Nothing, Optional ByVal codTabelaPreco3 As Integer = Nothing) As DataTable
        Dim ds As New DataSet

        If Configuracao.Rede = Entidades.Enumerados.TipoRede.Servidor Then 'WEB
            ds = WS.RetornaProdutosGertec(CodEmpresas, CodTabelaPreco)
        Else
            Try
                Dim SQL As String
                SQL = " Select pr.Descricao As Descricao, prb.CodigoBarra As CB, ppp.Preco As Preco  from tab_produtos pr "
                SQL += " inner join tab_ProdutosCodigoBarra prb On prb.CodProdutos = pr.cod"
                ' The local query reads prices of type 1, whatever CodTabelaPreco holds, so a
                ' product without a type 1 price is dropped by the inner join.
                SQL += " inner join TAB_ProdutosPrecos ppp On ppp.CodProdutosPrecosTipos  = 1 And ppp.CodProdutos = pr.cod where prb.Tipo In (0, 1) And pr.ExportaBalanca = 1 "

                ds = modiDB.ConsultaSQLDataSet(SQL)
            Catch ex As Exception
                ds = Nothing
            End Try
        End If

        If ds IsNot Nothing Then
            If ds.Tables.Count > 0 Then
                ' The sort is set on DefaultView, so the rows stay in query order. Only code that
                ' reads through the default view, such as data binding, sees them ordered by
                ' Descricao.
                ds.Tables(0).DefaultView.Sort = "Descricao"
                Return ds.Tables(0)
            Else
                Return Nothing
            End If
        Else
            Return Nothing
        End If
    End Function
#End Region

#Region "Verifica Conexão"
    ''' <summary>
    ''' In Cliente mode this returns False without touching the controls. Otherwise it calls
    ''' WS.VerificaConexao, shows the elapsed time in the label and sets the online or offline
    ''' image. A missing control is replaced by a throwaway instance so the writes below need no
    ''' null checks.
    ''' </summary>
    Public Function VerificaConexao(Optional ByVal picConexao As PictureBox = Nothing, Optional ByVal lblResposta As System.Web.UI.WebControls.Label = Nothing) As Boolean
        Dim tempoInicial, tempoFinal As Integer
        Dim ok As Boolean = False


        If Configuracao.Rede = Entidades.Enumerados.TipoRede.Cliente Then
            ok = False
        Else
            If picConexao Is Nothing Then
                picConexao = New PictureBox
            End If
            If lblResposta Is Nothing Then
                lblResposta = New System.Web.UI.WebControls.Label
            End If
            ' The time is taken as milliseconds within the current hour: minutes × 60000 + seconds
            ' × 1000 + milliseconds.
            tempoInicial = Now.Millisecond + (Now.Second * 1000) + (Now.Minute * 60000)
            Try
                ok = WS.VerificaConexao()
            Catch ex As Exception
                ok = False
            End Try
            tempoFinal = Now.Millisecond + (Now.Second * 1000) + (Now.Minute * 60000)

            ' Adding an hour and taking the remainder covers a call that crosses the hour. For
            ' example, a start at 59:59.900 (3599900) and an end at 00:00.100 (100) give (100 −
            ' 3599900 + 3600000) Mod 3600000 = 200 ms.
            lblResposta.Text = "(Resposta: " & ((tempoFinal - tempoInicial + 3600000) Mod 3600000) & "ms)"

            If ok Then
                picConexao.Image = My.Resources.online
            Else
                picConexao.Image = My.Resources.computer
            End If

            Return ok
        End If

        Return ok
    End Function
    ''' <summary>
    ''' Same timing as VerificaConexao, but with no controls. It returns "OFF" in Cliente mode or on
    ''' failure, and otherwise the elapsed milliseconds converted to text. The function name doubles
    ''' as the return variable.
    ''' </summary>
    Public Function VerificaConexaoTHREAD() As String
        Dim tempoInicial, tempoFinal As Integer
        Dim ok As Boolean = False

        If Configuracao.Rede = Entidades.Enumerados.TipoRede.Cliente Then
            VerificaConexaoTHREAD = "OFF"
        Else
            tempoInicial = Now.Millisecond + (Now.Second * 1000) + (Now.Minute * 60000)
            Try
                ok = WS.VerificaConexao()
            Catch ex As Exception
                ok = False
            End Try
            tempoFinal = Now.Millisecond + (Now.Second * 1000) + (Now.Minute * 60000)

            If ok Then
                VerificaConexaoTHREAD = (tempoFinal - tempoInicial + 3600000) Mod 3600000
            Else
                VerificaConexaoTHREAD = "OFF"
            End If

            Return VerificaConexaoTHREAD
        End If

        Return VerificaConexaoTHREAD
    End Function

    ''' <summary>
    ''' Builds a configuration with default colours and company 1, asks for the service address and
    ''' saves the result. An empty or cancelled answer saves nothing.
    ''' </summary>
    Public Sub CriarArquivoConfiguracao()
        Dim objConf As New Configuracoes
        objConf.Cor1 = "White"
        objConf.Cor2 = "DeepSkyBlue"
        objConf.Cor3 = "DeepSkyBlue"
        objConf.Cor4 = "WindowFrame"
        objConf.Cor5 = "OldLace"

        objConf.CodEmpresas = 1


        Dim enderecoWS As String = Me.SolicitaEnderecoWS()
        If Not String.IsNullOrEmpty(enderecoWS) Then
            Dim checkURI As Uri
            If Not Uri.TryCreate(enderecoWS, UriKind.Absolute, checkURI) Then
                ' An address that is not an absolute URI starts the whole method again, so the
                ' prompt repeats until the address is valid or empty.
                Me.CriarArquivoConfiguracao()
                Exit Sub
            End If
            objConf.URLWebService = enderecoWS
            ' The whole address is upper-cased and the service page name is swapped for the client
            ' registration page. For example, ".../WS_AlvoLin.asmx" becomes ".../CD_CLIENTES.ASPX".
            objConf.LinkCadastroCliente = enderecoWS.ToUpper.Replace("WS_ALVOLIN.ASMX", "CD_CLIENTES.ASPX")

            Me.SalvaConfiguracao(objConf)
        End If

    End Sub

    ''' <summary>
    ''' Loops until the connection works or the user accepts working without it. On the first
    ''' failure it asks for a new address, saves it, reloads the configuration and retries. On the
    ''' next failure it asks Yes/No: Yes ends the loop, and No sets Primeira back to True, so the
    ''' following failed attempt asks for the address again. An empty address exits at once.
    ''' </summary>
    Public Sub TestaConexaoServidor()
        Dim ok As Boolean = False
        Dim ok2 As Boolean = False
        Dim Primeira As Boolean = True


        While ok = False
            Try
                ok2 = WS.VerificaConexao()
            Catch ex As Exception
                ok2 = False
            End Try

            If ok2 = False And Primeira = True Then
                ' The address is held in the shared Mensagem field, which the status methods below
                ' also write.
                Mensagem = SolicitaEnderecoWS()
                If String.IsNullOrEmpty(Mensagem) Then
                    Exit Sub
                Else
                    Primeira = False
                End If

                Configuracao.URLWebService = Mensagem
                ' The registration link is derived the same way as in CriarArquivoConfiguracao.
                Configuracao.LinkCadastroCliente = Configuracao.URLWebService.ToUpper.Replace("WS_ALVOLIN.ASMX", "CD_CLIENTES.ASPX")
                Me.SalvaConfiguracao(Configuracao)
                Me.CarregaConfiguracoes()
            ElseIf ok2 = False And Not Primeira Then
                Dim Resposta As DialogResult = MessageBox.Show("Não foi possível efetuar a conexão com o servidor. Deseja prosseguir mesmo assim?", "Confirmação", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
                If Resposta = Windows.Forms.DialogResult.Yes Then
                    ok2 = True
                Else
                    Primeira = True
                End If
            End If

            If ok2 = True Then
                ok = True
            Else
                Continue While
            End If
        End While


    End Sub

    Private Function SolicitaEnderecoWS() As String
        ' The current URL is shown as the default answer. On cancel InputBox returns "", which is
        ' returned unchanged.
        Dim retorno As Object = InputBox("Não foi possível efetuar a conexão com o servidor. Favor verifique o endereço do sistema!", "Endereço Sistema", Me.Configuracao.URLWebService)

        If Not String.IsNullOrEmpty(retorno) Then
            'Correção de erro ao criar arquivo config.xml 
            If Not retorno.Contains("WS_AlvoLin.asmx") Then
                ' A trailing "/" is added only when missing, then the page name. For example,
                ' "srv/sis" becomes "srv/sis/WS_AlvoLin.asmx". The Contains check is
                ' case-sensitive.
                If Not Mid(retorno, retorno.Length).Contains("/") Then
                    retorno &= "/"
                End If

                retorno &= "WS_AlvoLin.asmx"
            End If
        End If

        Return retorno
    End Function

#End Region

    ''' <summary>
    ''' Sends the SQL to WS in Servidor mode and to modiDB otherwise. Retorno is set only after a
    ''' successful call, so any exception returns Nothing.
    ''' </summary>
    Public Function PegaDataSetWS(ByVal SQL As String) As DataSet
        Dim Retorno As DataSet = Nothing
        Dim ds As DataSet

        Try
            If Configuracao.Rede = Entidades.Enumerados.TipoRede.Servidor Then 'WEB
                ds = WS.ConsultaSQLDataset(SQL)

            Else
                ds = modiDB.ConsultaSQLDataSet(SQL)
            End If
            Retorno = ds
        Catch ex As Exception
            ds = Nothing
        End Try

        Return Retorno
    End Function

    ''' <summary>
    ''' Returns the input unchanged when "Erro:" appears anywhere in it (InStr is nonzero), and ""
    ''' otherwise. Callers use a non-empty result to mean failure.
    ''' </summary>
    Public Function VerificaErro(ByVal Retorno As String) As String
        Dim Mensagem As String

        If InStr(Retorno, "Erro:") Then
            Mensagem = Retorno
        Else
            Mensagem = ""
        End If

        Return Mensagem
    End Function

    ''' <summary>
    ''' Each element goes through the string overload, and the first one holding "Erro:" is
    ''' returned. An empty list, or one with no error, gives "".
    ''' </summary>
    Public Function VerificaErro(ByVal Retorno As ArrayList) As String
        Dim Msg As String
        Dim ErroElemento As String
        Dim i As Integer

        Msg = ""
        For i = 0 To Retorno.Count - 1
            ErroElemento = VerificaErro(Retorno(i))
            If InStr(ErroElemento, "Erro:") Then
                Msg = ErroElemento
                Exit For
            End If
        Next

        Return Msg
    End Function

    ''' <summary>
    ''' The DataTable overload always returns "", so a table is never reported as an error.
    ''' </summary>
    Public Function VerificaErro(ByVal Retorno As DataTable) As String
        Dim Mensagem As String


        Mensagem = ""

        Return Mensagem
    End Function

    ''' <summary>
    ''' Only in Cliente mode, marks the pre-sale as integrated in the local database. From then on
    ''' RetornaProdutos stops subtracting its items from stock. The database message is returned
    ''' only when it holds "Erro:". In other modes nothing runs and "" is returned.
    ''' </summary>
    Public Function SetaStatusIntegrado(ByVal CodPreVenda As Integer) As String
        If Configuracao.Rede = Entidades.Enumerados.TipoRede.Cliente Then
            Mensagem = modiDB.ExecutaSQLDBLocal("Update TAB_PreVenda set Integrado = 1 where cod = " & CodPreVenda)
            If VerificaErro(Mensagem) <> "" Then
                Return Mensagem
            End If
        End If
        Return String.Empty
    End Function

    Public Function SetaStatusIntegradoCancelamentoNota(codNotasCanceladas As Integer) As String
        If Configuracao.Rede = Entidades.Enumerados.TipoRede.Cliente Then
            ' Same pattern as SetaStatusIntegrado, applied to a cancelled note. It also runs only
            ' in Cliente mode.
            Mensagem = modiDB.ExecutaSQLDBLocal("UPDATE TAB_NotasCanceladas SET Integrado = 1 WHERE Cod = " & codNotasCanceladas)
            If Not String.IsNullOrWhiteSpace(VerificaErro(Mensagem)) Then
                Return Mensagem
            End If
        End If
        Return String.Empty
    End Function

    Public Function SetaStatusEmitido(ByVal CodPreVenda As Integer) As String
        Dim SQL As String

        If Configuracao.Rede = Entidades.Enumerados.TipoRede.Servidor Then 'WEB
            ' In Servidor mode the WS reply, which also receives the terminal code, is returned
            ' without the "Erro:" check.
            Mensagem = WS.SetaStatusEmitido(CodPreVenda, Configuracao.CodTerminal)
            Return Mensagem
        Else
            ' Setting Emitido = 1 makes this pre-sale's items count against EstoqueAtual in
            ' RetornaProdutos until SetaStatusIntegrado marks it integrated.
            SQL = "Update TAB_PreVenda set Emitido = 1 where cod = " & CodPreVenda
            Mensagem = modiDB.ExecutaSQLDBLocal(SQL)

            If VerificaErro(Mensagem) <> "" Then
                Return Mensagem
            End If
        End If

        Return ""
    End Function

    Public Sub TestarSat()
        ' The configuration is reloaded first, so a UsaSat value changed since the last load is
        ' honoured. When SAT is off nothing is shown.
        Me.CarregaConfiguracoes()

        If Configuracao.UsaSat Then
            Dim objSat As New MOD_SAT
            MessageBox.Show(objSat.TestarSat(), "Atenção!", MessageBoxButtons.OK)
        End If
    End Sub

    ''' <summary>
    ''' Returns subquery text, not data: the distinct bank codes linked to the logged-in user,
    ''' either directly or through one of the user's groups. Both placeholders get the same user
    ''' code. CarregaComboBancos places it inside an IN clause.
    ''' </summary>
    Public Function RetornaQueryCodBancosUsuarioGrupo() As String
        Dim str As String
        str = String.Format("select distinct usu.CodBancos from TAB_UsuariosBancos usu 
                left outer Join TAB_UsuariosGruposUsuarios ug on ug.CodUsuariosGrupos = usu.CodUsuariosGrupos  
                where(usu.CodUsuarios = {0} Or isnull(ug.CodUsuarios, 0) = {1}) ", Configuracao.CodUsuarioLogado, Configuracao.CodUsuarioLogado)

        Return str
    End Function

    Public Function GerarAssociarAssinaturaAC() As String
        Dim objMod As New MOD_SAT
        Dim Msg As String
        ' The association runs only when generating the signature returned no "Erro:". Whichever
        ' message came last is returned.
        Msg = objMod.GerarAssinaturaAC(0)
        If String.IsNullOrWhiteSpace(VerificaErro(Msg)) Then
            Msg = objMod.AssociarAssinaturaAC("", "", 0)
        End If

        Return Msg
    End Function

#Region "Métodos para preenchimento de combos"
    ''' <summary>
    ''' Lists the banks the user may use that also fit the current company. A bank fits when its own
    ''' CodEmpresas is the current company, when a TAB_BancosEmpresas row links it to that company,
    ''' or when it has neither. For example, a bank with CodEmpresas 0 and no link rows shows for
    ''' every company, while one linked only to company 2 is hidden from company 1.
    ''' </summary>
    Public Sub CarregaComboBancos(ByVal cmbCombo As ComboBox, Optional ByVal Branco As Boolean = False, Optional ControlarFechamentoCaixa As Boolean = False)
        Dim SQL As String

        SQL = " Select b.Cod, b.Descricao "
        SQL += " From TAB_Bancos b "

        SQL += " Where b.Cod in (" & RetornaQueryCodBancosUsuarioGrupo() & " )"
        SQL += String.Format(" And ({0} = Isnull(b.CodEmpresas, 0) 
                        Or Exists (Select 1 From TAB_BancosEmpresas bce Where bce.CodBancos = b.Cod And Isnull(bce.CodEmpresas, 0) = {1})
                        Or (Isnull(b.CodEmpresas, 0) = 0 And Not Exists (Select 1 From TAB_BancosEmpresas bce Where bce.CodBancos = b.Cod))) ", Configuracao.CodEmpresas, Configuracao.CodEmpresas)

        If Configuracao.Rede = Entidades.Enumerados.TipoRede.Servidor Then
            ' Servidor mode also requires the bank to be flagged for PDV integration.
            SQL += " And b.IntegrarPDV = 1 "
        End If

        ' ControlarFechamentoCaixa narrows the list to banks with that flag set to 1. A NULL flag
        ' counts as 0.
        If ControlarFechamentoCaixa Then
            SQL += " And Isnull(b.ControlarFechamentoCaixa, 0) = 1 "
        End If

        SQL += " Order By Descricao "
        CarregaCombo(cmbCombo, "", "Cod", "Descricao", SQL, Nothing, Branco)
    End Sub

    Public Sub MontaComboCondicaoPagamento(ByVal cmbCombo As ComboBox, Optional ByVal branco As Boolean = False)
        Dim strSQL As String
        strSQL = PegaSqlCondicaoPagamento()
        Me.CarregaCombo(cmbCombo, "", "Cod", "Descricao", strSQL, Nothing, branco)
    End Sub

    ''' <summary>
    ''' Builds the payment-condition query. In Servidor mode it keeps active conditions, applies the
    ''' company filter and leaves out conditions blocked for the user directly or through a group.
    ''' The local branch has no Ativo or company filter and leaves out only conditions blocked for
    ''' the user directly.
    ''' </summary>
    Public Function PegaSqlCondicaoPagamento() As String
        Dim strSQL As New System.Text.StringBuilder
        strSQL.AppendLine(" SELECT c.Cod, ")
        strSQL.AppendLine("        c.Descricao ")
        strSQL.AppendLine(" FROM TAB_Condicoes c ")

        If Configuracao.Rede = Entidades.Enumerados.TipoRede.Servidor Then 'WEB
            strSQL.AppendLine(" LEFT JOIN TAB_CondicoesEmpresas ce on c.Cod = ce.CodCondicoes ")
            strSQL.AppendLine(" WHERE isnull(c.Ativo, 0) = 1 ")
            ' With CodEmpresas 0 there is no company filter. Otherwise a condition is kept when it
            ' is linked to the current company or has no link row, which the left join returns as
            ' NULL.
            If Configuracao.CodEmpresas > 0 Then
                ' The parenthesis opened here is closed on the next line, so both OR branches stay
                ' inside one AND.
                strSQL.AppendLine(" AND (ce.CodEmpresas = " & Configuracao.CodEmpresas)
                strSQL.AppendLine("        OR ce.CodEmpresas is null OR ce.CodEmpresas = '') ")
            End If

            'tirando as condições de pagamento que não podem ser usadas por esse operador.
            strSQL.AppendLine(" AND c.Cod not in (SELECT uc.CodCondicoes ")
            strSQL.AppendLine("                   FROM TAB_UsuariosCondicoes uc ")
            strSQL.AppendLine("                   LEFT OUTER JOIN TAB_UsuariosGruposUsuarios ug on ug.CodUsuariosGrupos = uc.CodUsuariosGrupos ")
            strSQL.AppendLine(String.Format("                   WHERE (uc.CodUsuarios = {0} OR ", Configuracao.CodUsuarioLogado))
            strSQL.AppendLine(String.Format("                               ug.CodUsuarios = {0})) ", Configuracao.CodUsuarioLogado))
        Else 'LOCAL
            strSQL.AppendLine(" WHERE c.Cod not in (SELECT uc.CodCondicoes ")
            strSQL.AppendLine("                     FROM TAB_UsuariosCondicoes uc ")
            strSQL.AppendLine(String.Format("                    WHERE uc.CodUsuarios = {0}) ", Configuracao.CodUsuarioLogado))
        End If


        strSQL.AppendLine(" ORDER BY c.Descricao ")
        Return strSQL.ToString
    End Function

    'Carrega o combo de Bandeiras de Cartao
    Public Sub CarregaComboBandeirasCartao(ByVal cmbCombo As ComboBox, Optional ByVal Branco As Boolean = False, Optional ByVal POS As Boolean = False)
        ' Lists active card brands. In Servidor mode the left join also lets brands be filtered by
        ' company.
        Dim SQL As String
        SQL = "Select bc.Cod, "
        SQL += " bc.Descricao "
        SQL += " From TAB_BandeirasCartao bc "
        If Configuracao.Rede = Entidades.Enumerados.TipoRede.Servidor Then
            SQL += " Left JOIN TAB_BandeirasCartaoEmpresas bce on bce.CodBandeirasCartao = bc.cod "
        End If

        SQL += " Where bc.Ativo = 1 "
        ' With TEF in use, POS = True lists only non-TEF brands and POS = False only TEF brands.
        ' Without TEF every active brand is listed.
        If Configuracao.UtilizaTef Then
            If POS Then
                SQL += " and bc.UtilizaTEF = 0 "
            Else
                SQL += " and bc.UtilizaTEF = 1 "
            End If
        End If

        If Configuracao.Rede = Entidades.Enumerados.TipoRede.Servidor Then
            ' A brand is kept when it has no company link (NULL counts as 0) or is linked to the
            ' current company.
            SQL += " and (isnull(bce.codEmpresas, 0) = 0 Or isnull(bce.codEmpresas, 0) = " & Configuracao.CodEmpresas & ")"
        End If

        SQL += " Order By bc.Descricao"

        Me.CarregaCombo(cmbCombo, "", "Cod", "Descricao", SQL, Nothing, Branco)
    End Sub
#End Region

End Class
