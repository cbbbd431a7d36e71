' Shared helper for the point-of-sale screens. The constructor loads the serialized configuration
' and builds an authenticated web-service client from it. Lookups for stock, product groups and
' kits check Configuracao.Rede: in Servidor mode they ask that service, otherwise they run SQL
' through modiDB, and stock also reads the locally serialized current sale. The remaining members
' convert and format values for combos, decimals, strings and colors. CarregaConfiguracoes must
' run before the credentials and URL are read, because both come from Configuracao.
Partial Public Class MOD_PDV

    Public Property IgnoreSelectedIndexChanged As Boolean = False
    Private modiDB As New MOD_DB
    Private Mensagem As String

    Public url As String

    Public Configuracao As New Entidades.Configuracoes
    Public WS As New WS_AlvoLin.WS_AlvoLin

    Private _modiCaixa As MOD_Caixa
    Public Property modiCaixa() As MOD_Caixa
        Get
            ' Created lazily on the first Get with this instance passed in. Setting it to Nothing
            ' makes the next Get build a fresh one.
            If _modiCaixa Is Nothing Then
                _modiCaixa = New MOD_Caixa(Me)
            End If
            Return _modiCaixa
        End Get
        Set(value As MOD_Caixa)
            _modiCaixa = value
        End Set
    End Property


    Sub New()
        ' Field initializers have already created Configuracao and WS, so the WS.Url assignment
        ' inside CarregaConfiguracoes has a client to act on. Loading must happen here, before
        ' CodUsuarioLogado and token are copied into the authentication header.
        CarregaConfiguracoes()
        Dim auth As New WS_AlvoLin.Authentication
        auth.CodUsuario = Configuracao.CodUsuarioLogado
        auth.Token = Configuracao.token

        WS.AuthenticationValue = auth
        WS.Timeout = 9999999

        ' Only a Nothing setting leaves url as Nothing. An empty string passes this test and gives
        ' an empty url.
        If Not IsNothing(Configuracao.URLWebService) Then
            ' The URL is upper-cased first, so ".../ws_alvolin.asmx" becomes ".../API/".
            url = Configuracao.URLWebService.ToUpper.Replace("WS_ALVOLIN.ASMX", "API/")
        End If
    End Sub

    Public Overloads Function Cor1() As Color
        ' Color.FromName does not fail on an unrecognized name. It returns a color carrying that
        ' name with all ARGB components zero.
        Return Color.FromName(Configuracao.Cor1)
    End Function
    Public Overloads Function Cor2() As Color
        Return Color.FromName(Configuracao.Cor2)
    End Function
    Public Overloads Function Cor3() As Color
        Return Color.FromName(Configuracao.Cor3)
    End Function
    Public Overloads Function Cor4() As Color
        Return Color.FromName(Configuracao.Cor4)
    End Function
    Public Overloads Function Cor5() As Color
        Return Color.FromName(Configuracao.Cor5)
    End Function

    Public Sub CarregaConfiguracoes()
        Dim caminho = Entidades.Serializacao(Of Entidades.Configuracoes).CarregaPathArquivo(Entidades.Enumerados.pathArquivo.Configuracao)
        ' When the configuration file is missing, CriarArquivoConfiguracao writes one first, so
        ' Deserialize always has a file to read.
        If Not IO.File.Exists(caminho) Then
            CriarArquivoConfiguracao()
        End If
        Entidades.Serializacao(Of Entidades.Configuracoes).Deserialize(Configuracao, Entidades.Enumerados.pathArquivo.Configuracao)

        If Not String.IsNullOrEmpty(Configuracao.URLWebService) Then
            ' If the assignment throws, the error is swallowed and WS keeps whatever URL it
            ' already had.
            Try

                WS.Url = Configuracao.URLWebService
            Catch ex As Exception

            End Try
        End If
        ' This is reapplied on every load. It changes only the in-memory copy; the file keeps its
        ' stored value until SalvaConfiguracao writes it.
        If Configuracao.ObrigarPreVendaFaturamento Then Configuracao.InclusaoProdutoVenda = "M"
    End Sub

    Public Sub SalvaConfiguracao(obj As Entidades.Configuracoes)
        ' Writes the object passed in, not Configuracao. The in-memory settings therefore stay as
        ' they were until CarregaConfiguracoes runs again.
        Entidades.Serializacao(Of Entidades.Configuracoes).Serialize(obj, Entidades.Enumerados.pathArquivo.Configuracao)
    End Sub

    Public Function MostraCombo(ByVal Combo As ComboBox, ByVal Valor As String, Optional ByVal SelectedValue As Boolean = True) As String
        Dim i As Integer
        MostraCombo = ""

        ' Procura o valor para deixar selecionado
        For i = 0 To Combo.Items.Count - 1
            ' Selection works by stepping SelectedIndex from 0 upward, and each assignment raises
            ' the combo's selection-change events. With no match the last item stays selected; an
            ' empty combo is left untouched. The returned string is always empty.
            Combo.SelectedIndex = i
            If SelectedValue Then
                If Combo.SelectedValue = Valor Then Exit For
            Else
                If Combo.SelectedItem = Valor Then Exit For
            End If
        Next

    End Function

    ' Retorno String, se o Objeto tiver nulo retorna Vazio
    Public Function RetornaBranco(ByVal Valor As Object) As String

        ' Any runtime error jumps to Falha and yields "". A numeric 0 compares equal to "0" under
        ' late binding, so it returns "" as well, and so do "null" and "NULL".
        On Error GoTo Falha

        If IsDBNull(Valor) = True Then Return ""

        If Valor = "0" Or UCase(Valor) = "NULL" Then Return ""

        Return Valor

Falha:  ' Se ocorrer algum erro
        Return ""

    End Function

    ' Retorno Decimal, se o Objeto tiver nulo retorna Zero
    Public Function RetornaZero(ByVal Valor As Object) As Decimal

        ' Text that cannot be compared with 0, such as "NULL" or "abc", raises an error at the
        ' comparison, and Falha then returns 0.
        On Error GoTo Falha

        If IsDBNull(Valor) = True Then Return 0
        If Valor = 0 Or UCase(Valor) = "NULL" Then Return 0
        Return Valor

Falha:  ' Se ocorrer algum erro
        Return 0
    End Function

    Public Sub DesabilitaForm(form As Form)
        form.Enabled = False
    End Sub

    Public Sub HabilitaForm(form As Form)
        form.Enabled = True
    End Sub

    Public Sub AdicionaArrayList(ByRef ArrayDestino As ArrayList, ArrayOrigem As ArrayList)
        Dim i As Integer
        For i = 0 To ArrayOrigem.Count - 1
            ' Each source element goes through the single-item overload in order. The destination
            ' list is changed in place.
            AdicionaArrayList(ArrayDestino, ArrayOrigem(i))
        Next
    End Sub

    ' Adiciona uma String dentro de um ArrayList
    ' Primeiro parâmetro vai o ArrayList
    ' Segundo parâmetro string a ser adicionada
    Public Sub AdicionaArrayList(ByRef ArrayDestino As ArrayList, ByVal Str As String)
        ArrayDestino.Add(Str)
    End Sub

    Public Function ValidaCampoDecimal(ByVal Valor As Decimal, Optional ByVal CasasDescimais As Integer = 2, Optional ByVal SeparadorDecimal As Char = "."c) As Object
        ' Zero comes back as the Integer 0; every other value comes back as a String built with
        ' SeparadorDecimal, whatever the current culture.
        If Valor = 0 Then
            Return 0
        Else
            ' Example: 12.5 with 2 places gives Inteiro 12 and Fracao 0.5. "0.5" splits into "0"
            ' and "5", "5" is padded to "50", and the result is "12.50". A value of 3 takes the
            ' Else branch and gives "3.00".
            Valor = Math.Round(Valor, CasasDescimais)
            Dim Inteiro As Decimal = Math.Truncate(Valor)
            Dim Fracao As Decimal = Valor - Inteiro
            Dim Retorno As String = String.Empty
            If Fracao > 0 Then
                ' Fracao.ToString follows the current culture, so the split is tried on "." first
                ' and then on ",".
                Dim Partes As String() = Fracao.ToString.Split("."c)
                If Partes.Length = 1 Then Partes = Fracao.ToString.Split(","c)
                Dim Decimais As String = Partes(1)
                If Decimais.Length < CasasDescimais Then Decimais = Partes(1).PadRight(CasasDescimais, "0"c)
                Retorno = String.Format("{0}{1}{2}", Inteiro, SeparadorDecimal, Decimais)
            Else
                Dim Zeros As String = "0".PadLeft(CasasDescimais, "0"c)
                Retorno = String.Format("{0}{1}{2}", Inteiro, SeparadorDecimal, Zeros)
            End If
            Return Retorno
        End If
    End Function

    Public Function FormataValor(ByVal Valor As Decimal, Optional ByVal SegueConfigurador As Boolean = False) As String
        ' Format applies the pattern with the current culture's group and decimal separators.
        Return Format(Valor, FormatoValor(SegueConfigurador))
    End Function

    Public Function FormatoValor(Optional ByVal SegueConfigurador As Boolean = False) As String
        ' The default is two decimals. With SegueConfigurador, a CasasDecimaisTotalItem from 1 to
        ' 8 selects that many decimals; 0 or any other value keeps two. Example: 3 makes 1234.5
        ' print as 1,234.500 under an en-US style culture.
        Dim Formato As String = "###,##0.00"
        If SegueConfigurador Then
            If Configuracao.CasasDecimaisTotalItem <> 0 Then
                Select Case Configuracao.CasasDecimaisTotalItem
                    Case 1
                        Formato = "###,##0.0"
                    Case 2
                        Formato = "###,##0.00"
                    Case 3
                        Formato = "###,##0.000"
                    Case 4
                        Formato = "###,##0.0000"
                    Case 5
                        Formato = "###,##0.00000"
                    Case 6
                        Formato = "###,##0.000000"
                    Case 7
                        Formato = "###,##0.0000000"
                    Case 8
                        Formato = "###,##0.00000000"
                End Select
            End If
        End If
        Return Formato
    End Function

    Public Function SomenteNumeros(ByVal Str As String) As String
        Dim Retorno As String = String.Empty
        Dim i As Integer
        For i = 0 To Str.Length - 1
            ' Char.IsNumber also accepts Unicode numeric characters beyond 0-9. Example: "a1-2b"
            ' gives "12". A Nothing argument throws at Str.Length.
            Retorno &= Convert.ToString(IIf(Char.IsNumber(Str(i)), Str(i), String.Empty))
        Next
        Return Retorno
    End Function

    ' Retire os zeros a esquerda caso o primeiro caracter dele seja zero
    ' Retorna em String
    Public Function TiraZerosEsquerda(ByVal Valor As String) As String

        Dim i As Integer

        ' Example: "00120" stops the loop at i = 3, and Mid$ returns "120". An all-zero "000" runs
        ' i to 4 and returns "". An empty string fails the test and is returned unchanged.
        If Mid$(Valor, 1, 1) = "0" Then
            For i = 1 To Len(Valor)
                If Mid$(Valor, i, 1) <> "0" Then Exit For
            Next
            Return Mid$(Valor, i, Len(Valor))
        End If

        Return Valor

    End Function

    ' Retorna a string com o ponto substituindo a vírgula. SEMPRE PONTO
    ' Pra gravar no SQL Server não pode ter vírgula, tem que ter ponto. SEMPRE.
    Public Function Ponto(ByVal Valor As String) As String
        Return modiDB.Ponto(Valor)
    End Function

    Public Function RetornaProdutosLotes(ByVal CodProdutos As Integer) As DataTable
        Dim DtsLote As New DataSet
        If Configuracao.Rede = Entidades.Enumerados.TipoRede.Servidor Then

            If DtsLote IsNot Nothing Then
                If DtsLote.Tables.Count > 0 Then
                    DtsLote.Tables(0).DefaultView.Sort = "Lote"
                    Return DtsLote.Tables(0)
                Else
                    Return Nothing

                End If
            Else
                Return Nothing
            End If

        End If

        Return Nothing

    End Function
    Public Function RetornaGrupos() As DataTable
        Dim dts As New DataSet

        If Configuracao.Rede = Entidades.Enumerados.TipoRede.Servidor Then
            ' In Servidor mode there is no Try here, so an exception from the service reaches the
            ' caller.
            dts = WS.RetornaGrupos

        Else

            Try

                ' isnull turns top-level groups into parent 0. The descending sort therefore lists
                ' groups with the highest parent codes first and top-level groups last, each set
                ' ordered by Cod.
                Dim sql = "Select Cod, isnull(CodGrupoPai,0) as CodGrupoPai "
                sql &= " From TAB_ProdutosGrupos "
                sql &= " Order By CodGrupoPai Desc, Cod "

                dts = modiDB.ConsultaSQLDataSet(sql)
            Catch ex As Exception
                ' A failed local query is reported as Nothing, just like an empty result.
                dts = Nothing
            End Try
        End If

        If dts IsNot Nothing Then
            If dts.Tables.Count > 0 Then
                ' Only the first table is returned.
                Return dts.Tables(0)
            Else
                Return Nothing

            End If
        Else
            Return Nothing
        End If


    End Function

    ''' <summary>
    ''' Stock available to sell. The remote branch returns the service figure minus the items
    ''' already in the current sale, read from the local sale file. The local branch subtracts those
    ''' items and also emitted, non-integrated pre-sales for this company. With a lot, the sale
    ''' total counts the quantities of the product's items of that grade plus those of that lot.
    ''' </summary>
    Public Function RetornaEstoque(CodEmpresas As Integer, CodProdutos As Integer, Optional Lote As String = "") As Decimal
        Dim itens As New List(Of Entidades.ItemVenda)
        ' The current sale's items come from the local ItemVenda file, so quantities not yet saved
        ' anywhere still count against stock.
        Entidades.Serializacao(Of Entidades.ItemVenda).Deserialize(itens, Entidades.Enumerados.pathArquivo.ItemVenda)
        Dim QtdeItems As Decimal = 0

        If Lote = "" Then
            QtdeItems = (From it In itens Where it.CodProdutos = CodProdutos Select it.Quantidade).Sum
        Else
            ' The grade code is compared as text with Lote. Example: product 5 has an item of
            ' grade "A" with quantity 2 whose lots hold A:1 and B:3. Asking for lot "A" gives 2 +
            ' 1 = 3.
            QtdeItems = (From it In itens Where it.CodProdutos = CodProdutos AndAlso CStr(it.CodProdutosGradeTipo) = Lote Select it.Quantidade).Sum

            QtdeItems += (From it In itens Where it.CodProdutos = CodProdutos).
                          SelectMany(Function(x) x.Lotes).
                          Where(Function(x) x.Lote = Lote).Sum(Function(x) x.Quantidade)


        End If

        If Configuracao.Rede = Entidades.Enumerados.TipoRede.Servidor Then
            ' Nothing stops the result from going below zero when the sale holds more than the
            ' service reports.
            Return (WS.RetornaEstoque(CodEmpresas, CodProdutos, Lote)) - QtdeItems
        Else
            Dim CodPreVenda As Integer = 0

            Dim Venda As New Entidades.Venda
            ' The current sale's Cod is excluded from the pre-sale sum below. Its items are
            ' already in QtdeItems and would otherwise be subtracted twice.
            Entidades.Serializacao(Of Entidades.Venda).Deserialize(Venda, Entidades.Enumerados.pathArquivo.Venda)
            If Venda IsNot Nothing Then CodPreVenda = Venda.Cod

            ' Sums every stock row for the product and company. Single quotes in Lote are doubled
            ' before being placed in the text.
            Dim sql As String = "select sum(isnull(est.EstoqueAtual,0)) EstoqueAtual " &
                        "From TAB_ProdutosEstoque est where est.codProdutos = " & CodProdutos & " and est.CodEmpresas = " & CodEmpresas
            If Lote <> "" Then
                sql += " and est.Lote = '" & Lote.Replace("'", "''") & "'"
            End If

            ' RetornaZero turns a null SUM, when there are no rows, into 0.
            Dim EstoqueAtual As Decimal = RetornaZero(PegaCampo("TAB_ProdutosEstoque", "EstoqueAtual", 0, sql, "Cod"))

            ' Only emitted, not-yet-integrated pre-sales are reserved. In the lot branch the
            ' quantities come from the lot rows, not the item rows.
            If Lote = "" Then
                sql = "select sum(it.quantidade) quantidade " & Environment.NewLine
                sql += " from tab_prevenda p " & Environment.NewLine
                sql += " INNER JOIN TAB_PreVendaItens it on p.cod = it.codPreVenda " & Environment.NewLine
                sql += " where p.Integrado = 0 and p.emitido = 1 and it.codProdutos = " & CodProdutos & " and p.codEmpresas = " & CodEmpresas
                If CodPreVenda > 0 Then
                    sql += " and p.cod <>" & CodPreVenda
                End If
            Else
                sql = "select sum(lt.quantidade) quantidade " & Environment.NewLine
                sql += " from tab_prevenda p " & Environment.NewLine
                sql += " INNER JOIN TAB_PreVendaItens it on p.cod = it.codPreVenda " & Environment.NewLine
                sql += " INNER JOIN TAB_PreVendaItensLote lt on it.cod = lt.CodPreVendaItens  " & Environment.NewLine
                sql += " where p.Integrado = 0 And p.emitido = 1 And it.codProdutos = " & CodProdutos & " And p.codEmpresas = " & CodEmpresas & " and lt.Lote = '" & Lote.Replace("'", "''") & "'"
                If CodPreVenda > 0 Then
                    sql += " and p.cod <>" & CodPreVenda
                End If
            End If

            Dim PreVenda As Decimal = RetornaZero(PegaCampo("TAB_PreVendaItens", "quantidade", 0, sql, "Cod"))
            ' Example: EstoqueAtual 10, PreVenda 3 and QtdeItems 2 return 5.
            Return EstoqueAtual - PreVenda - QtdeItems
        End If

    End Function

    Public Function RetornaProdutosKit(codProdutos As Integer, codTabelaPreco As Integer, quantidade As Decimal, ByRef dtProdutosKit As DataTable) As String
        ' Cleared first, so it stays Nothing outside Servidor mode or when the service returns no
        ' table. Those cases still return an empty string.
        dtProdutosKit = Nothing
        If Configuracao.Rede = Entidades.Enumerados.TipoRede.Servidor Then
            Dim Dts As New DataSet
            Dts = WS.RetornaProdutosKit(codProdutos, codTabelaPreco, quantidade)
            If Dts IsNot Nothing Then
                If Dts.Tables.Count > 0 Then
                    If Dts.Tables(0) IsNot Nothing AndAlso Dts.Tables(0).Rows.Count > 0 Then
                        ' The service reports a failure in the first row's ErroRetornarProdutos
                        ' column. A non-blank value returns "Erro:" plus that text and leaves
                        ' dtProdutosKit as Nothing.
                        Dim erro As String = Dts.Tables(0).Rows(0)("ErroRetornarProdutos")
                        If Not String.IsNullOrWhiteSpace(erro) Then
                            Return "Erro:" & erro
                        End If
                    End If
                    ' Also reached when the first table has no rows, so callers can receive an
                    ' empty table with an empty result string.
                    dtProdutosKit = Dts.Tables(0)
                End If
            End If
        End If
        Return String.Empty
    End Function
End Class
