' Keeps the program's configuration and two web-service proxies, and supplies shared helpers: text
' cleanup for accents and markup, date and time validation, conversion of database values that may
' be DBNull, and builders of SQL fragments for stock, pending sales orders, pre-sales,
' future-delivery sales and kardex stock. The constructor loads the configuration before creating
' the proxies, because CarregaConexaoWS reads the service URLs from Configuracao. The SQL builders
' return parenthesized scalar expressions, not full statements. They are meant to be pasted into
' an outer SELECT that defines the aliases they reference, such as prod.cod by default.
' TestaConexoes uses the proxies and a database connection and reports the first connection that
' fails. Option Compare Text makes the file's plain string comparisons case-insensitive unless a
' call passes CompareMethod.Binary.
Option Compare Text
Option Explicit On

Imports System.Data.SqlClient
Imports System.Text
Imports System.Text.RegularExpressions
Imports Jalritor.ERP.PDVSinc.Entidades
Imports Jalritor.ERP.PDVSinc.WS_AlvoLin
Imports Jalritor.ERP.PDVSinc.WS_PDV

Public Class MOD_Modulo
    ''' <summary>
    ''' Both proxies stay Nothing until CarregaConexaoWS runs, and each call to it replaces them
    ''' with new instances.
    ''' </summary>
    Public WS_AlvoLin As WS_AlvoLin.WS_AlvoLin
    Public WS As WS_PDV.WS_PDV
    ''' <summary>
    ''' Starts as a fresh instance so CarregaConfiguracoes has an object to hand to the deserializer
    ''' together with the configuration path.
    ''' </summary>
    Public Configuracao As New Entidades.Configuracoes()
    ''' <summary>
    ''' The configuration must be read first, since CarregaConexaoWS decides from its values whether
    ''' to set the URLs and the authentication header.
    ''' </summary>
    Sub New()
        CarregaConfiguracoes()
        CarregaConexaoWS()
    End Sub
    Public Sub CarregaConfiguracoes()
        Serializacao(Of Configuracoes).Deserialize(Configuracao, Enumerados.pathArquivo.Configuracao)
    End Sub
    ''' <summary>
    ''' Writes the object passed in, not the Configuracao field. The field and the proxies keep
    ''' their old values until CarregaConfiguracoes and CarregaConexaoWS are called again.
    ''' </summary>
    Public Sub SalvaConfiguracao(obj As Configuracoes)
        Serializacao(Of Configuracoes).Serialize(obj, Enumerados.pathArquivo.Configuracao)
    End Sub
#Region "Habilita/Desabilita Botoes"
    ''' <summary>
    ''' Looks only at the form's direct children, so buttons inside panels or group boxes are not
    ''' reached. Matching is on the full type name, so any type whose name contains "Button" or
    ''' "ComboBox", such as a RadioButton, is disabled too.
    ''' </summary>
    Public Sub DesabilitaBotoes(ByVal form As Form)
        For x As Integer = 0 To form.Controls.Count - 1
            'Desabilita Botoes
            If form.Controls(x).GetType.ToString().Contains("Button") Or form.Controls(x).GetType.ToString().Contains("ComboBox") Then
                form.Controls(x).Enabled = False
            End If
        Next
    End Sub
    ''' <summary>
    ''' Re-enables only controls whose type name contains "Button", so combo boxes disabled by
    ''' DesabilitaBotoes stay disabled. Like that method, it walks only the form's direct children.
    ''' </summary>
    Public Sub HabilitaBotoes(ByVal form As Form)
        For x As Integer = 0 To form.Controls.Count - 1
            'Habilita Botoes
            If form.Controls(x).GetType.ToString().Contains("Button") Then
                form.Controls(x).Enabled = True
            End If
        Next
    End Sub
#End Region

    ''' <summary>
    ''' Keeps every character for which Char.IsNumber is true, so "12.345-6/0001" gives "1234560001"
    ''' and "m²" gives "2". An empty string gives an empty result, and Nothing fails at Str.Length.
    ''' </summary>
    Public Function SomenteNumeros(ByVal Str As String) As String
        SomenteNumeros = String.Empty

        Dim Pos As Integer = 0
        For Pos = 0 To Str.Length - 1
            'Tratamento acrescentado para pegar apenas os números
            SomenteNumeros += Convert.ToString(IIf(Char.IsNumber(Str(Pos)), Str(Pos), String.Empty))
        Next
    End Function
    ''' <summary>
    ''' Trims the input, then replaces each character found in Acento with the character at the same
    ''' position in AcentoNovo. Next it escapes markup characters and turns "/" into a space, so
    ''' "São Paulo/SP" becomes "Sao Paulo SP". Empty or all-blank input returns "".
    ''' </summary>
    Public Function TirarAcento(ByVal Palavra As String) As String
        Dim Letra, LtrNumero As String
        Dim Crct1 As String

        ' The two strings hold 50 characters each and must stay aligned index by index; the
        ' ordinal and degree signs at the end map to ".". Any character added here needs its
        ' replacement at the same index in AcentoNovo.
        Dim Acento As String = "àáâãäèéêëìíîïòóôõöùúûüÀÁÂÃÄÈÉÊËÌÍÎÒÓÔÕÖÙÚÛÜçÇñÑº°ª"
        Dim AcentoNovo As String = "aaaaaeeeeiiiiooooouuuuAAAAAEEEEIIIOOOOOUUUUcCnN..."

        TirarAcento = ""

        Crct1 = ""

        Palavra = Trim(Palavra)

        If Palavra <> "" Then
            For i = 1 To Len(Palavra)
                Letra = Mid$(Palavra, i, 1)
                ' Binary comparison is required here: under Option Compare Text, InStr would find
                ' "À" at the position of "à" and return a lowercase "a". InStr's 1-based position,
                ' or 0 when the letter is absent, is stored as text and compared numerically on
                ' the next line.
                LtrNumero = CStr(InStr(Acento, Letra, CompareMethod.Binary))
                If LtrNumero > 0 Then Letra = Mid$(AcentoNovo, CInt(LtrNumero), 1)

                Crct1 = Crct1 + Letra
            Next

            TirarAcento = Crct1
            ' The non-breaking-space entity becomes a space first, then "&" is escaped before
            ' the other entities, so the ampersands they add are not escaped again.
            TirarAcento = Replace(TirarAcento, "&nbsp;", " ", , , CompareMethod.Text)
            TirarAcento = Replace(TirarAcento, "&", "&amp;", , , CompareMethod.Text)
            TirarAcento = Replace(TirarAcento, "<", "&lt;", , , CompareMethod.Text)
            TirarAcento = Replace(TirarAcento, ">", "&gt;", , , CompareMethod.Text)
            TirarAcento = Replace(TirarAcento, """", "&quot;", , , CompareMethod.Text)
            TirarAcento = Replace(TirarAcento, "'", "&#39;", , , CompareMethod.Text)
            ' Runs after the escaping, so "/" never appears in the result. With
            ' CompareMethod.Text, the entity match above also catches upper-case spellings such as
            ' "&NBSP;".
            TirarAcento = Replace(TirarAcento, "/", " ", , , CompareMethod.Text)
        End If
    End Function
    ''' <summary>
    ''' Returns String.Empty when the text matches and an error message otherwise, so callers test
    ''' for an empty result. Day and month may have one or two digits, the year two or four, and the
    ''' separators may be ".", "/" or "-" and may differ, as in "1-1/90". Only the shape is checked,
    ''' so "31/02/2024" passes.
    ''' </summary>
    Public Function ValidaData(ByVal Data As String) As String
        'Tudo: ([0]?[1-9]|[1|2][0-9]|[3][0|1])[./-]([0]?[1-9]|[1][0-2])[./-]([0-9]{4}|[0-9]{2})
        'expressao regular
        Dim Regex As New Regex("^([0]?[1-9]|[1|2][0-9]|[3][0|1])[./-]([0]?[1-9]|[1][0-2])[./-]([0-9]{4}|[0-9]{2})$")

        If Not Regex.IsMatch(Data) Then
            Return "Erro: Data inválida! Verifique. Data: " & Data & vbCrLf & "Ex: 01/01/1990 "
        End If
        Return String.Empty
    End Function
    ''' <summary>
    ''' Same contract as ValidaData: an empty string means valid. Accepts 24-hour "H:MM" or "HH:MM",
    ''' so "9:05" and "23:59" pass, while "24:00" and "12:30:00" fail.
    ''' </summary>
    Public Function ValidaHora(ByVal Hora As String) As String
        'Retornando: 00:00 * 23:59
        'expressao regular
        Dim Regex As New Regex("^([0-1]?[0-9]|2[0-3]):[0-5][0-9]$")

        If Not Regex.IsMatch(Hora) Then
            Return "Erro: Hora inválida! Verifique. Hora: " & Hora & vbCrLf & " Ex: 00:00 "
        End If
        Return String.Empty
    End Function
#Region "SQL Dinamicos - Estoque Atual"
    ''' <summary>
    ''' Builds a correlated subquery that sums ESTOQUEATUAL for the product named by AliasProduto,
    ''' within the given companies and stock type. It is wrapped in ISNULL so a product with no
    ''' stock rows yields 0.00. AliasProduto, AliasProdutoLote and AliasGrupo are pasted in as SQL
    ''' expressions, so they must be column references or quoted literals valid in the outer query.
    ''' For example, SQLEstoqueAtual("(1,2)") yields "... WHERE EST1.CODPRODUTOS = prod.cod AND
    ''' EST1.CODEMPRESAS in (1,2) AND EST1.TipoEstoque = 1 ), 0.00))".
    ''' </summary>
    Public Function SQLEstoqueAtual(ByVal CodEmpresas As String, Optional TipoEstoque As Integer = 1,
                                    Optional ByVal AliasProduto As String = "prod.cod",
                                    Optional ByVal AliasProdutoLote As String = "", Optional ByVal AliasGrupo As String = "") As String
#Region "Query"
        Dim strSQL As String = " (ISNULL((SELECT sum(EST1.ESTOQUEATUAL) "
        strSQL = strSQL & " FROM TAB_PRODUTOSESTOQUE EST1 "

        ' When AliasGrupo is given, the product filter is dropped and the stock of every product
        ' whose group NIVEL starts with that value is summed, so a group and all its sub-levels
        ' are totalled together.
        If (AliasGrupo = "") Then
            strSQL = strSQL & " WHERE EST1.CODPRODUTOS = " & AliasProduto
        Else
            strSQL = strSQL & " INNER JOIN TAB_PRODUTOS PROD1 ON PROD1.COD = EST1.CODPRODUTOS "
            strSQL = strSQL & " INNER JOIN TAB_PRODUTOSGRUPOS GRUP1 ON GRUP1.COD = PROD1.CODPRODUTOSGRUPOS "
            strSQL = strSQL & " WHERE GRUP1.NIVEL LIKE " & AliasGrupo & " + '%' "
        End If
        ' Parentheses are stripped so callers may pass either "1,2" or "(1,2)". The other builders
        ' in this file insert the company list exactly as given.
        strSQL = strSQL & " AND EST1.CODEMPRESAS in (" & Replace(Replace(CodEmpresas, "(", ""), ")", "") & ")"
        strSQL = strSQL & " AND EST1.TipoEstoque = " & TipoEstoque

        ' With a lot expression the sum covers only that lot; without one, all lots of the product
        ' are added up.
        If AliasProdutoLote <> "" Then
            strSQL = strSQL & " AND EST1.Lote = " & AliasProdutoLote
        End If
        strSQL = strSQL & " ), 0.00)) "
#End Region
        Return strSQL
    End Function
#End Region

#Region "SQL Dinamicos - Pedidos de Venda"
    ''' <summary>
    ''' Computes the quantity still pending on open sales orders from three subqueries. The first
    ''' sums item quantities on orders of type 'V', situation 'N', status other than 2 and with an
    ''' available status. The second subtracts the net quantity already invoiced on active notes of
    ''' those orders. The third adds back the net quantity of active notes that point to order items
    ''' through CODPEDIDOSITENSDEVOLUCAO. For example, 10 ordered, 6 invoiced and 2 on return notes
    ''' gives 10 - 6 + 2 = 6. The first sum has no inner ISNULL, so when no order rows match, the
    ''' whole expression is NULL and the outer ISNULL returns 0.
    ''' </summary>
    Public Function SQLPedidosVenda(ByVal CodEmpresas As String, Optional ByVal AliasProduto As String = "prod.cod",
                                    Optional CodPedidosItensEX As Integer = 0,
                                    Optional ByVal AliasProdutoLote As String = "",
                                    Optional ByVal AliasGrupo As String = "") As String

#Region "Query"
        Dim strSQL As String = " ISNULL(((SELECT SUM(IT1.QUANTIDADE) AS QUANTIDADE "
        strSQL = strSQL & "         FROM TAB_PEDIDOSITENS IT1 "
        strSQL = strSQL & "         INNER JOIN TAB_PEDIDOS PED1 ON PED1.COD = IT1.CODPEDIDOS "
        strSQL = strSQL & "         INNER JOIN TAB_PEDIDOSSTATUS ST1 on ST1.COD = PED1.STATUS "
        ' In lot mode each part joins its own lot table and filters on Lote, so only quantities
        ' recorded for that lot are counted.
        If AliasProdutoLote <> "" Then
            strSQL = strSQL & " INNER JOIN TAB_PEDIDOSITENSLOTE LT1 ON LT1.CODPEDIDOSITENS = IT1.COD"
        End If
        If AliasGrupo = "" Then
            strSQL = strSQL & " WHERE IT1.CODPRODUTOS = " & AliasProduto
        Else
            strSQL = strSQL & " INNER JOIN TAB_PRODUTOS AS PROD1 ON PROD1.COD = IT1.CODPRODUTOS "
            strSQL = strSQL & " INNER JOIN TAB_PRODUTOSGRUPOS GRUP1 ON GRUP1.COD = PROD1.CODPRODUTOSGRUPOS "
            strSQL = strSQL & " WHERE GRUP1.NIVEL LIKE " & AliasGrupo & " + '%' "
        End If
        strSQL = strSQL & " AND PED1.TIPO = 'V' "
        strSQL = strSQL & " AND PED1.SITUACAO = 'N' "
        strSQL = strSQL & " AND ST1.DISPONIVEL = 1 "
        strSQL = strSQL & " AND PED1.Status <> 2 "
        strSQL = strSQL & " AND PED1.CODEMPRESAS in (" & CodEmpresas & ")"
        ' Leaves one order item out of the first sum only; the invoiced and returned parts are not
        ' filtered by it.
        If CodPedidosItensEX > 0 Then
            strSQL = strSQL & " AND IT1.COD <> " & CodPedidosItensEX
        End If
        If AliasProdutoLote <> "" Then
            strSQL = strSQL & " AND LT1.Lote = " & AliasProdutoLote
        End If
        strSQL = strSQL & ") "
        strSQL = strSQL & " - "
        strSQL = strSQL & " (SELECT ISNULL(SUM(ISNULL(ITN1.QUANTIDADELIQUIDA,0)),0) AS SALDO "
        strSQL = strSQL & " FROM TAB_NOTASITENS ITN1 "
        strSQL = strSQL & " INNER JOIN TAB_NOTAS NT1 ON NT1.COD = ITN1.CODNOTAS "
        strSQL = strSQL & " INNER JOIN TAB_PEDIDOS PED1 ON PED1.COD = ITN1.CODPEDIDOS "
        strSQL = strSQL & " INNER JOIN TAB_PEDIDOSSTATUS ST1 on ST1.COD = PED1.STATUS "
        If AliasProdutoLote <> "" Then
            strSQL = strSQL & " INNER JOIN TAB_NOTASITENSLOTE LT1 ON LT1.CODNOTASITENS = ITN1.COD"
        End If
        If AliasGrupo = "" Then
            strSQL = strSQL & " WHERE ITN1.CODPRODUTOS = " & AliasProduto
        Else
            strSQL = strSQL & " INNER JOIN TAB_PRODUTOS AS PROD1 ON PROD1.COD = ITN1.CODPRODUTOS "
            strSQL = strSQL & " INNER JOIN TAB_PRODUTOSGRUPOS GRUP1 ON GRUP1.COD = PROD1.CODPRODUTOSGRUPOS "
            strSQL = strSQL & " WHERE GRUP1.NIVEL LIKE " & AliasGrupo & " + '%' "
        End If
        strSQL = strSQL & " AND PED1.TIPO = 'V' "
        strSQL = strSQL & " AND PED1.SITUACAO = 'N' "
        strSQL = strSQL & " AND ST1.DISPONIVEL = 1 "
        strSQL = strSQL & " AND PED1.Status <> 2 "
        strSQL = strSQL & " AND NT1.SITUACAO = 'N' "
        strSQL = strSQL & " AND PED1.CODEMPRESAS in (" & CodEmpresas & ") "
        If AliasProdutoLote <> "" Then
            strSQL = strSQL & " AND LT1.Lote = " & AliasProdutoLote
        End If
        strSQL = strSQL & ") "
        'aqui eu subtrago as notas devoluções que são o pedido de devolução estiver aberto
        strSQL = strSQL & " + "
        strSQL = strSQL & " (SELECT ISNULL(SUM(ISNULL(ITN1.QUANTIDADELIQUIDA,0)),0) AS SALDO "
        strSQL = strSQL & " FROM TAB_NOTASITENS ITN1 "
        strSQL = strSQL & " INNER JOIN TAB_NOTAS NT1 ON NT1.COD = ITN1.CODNOTAS "
        strSQL = strSQL & " INNER JOIN TAB_PedidosItens ITP1 on ITP1.COD = ITN1.CODPEDIDOSITENSDEVOLUCAO"
        strSQL = strSQL & " INNER JOIN TAB_PEDIDOS PED1 ON PED1.COD = ITP1.CODPEDIDOS "
        strSQL = strSQL & " INNER JOIN TAB_PEDIDOSSTATUS ST1 on ST1.COD = PED1.STATUS "
        If AliasProdutoLote <> "" Then
            strSQL = strSQL & " INNER JOIN TAB_NOTASITENSLOTE LT1 ON LT1.CODNOTASITENS = ITN1.COD"
        End If
        If AliasGrupo = "" Then
            strSQL = strSQL & " WHERE ITN1.CODPRODUTOS = " & AliasProduto
        Else
            strSQL = strSQL & " INNER JOIN TAB_PRODUTOS AS PROD1 ON PROD1.COD = ITN1.CODPRODUTOS "
            strSQL = strSQL & " INNER JOIN TAB_PRODUTOSGRUPOS GRUP1 ON GRUP1.COD = PROD1.CODPRODUTOSGRUPOS "
            strSQL = strSQL & " WHERE GRUP1.NIVEL LIKE " & AliasGrupo & " + '%' "
        End If
        ' Only note items that reference a returned order item enter this third part.
        strSQL = strSQL & " AND ISNULL(ITN1.CODPEDIDOSITENSDEVOLUCAO,0) > 0"
        strSQL = strSQL & " AND PED1.TIPO = 'V' "
        strSQL = strSQL & " AND PED1.SITUACAO = 'N' "
        strSQL = strSQL & " AND ST1.DISPONIVEL = 1 "
        strSQL = strSQL & " AND PED1.Status <> 2 "
        strSQL = strSQL & " AND NT1.SITUACAO = 'N' "
        strSQL = strSQL & " AND PED1.CODEMPRESAS in (" & CodEmpresas & ") "
        If AliasProdutoLote <> "" Then
            strSQL = strSQL & " AND LT1.Lote = " & AliasProdutoLote
        End If
        strSQL = strSQL & ")), 0) "
        Return strSQL
#End Region
    End Function
#End Region

#Region "SQL Dinamicos - Pre Vendas"
    ''' <summary>
    ''' Sums item quantities on pre-sales whose situation is 'N' and whose status is marked
    ''' available in TAB_PreVendaConfiguradorStatus. ISNULL is applied at both levels, so no match
    ''' yields 0. AppendLine puts line breaks into the text, which SQL treats as whitespace.
    ''' </summary>
    Public Function SQLPreVendas(ByVal codEmpresas As String,
                                 Optional ByVal aliasProduto As String = "prod.cod",
                                 Optional codPreVendaEX As String = "",
                                 Optional ByVal aliasGrupo As String = "") As String
#Region "Query"
        Dim strSQL As New Text.StringBuilder
        strSQL.Append(" ISNULL((SELECT ISNULL(SUM(IT1.QUANTIDADE),0) AS AFATURAR ")
        strSQL.AppendLine(" FROM TAB_PREVENDAITENS IT1 ")
        strSQL.AppendLine(" INNER JOIN TAB_PREVENDA PV1 ON IT1.CODPREVENDA = PV1.COD ")
        If aliasGrupo = "" Then
            strSQL.AppendLine(" WHERE IT1.CODPRODUTOS = " & aliasProduto)
        Else
            strSQL.AppendLine(" INNER JOIN TAB_PRODUTOS AS PROD1 ON PROD1.COD = IT1.CODPRODUTOS ")
            strSQL.AppendLine(" INNER JOIN TAB_PRODUTOSGRUPOS GRUP1 ON GRUP1.COD = PROD1.CODPRODUTOSGRUPOS ")
            strSQL.AppendLine(" WHERE GRUP1.NIVEL LIKE " & aliasGrupo & " + '%' ")
        End If
        strSQL.AppendLine(" AND PV1.STATUS in (Select Cod From TAB_PreVendaConfiguradorStatus Where isnull(Disponivel, 0) = 1) ")
        ' An item company of 0 or NULL falls back to the pre-sale header company: nullif turns 0
        ' into NULL, and isnull then takes PV1.CODEMPRESAS.
        strSQL.AppendLine(" AND isnull(nullif(IT1.CodEmpresas, 0), PV1.CODEMPRESAS) in (" & codEmpresas & ")")
        strSQL.AppendLine(" AND PV1.Situacao = 'N' ")
        ' codPreVendaEX is a comma-separated list of pre-sale codes; for example, "15,16" adds
        ' "AND PV1.Cod not in (15,16)". An empty string excludes nothing.
        If codPreVendaEX <> "" Then
            strSQL.AppendLine(" AND PV1.Cod not in (" & codPreVendaEX & ") ")
        End If
        strSQL.AppendLine("), 0) ")
#End Region
        Return strSQL.ToString
    End Function
#End Region

#Region "SQL - Dinamicos - Venda Entrega Futura"
    ''' <summary>
    ''' Sums the open balance of future-delivery sales (Tipo 1) for a product or group, counting
    ''' each row as QuantidadeFutura - DevolucaoFutura - RemessaFutura + DevolucaoRemessaFutura. For
    ''' example, 10 sold, 1 returned, 4 shipped and 1 shipment returned leaves 6. The company filter
    ''' uses the linked note's company, and no matching row gives 0.
    ''' </summary>
    Function SQLVendaEntregaFutura(ByVal CodEmpresas As String,
                                   Optional ByVal AliasProduto As String = "prod.cod",
                                   Optional ByVal AliasGrupo As String = "") As String
#Region "Query"
        Dim strSQL As String = " ISNULL( (( "
        strSQL = strSQL & " select sum(vf1.QuantidadeFutura - vf1.DevolucaoFutura - vf1.RemessaFutura + vf1.DevolucaoRemessaFutura) "
        strSQL = strSQL & " From TAB_ProdutosVendaCompraFutura vf1 "
        strSQL = strSQL & " inner Join tab_notas nt1 on nt1.cod = vf1.CodNotas And vf1.Situacao ='N' "
        If AliasGrupo = "" Then
            strSQL = strSQL & " WHERE vf1.CODPRODUTOS = " & AliasProduto
        Else
            strSQL = strSQL & " INNER JOIN TAB_PRODUTOS AS PROD1 ON PROD1.COD = vf1.CODPRODUTOS "
            strSQL = strSQL & " INNER JOIN TAB_PRODUTOSGRUPOS GRUP1 ON GRUP1.COD = PROD1.CODPRODUTOSGRUPOS "
            strSQL = strSQL & " WHERE GRUP1.NIVEL LIKE " & AliasGrupo & " + '%' "
        End If
        strSQL = strSQL & " AND nt1.CODEMPRESAS in (" & CodEmpresas & ")"
        strSQL = strSQL & " AND vf1.Tipo = 1 "
        strSQL = strSQL & " AND vf1.SITUACAO = 'N' "
        strSQL = strSQL & ")) ,0) "
#End Region
        Return strSQL
    End Function
#End Region

    ''' <summary>
    ''' Returns the EstoqueAtual of one kardex row for the outer product and lot, correlated through
    ''' the aliases prod and k, which the outer query must define. Missing rows give 0. The row
    ''' chosen is the one with the highest Cod dated on or before Data, because Cod is the first
    ''' sort key. The return type is not declared, so the function returns an Object holding the
    ''' string.
    ''' </summary>
    Function RetornaSQLKardex(ByVal Empresa As String, ByVal Data As String, Optional ByVal ControlaCliente As String = "")
        'Quando Controla Cliente irá vir que respeita o campo dentro do Estoque
        Dim msg As String = String.Empty
        msg = " Isnull((Select top(1) k1.EstoqueAtual "
        msg = msg & " From TAB_Kardex k1 "
        msg = msg & " Where k1.CodProdutos = prod.Cod "
        msg = msg & " and k1.Lote = k.Lote "
        ' Under Option Compare Text, "s" also matches. The client filter treats NULL and 0 as the
        ' same client.
        If ControlaCliente = "S" Then
            msg = msg & " and isnull(k1.CodClientes,0) = isnull(k.CodClientes,0) "
        End If
        msg = msg & " and k1.CodEmpresas = " & Empresa
        msg = msg & " and k1.TipoEstoque = 1 "
        ' Data must be in dd/mm/yyyy form to match style 103. Single quotes are doubled so the
        ' value stays inside the SQL literal.
        msg = msg & " and k1.Data <= CONVERT(datetime, '" & Replace(Data, "'", "''") & "', 103) "
        msg = msg & " order by k1.Cod desc, k1.Data desc "
        msg = msg & " ), 0) "
        Return msg
    End Function

    ''' <summary>
    ''' Makes text plain for XML and similar uses. It maps accented letters and ligatures to ASCII,
    ''' "&amp;" to "E", markup and quote characters to spaces and superscript digits to digits. It
    ''' then turns every remaining character of code 0 to 31 or 123 to 255, plus "€", into a space
    ''' and trims. For example, "Ação &amp; Cia &lt;ltda&gt;" becomes "Acao E Cia  ltda". Nothing as
    ''' input fails at Texto.Replace.
    ''' </summary>
    Function RetiraCaracteresEspeciais(ByVal Texto As String, Optional caracterASC As Integer = 0, Optional caracterASCTroca As String = "") As String
        'Criando os regex para tratar caracteres especiais inválidos para XMl e outras funcionalidades do SISTEMA
        Dim retorno As String = ""
        Dim rgxA As New Regex("[ãàâäáå]")
        Dim rgxBigA As New Regex("[ÃÀÂÄÁÅ]")
        Dim rgxE As New Regex("[éèêë]")
        Dim rgxBigE As New Regex("[ÉÈÊË]")
        Dim rgxI As New Regex("[íìîï]")
        Dim rgxBigI As New Regex("[ÍÌÎÏ]")
        Dim rgxO As New Regex("[õòóôö]")
        Dim rgxBigO As New Regex("[ÕÓÒÔÖ]")
        Dim rgxU As New Regex("[ùúûüµ]")
        Dim rgxBigU As New Regex("[ÜÚÙÛ]")
        Dim rgxY As New Regex("[ýÿ]")
        Dim rgxBigY As New Regex("[Ý]")
        Dim rgxAE As New Regex("[æ]")
        Dim rgxBigAE As New Regex("[Æ]")
        Dim rgxOE As New Regex("[œ]")
        Dim rgxBigOE As New Regex("[Œ]")
        Dim rgxC As New Regex("[ç]")
        Dim rgxBigC As New Regex("[Ç]")
        Dim rgxD As New Regex("[Ð]")
        Dim rgxNN As New Regex("[ñ]")
        Dim rgxNBigN As New Regex("[Ñ]")
        Dim rgxS As New Regex("[š]")
        Dim rgxBigS As New Regex("[Š]")
        Dim rgxEE As New Regex("[&]")
        Dim rgxL As New Regex("[<]")
        Dim rgxG As New Regex("[>]")
        Dim rgxAS As New Regex("[""]")
        Dim rgxApo As New Regex("[']")
        Dim rgxUni1 As New Regex("[¹]")
        Dim rgxUni2 As New Regex("[²]")
        Dim rgxUni3 As New Regex("[³]")
        Dim caracteresASC As New StringBuilder
        ' Builds the contents of one character class; inside the brackets the "|" separators are
        ' members too, so "|" is also replaced. Chr maps codes 128 to 255 through the current ANSI
        ' code page, so which characters those are depends on the machine.
        For i As Integer = 0 To 31
            caracteresASC.AppendFormat("{0}{1}", IIf(caracteresASC.Length > 0, "|", ""), Chr(i))
        Next
        For i As Integer = 123 To 255
            caracteresASC.AppendFormat("{0}{1}", IIf(caracteresASC.Length > 0, "|", ""), Chr(i))
        Next
        Dim retiraCaracterASC As New Regex(String.Format("[{0}|€]", caracteresASC.ToString))

        'Aplicando caracteres permitidos 
        Texto = Texto.Replace("&nbsp;", " ")
        Texto = Texto.Trim
        Dim strB As New StringBuilder(Texto)

        ' The letter mappings run before the range sweep, so any letter they cover that also falls
        ' in the swept range becomes a plain letter instead of a space.
        strB = New StringBuilder(rgxA.Replace(strB.ToString, "a"))
        strB = New StringBuilder(rgxBigA.Replace(strB.ToString, "A"))
        strB = New StringBuilder(rgxE.Replace(strB.ToString, "e"))
        strB = New StringBuilder(rgxBigE.Replace(strB.ToString, "E"))
        strB = New StringBuilder(rgxI.Replace(strB.ToString, "i"))
        strB = New StringBuilder(rgxBigI.Replace(strB.ToString, "I"))
        strB = New StringBuilder(rgxO.Replace(strB.ToString, "o"))
        strB = New StringBuilder(rgxBigO.Replace(strB.ToString, "O"))
        strB = New StringBuilder(rgxU.Replace(strB.ToString, "u"))
        strB = New StringBuilder(rgxBigU.Replace(strB.ToString, "U"))
        strB = New StringBuilder(rgxY.Replace(strB.ToString, "y"))
        strB = New StringBuilder(rgxBigY.Replace(strB.ToString, "Y"))
        strB = New StringBuilder(rgxAE.Replace(strB.ToString, "ae"))
        strB = New StringBuilder(rgxBigAE.Replace(strB.ToString, "AE"))
        strB = New StringBuilder(rgxOE.Replace(strB.ToString, "oe"))
        strB = New StringBuilder(rgxBigOE.Replace(strB.ToString, "OE"))
        strB = New StringBuilder(rgxC.Replace(strB.ToString, "c"))
        strB = New StringBuilder(rgxBigC.Replace(strB.ToString, "C"))
        strB = New StringBuilder(rgxD.Replace(strB.ToString, "D"))
        strB = New StringBuilder(rgxNN.Replace(strB.ToString, "n"))
        strB = New StringBuilder(rgxNBigN.Replace(strB.ToString, "N"))
        strB = New StringBuilder(rgxS.Replace(strB.ToString, "s"))
        strB = New StringBuilder(rgxBigS.Replace(strB.ToString, "S"))
        strB = New StringBuilder(rgxEE.Replace(strB.ToString, "E"))
        strB = New StringBuilder(rgxL.Replace(strB.ToString, " "))
        strB = New StringBuilder(rgxG.Replace(strB.ToString, " "))
        strB = New StringBuilder(rgxAS.Replace(strB.ToString, " "))
        strB = New StringBuilder(rgxApo.Replace(strB.ToString, " "))
        strB = New StringBuilder(rgxUni1.Replace(strB.ToString, "1"))
        strB = New StringBuilder(rgxUni2.Replace(strB.ToString, "2"))
        strB = New StringBuilder(rgxUni3.Replace(strB.ToString, "3"))

        ' Tabs, line breaks, "{", "}" and "~" become spaces here, as does any character in the
        ' swept range that the mappings above left in place.
        strB = New StringBuilder(retiraCaracterASC.Replace(strB.ToString, " "))
        retorno = strB.ToString.Trim
        Return retorno
    End Function
    ''' <summary>
    ''' Replaces only carriage returns, so "a" &amp; vbCrLf &amp; "b" becomes "a " &amp; vbLf &amp;
    ''' "b"; a bare line feed is kept.
    ''' </summary>
    Public Function TiraEntrer(ByVal Texto As String) As String
        TiraEntrer = ""
        TiraEntrer = Replace(Texto, vbCr, " ", , , CompareMethod.Text)
    End Function
    ''' <summary>
    ''' Returns 0 for DBNull, Nothing, zero and "NULL". Comparisons are late-bound, so a non-numeric
    ''' string throws on Valor = 0, and the Catch turns that into 0 as well. Numeric strings are
    ''' converted by CType under the current culture.
    ''' </summary>
    Public Function RetornaZero(ByVal Valor As Object) As Decimal
        Try
            If (IsDBNull(Valor)) Then
                Return 0
            Else
                If (Valor = 0 Or UCase(Valor) = "NULL") Then
                    Return 0
                Else
                    Return CType(Valor, Decimal)
                End If

            End If
        Catch ex As Exception
            Return 0
        End Try
    End Function
    ''' <summary>
    ''' Returns "" for DBNull, Nothing, "0", a numeric 0 and "null" in any case; otherwise it
    ''' returns the value as a String. Any conversion error also yields "".
    ''' </summary>
    Public Function RetornaBranco(ByVal Valor As Object) As String
        Try
            If (IsDBNull(Valor)) Then
                Return String.Empty
            Else
                If (Valor = "0" Or UCase(Valor) = "NULL" Or Valor = Nothing) Then
                    Return String.Empty
                Else
                    Return CType(Valor, String)
                End If

            End If
        Catch ex As Exception
            Return String.Empty
        End Try
    End Function
    ''' <summary>
    ''' Returns False only for DBNull, Nothing, empty text, "0", and "false" or "null" in any case.
    ''' Everything else is True, so "N" and "2" give True, and a Boolean True gives True through its
    ''' text "True". Errors give False.
    ''' </summary>
    Public Function RetornaBoolean(ByVal Valor As Object) As Boolean

        Try
            If (IsDBNull(Valor)) Then
                Return False
            Else
                If (UCase(Valor) = "FALSE" Or UCase(Valor) = "NULL" Or String.IsNullOrEmpty(Valor) Or Valor.ToString().Equals("0")) Then
                    Return False
                Else
                    Return True
                End If

            End If
        Catch ex As Exception
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Turns a number written with "." thousands separators and a "," decimal into dot-decimal
    ''' text, so "1.234,56" becomes "1234.56". Text that already uses a dot as the decimal, such as
    ''' "12.5", becomes "125".
    ''' </summary>
    Public Function Ponto(ByVal Valor As String) As String
        Valor = Replace(Valor, ".", "", , , CompareMethod.Text)
        Valor = Replace(Valor, ",", ".", , , CompareMethod.Text)
        Return Valor
    End Function
    ''' <summary>
    ''' Checks, in this order, the WS proxy, the WS_AlvoLin proxy and the database, each only when
    ''' its flag is set, and returns the first error text. An empty string means every requested
    ''' check passed or none was requested. The validaConexaoWSDSIPDV flag controls the WS_AlvoLin
    ''' check.
    ''' </summary>
    Function TestaConexoes(Optional ByVal validaConexaoBanco As Boolean = False, Optional ByVal validaConexaoWSDSIPDV As Boolean = False, Optional ByVal validaConexaoWSPDV As Boolean = False) As String
        Dim isOK As String
        Try
            'Teste de conexao na WS 
            If validaConexaoWSPDV Then
                If Not WS.VerificaConexao() Then
                    isOK = "Erro ao se conectar com ERP [WS_PDV]!"
                    Return isOK
                End If
            End If
            If validaConexaoWSDSIPDV Then
                If Not WS_AlvoLin.VerificaConexao() Then
                    isOK = "Erro ao se conectar com ERP [WS_AlvoLin]!"
                    Return isOK
                End If
            End If
        Catch ex As Exception
            ' If CarregaConexaoWS did not create the proxies, the null reference lands here and
            ' its message is returned as is, whereas database failures below return a fixed text.
            isOK = ex.Message
            Return isOK
        End Try
        ' The connection string comes from a new MOD_DB's StrSql1. The connection is built even
        ' when the database check is off, and Finally closes it whether or not it was opened.
        Dim objDB As New MOD_DB
        Dim cn As New SqlConnection(objDB.StrSql1)
        Try
            'Validacao de conexao do banco de dados
            If validaConexaoBanco Then
                Dim cmd As SqlCommand = cn.CreateCommand
                cmd.CommandTimeout = 1000
                cn.Open()
                If Not (cn.State() = ConnectionState.Open) Then
                    isOK = "Erro não foi possível conectar ao banco de dados!"
                    Return isOK
                End If
            End If
        Catch ex As Exception
            isOK = "Erro ao conectar no banco!"
            Return isOK
        Finally
            cn.Close()
        End Try


        Return String.Empty
    End Function

    ''' <summary>
    ''' Creates both proxies and applies the configured URLs; an empty URL leaves a proxy with the
    ''' address its constructor set. The timeout of 999999 is in milliseconds, about 16.7 minutes.
    ''' Any exception shows a message box and keeps whatever was assigned before it.
    ''' </summary>
    Public Sub CarregaConexaoWS()
        'Conecta a WS
        Try
            WS = New Jalritor.ERP.PDVSinc.WS_PDV.WS_PDV()
            WS_AlvoLin = New Jalritor.ERP.PDVSinc.WS_AlvoLin.WS_AlvoLin()
            If Configuracao.UrlWebServiceSQL <> String.Empty Then
                WS.Timeout = 999999
                WS.Url = Configuracao.UrlWebServiceSQL
            End If

            ' The authentication header is attached only when this service's URL is configured,
            ' together with that URL and the timeout.
            If Configuracao.UrlWebServiceEvraLixPDVSQL <> String.Empty Then
                Dim authentication As New WS_AlvoLin.Authentication()
                authentication.UserName = "<USUARIO_WS>"
                authentication.Password = "<SENHA_WS>"

                WS_AlvoLin.AuthenticationValue = authentication
                WS_AlvoLin.Url = Configuracao.UrlWebServiceEvraLixPDVSQL
                WS_AlvoLin.Timeout = 999999
            End If

        Catch ex As Exception
            MsgBox("Erro na configuração da URL WS, por favor tente novamente", MsgBoxStyle.Information, "Atenção")
        End Try

    End Sub
End Class
