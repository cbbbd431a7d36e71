Imports Jalritor.Util
Imports Jalritor.Util.Data
Imports Jalritor.Util.Forms
Imports Jalritor.ERP.PDV.Entidades
Imports Jalritor.Util.UI
Imports System.Windows.Forms
Partial Public Class MOD_PDV

    ''' <summary>
    ''' Lists active price types for the combo. When a company is configured, they are filtered by
    ''' company. Any price type tied to the logged user, directly or through one of the user's
    ''' groups, is left out. CarregaCombo runs the query itself because no table is passed, and no
    ''' blank item is added.
    ''' </summary>
    Public Sub CarregaComboTabelasPrecos(cmbCombo As ComboBox)
        Dim _sql As String
        _sql = "  Select ppt.Cod, "
        _sql = _sql + " ppt.Descricao "
        _sql = _sql + " From TAB_ProdutosPrecosTipos ppt "
        _sql = _sql + " LEFT JOIN TAB_ProdutosPrecosTiposEmpresas pte on pte.CodProdutosPrecosTipos = ppt.cod "
        _sql = _sql + " Where isnull(ppt.Inativo, 0) = 0 "
        ' With no company configured, the company filter is dropped, so price types linked to any
        ' company are listed.
        If Configuracao.CodEmpresas > 0 Then
            ' A price type with no company link, or one linked to company 0, reads as 0 after
            ' isnull and is offered to every company; otherwise its company must equal the
            ' configured one.
            _sql = _sql + " And (isnull(pte.codEmpresas, 0) = 0 or isnull(pte.codEmpresas, 0) in (" & Configuracao.CodEmpresas & ")) "
        End If
        ' The sub-select collects the price types listed for the logged user or for any group the
        ' user belongs to. The outer join lets a row that names only a user still match through
        ' up.CodUsuarios.
        _sql = _sql + " And ppt.Cod not in (Select up.CodProdutosPrecosTipos "
        _sql = _sql + "                     From TAB_UsuariosProdutosPrecosTipos up "
        _sql = _sql + "                     Left Outer Join TAB_UsuariosGruposUsuarios ug on ug.CodUsuariosGrupos = up.CodUsuariosGrupos "
        _sql = _sql + "                     Where (up.CodUsuarios = " & Configuracao.CodUsuarioLogado & " Or "
        _sql = _sql + "                            ug.CodUsuarios= " & Configuracao.CodUsuarioLogado & ")) "
        _sql = _sql + " Order By Descricao "

        CarregaCombo(cmbCombo, "", "Cod", "Descricao", _sql)

    End Sub

    ''' <summary>
    ''' Returns an empty string on success, or "Erro: " plus the error text. Without ConsultaSQL it
    ''' builds a plain select from Tabela, ordered by the description field. Without dt it runs the
    ''' query through PegaDataSetWS and uses the first table. When a table is passed, no query runs
    ''' and ConsultaSQL is ignored, as with MontaComboIntegracoesPOS.
    ''' </summary>
    Function CarregaCombo(cmbCombo As ComboBox, Tabela As String, Optional CampoCodigo As String = "Cod", Optional CampoDescricao As String = "Descricao", Optional ConsultaSQL As String = "", Optional dt As DataTable = Nothing, Optional Branco As Boolean = False) As String

        CarregaCombo = ""
        Dim _Consulta As String

        ' Any runtime error below jumps to L0 and comes back as a returned message instead of an
        ' exception, so a caller that discards the result, such as CarregaComboTabelasPrecos,
        ' never sees the failure.
        On Error GoTo L0
        If ConsultaSQL = "" Then

            _Consulta = "Select " & CampoCodigo & "," & CampoDescricao & " from " & Tabela & " order by " & CampoDescricao
        Else
            _Consulta = ConsultaSQL
        End If
        If dt Is Nothing Then
            Dim dsCombo As DataSet = PegaDataSetWS(_Consulta)
            dt = New DataTable
            dt = dsCombo.Tables(0)
        End If

        If Not (dt Is Nothing) Then
            ' The blank row is appended at the end of the table that was passed in, so the
            ' caller's own DataTable gains a row. It is filled by position, so the first column
            ' must accept 0 and the second an empty string.
            If Branco Then
                Dim novaLinha As DataRow
                novaLinha = dt.NewRow

                'Inserir um item vazio.
                novaLinha.Item(0) = 0
                novaLinha.Item(1) = ""

                dt.Rows.Add(novaLinha)

            End If
        End If

        cmbCombo.DisplayMember = CampoDescricao
        cmbCombo.ValueMember = CampoCodigo
        ' The flag is raised only while DataSource is assigned, because binding changes the
        ' selection, and it is lowered right after. If binding throws, L0 returns with the flag
        ' still set.
        IgnoreSelectedIndexChanged = True
        cmbCombo.DataSource = dt
        IgnoreSelectedIndexChanged = False

        If Branco Then
            ' Called with 0, the code given to the blank row added above.
            Call MostraCombo(cmbCombo, 0, True)
        End If

        Exit Function
L0:
        Return "Erro: " & Err.Description
    End Function

    ''' <summary>
    ''' In standalone mode the grade stock comes from the web service. Otherwise the local query
    ''' lists grade cells with positive stock for the product and company, ordered by column and
    ''' then row. Each label gets a stock suffix, and the rows become value/text items whose value
    ''' is the lot and whose text is the grade label. Errors return "Erro: " plus the description
    ''' through L0.
    ''' </summary>
    Public Function CarregaComboProdutosGrade(cmbCombo As ComboBoxAutoComplete, CodEmpresa As Integer, CodProduto As Integer, Optional Branco As Boolean = True) As String

        CarregaComboProdutosGrade = ""
        Dim _Consulta As String

        On Error GoTo L0

        ' The old binding is dropped only when the combo already has items, before the new list is
        ' built.
        If cmbCombo.Items.Count > 0 Then
            cmbCombo.DataSource = Nothing
        End If

        Dim dsCombo As DataSet
        If Configuracao.Rede = Entidades.Enumerados.TipoRede.Servidor Then
            dsCombo = WS.RetornaProdutosEstoqueGrade(CodEmpresa, CodProduto)
        Else

            ' The alias "lote" is read later as "Lote"; DataTable column lookup by name ignores
            ' case, so both refer to the same column.
            _Consulta = " Select distinct gt.Cod as lote, gt.Linha + ' / ' + gt.Coluna as Grade, "
            _Consulta = _Consulta + " isnull(lt.estoqueatual,0) as Estoque, "
            ' Locally the available stock is always 0. It is never displayed, because the " Disp:"
            ' part is added only in standalone mode.
            _Consulta = _Consulta + " 0 as EstoqueDisponivel, "
            _Consulta = _Consulta + " gt.OrdemLinha, "
            _Consulta = _Consulta + " gt.OrdemColuna "
            _Consulta = _Consulta + " From TAB_ProdutosGradeTipo gt "
            _Consulta = _Consulta + " Inner join TAB_ProdutosEstoque lt on lt.codprodutos = " & CodProduto
            _Consulta = _Consulta + "                                  And lt.codEmpresas = " & CodEmpresa
            _Consulta = _Consulta + "                                  And lt.Lote = gt.Cod "
            _Consulta = _Consulta + " Where isnull(lt.estoqueatual,0) > 0 "

            _Consulta = _Consulta + " Order BY gt.OrdemColuna, gt.OrdemLinha asc "

            dsCombo = PegaDataSetWS(_Consulta)

        End If

        Dim dt As New DataTable
        dt = dsCombo.Tables(0)
        Dim i As Integer

        If Not (dt Is Nothing) Then
            If dt.Rows.Count > 0 Then
                For i = 0 To dt.Rows.Count - 1
                    ' IIf evaluates both branches, so the EstoqueDisponivel column must exist even
                    ' outside standalone mode; the local query supplies it as 0 for that reason.
                    ' Example: grade "P / Azul" becomes "P / Azul [Qtd: " plus the formatted
                    ' stock, then "]" locally.
                    dt.Rows(i).Item("Grade") = _
                        dt.Rows(i).Item("Grade") &
                        " [Qtd: " & Evvavex.Util.FormatHelper.Valor(dt.Rows(i).Item("Estoque").ToString(), 2, 2) &
                        IIf(Configuracao.Rede = Entidades.Enumerados.TipoRede.Servidor, " Disp: " & Evvavex.Util.FormatHelper.Valor(dt.Rows(i).Item("EstoqueDisponivel").ToString(), 2, 2), "") &
                        "]"
                Next


            End If
        End If

        Dim lista As List(Of ComboBoxAutoCompleteItem) = New List(Of ComboBoxAutoCompleteItem)
        For Each linha As DataRow In dt.Rows
            lista.Add(New ComboBoxAutoCompleteItem(RetornaZero(linha.Item("Lote")), RetornaBranco(linha.Item("Grade"))))
        Next

        ComboBoxAutoCompleteHelper.MontaCombo(cmbCombo, lista, Branco, "Value", "Text")

        AjustaAlturaComboBox(cmbCombo)

        Exit Function
L0:
        Return "Erro: " & Err.Description
    End Function

    ''' <summary>
    ''' Same flow as CarregaComboProdutosGrade, but it uses Try/Catch and a plain ComboBox bound to
    ''' the DataTable. That binding yields DataRowView items, which AjustaLarguraDropDownComboBox
    ''' requires. It returns an empty string on success and "Erro: " plus the message on any
    ''' exception.
    ''' </summary>
    Function CarregaComboProdutosLote(cmbCombo As ComboBox, CodEmpresa As Integer, CodProduto As Integer, Optional Branco As Boolean = False) As String
        Try
            Dim _Consulta As String
            If cmbCombo.Items.Count > 0 Then
                cmbCombo.DataSource = Nothing
            End If

            Dim dsCombo As DataSet
            If Configuracao.Rede = Entidades.Enumerados.TipoRede.Servidor Then
                dsCombo = WS.RetornaProdutosLotes(CodProduto, CodEmpresa)
            Else
                ' Lots with no detail row or no validity show only the lot code; otherwise the
                ' label is the lot followed by " [Val.:" and the date in dd/mm/yyyy form (style
                ' 103), then "]".
                _Consulta = " Select distinct Case isnull(l.validade,'') "
                _Consulta = _Consulta + "                When '' then est.Lote "
                _Consulta = _Consulta + "                Else est.Lote + ' [Val.:' + convert(varchar(10),l.Validade,103) + ']' End DescricaoLote, "
                _Consulta = _Consulta + " est.Lote as Lote, "
                _Consulta = _Consulta + " est.EstoqueAtual "
                _Consulta = _Consulta + " From tab_ProdutosEstoque est "
                _Consulta = _Consulta + " Left Outer Join TAB_ProdutosLotesDetalhes l on l.Lote = est.Lote and l.CodProdutos = est.CodProdutos "
                _Consulta = _Consulta + " Where est.CodProdutos = " & CodProduto
                _Consulta = _Consulta + " And est.codEmpresas = " & CodEmpresa
                _Consulta = _Consulta + " "
                ' Only lots with positive stock in the given company are offered.
                _Consulta = _Consulta + " And isnull(est.estoqueatual,0) > 0 "
                _Consulta = _Consulta + " Order by est.Lote "

                dsCombo = PegaDataSetWS(_Consulta)
            End If


            Dim dt As New DataTable
            dt = dsCombo.Tables(0)

            If Not (dt Is Nothing) Then
                ' Here the blank row is filled by column name, not position, because the query's
                ' first column is DescricaoLote, not the code.
                If Branco Then
                    Dim novaLinha As DataRow
                    novaLinha = dt.NewRow()

                    'Inserir um item vazio.
                    novaLinha.Item("Lote") = 0
                    novaLinha.Item("DescricaoLote") = ""

                    dt.Rows.Add(novaLinha)
                End If
            End If

            cmbCombo.DisplayMember = "DescricaoLote"
            cmbCombo.ValueMember = "Lote"
            cmbCombo.DataSource = dt
            If Branco Then
                Call MostraCombo(cmbCombo, 0, True)
            End If

            AjustaAlturaComboBox(cmbCombo)

            AjustaLarguraDropDownComboBox(cmbCombo)

            Return String.Empty

        Catch ex As Exception
            Return String.Format("Erro: {0}", ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Lists installed printers with codes 1, 2, 3... in enumeration order, leaving 0 for the blank
    ''' row CarregaCombo adds. The codes are positions, so they shift when printers are added or
    ''' removed; only the name in Descricao identifies a printer.
    ''' </summary>
    Sub CarregaComboImpressoras(cmbCombo As ComboBox)
        Dim dt As New DataTable

        dt.Columns.Add("Cod", GetType(Integer))
        dt.Columns.Add("Descricao", GetType(String))

        Dim novaLinha As DataRow
        Dim I As Integer = 1

        For Each impressora As String In System.Drawing.Printing.PrinterSettings.InstalledPrinters
            novaLinha = dt.NewRow
            novaLinha.Item(0) = I

            novaLinha.Item(1) = impressora

            dt.Rows.Add(novaLinha)

            I = I + 1
        Next

        Call CarregaCombo(cmbCombo, "", "Cod", "Descricao", "", dt, True)

    End Sub

    ''' <summary>
    ''' Builds a two-column string table from the SAT model enumeration's key/value pairs and binds
    ''' it through ComboBoxHelper with no blank item.
    ''' </summary>
    Sub CarregaComboModeloSat(cmbCombo As ComboBox)
        Dim modelos As IDictionary(Of String, String) = Evvavex.Util.EnumHelper.RetornaListaDoEnumerado(Of SAT.ModeloSat)(True)

        Dim dt As New DataTable()

        Dim colunaCod As New DataColumn("Cod")
        colunaCod.DataType = Type.GetType("System.String")
        Dim colunaDesc As New DataColumn("Descricao")
        colunaDesc.DataType = Type.GetType("System.String")

        dt.Columns.Add(colunaCod)
        dt.Columns.Add(colunaDesc)

        For Each kvp As KeyValuePair(Of String, String) In modelos
            dt.Rows.Add(kvp.Key, kvp.Value)
        Next

        ComboBoxHelper.MontaCombo(cmbCombo,
                                dt, False,
                                "Cod",
                                "Descricao")
    End Sub

    ''' <summary>
    ''' Offers two fixed layouts, 0 for A4 and 1 for 80mm, passed as a ready table so CarregaCombo
    ''' runs no query and appends its blank row.
    ''' </summary>
    Sub CarregaComboLayoutCarne(cmbCombo As ComboBox)

        Dim dt As New DataTable

        dt.Columns.Add("Cod", GetType(Integer))
        dt.Columns.Add("Descricao", GetType(String))

        Dim novaLinha As DataRow

        novaLinha = dt.NewRow()
        novaLinha.Item(0) = 0
        novaLinha.Item(1) = "A4"
        dt.Rows.Add(novaLinha)

        novaLinha = dt.NewRow()
        novaLinha.Item(0) = 1
        novaLinha.Item(1) = "80mm"
        dt.Rows.Add(novaLinha)

        Call CarregaCombo(cmbCombo, "", "Cod", "Descricao", "", dt, True)

    End Sub

    ''' <summary>
    ''' In standalone mode the sellers come from the web service. Otherwise it queries the local
    ''' database, and any exception makes the result Nothing, so callers must check before reading
    ''' tables.
    ''' </summary>
    Public Function RetornaVendedores() As DataSet
        Dim ds As New DataSet
        If Configuracao.Rede = Entidades.Enumerados.TipoRede.Servidor Then
            ds = WS.RetornaVendedores()
        Else
            Dim _sql As String
            Try
                _sql = " Select Cod, "
                _sql = _sql & " Descricao, "
                ' Every row carries the same FuncionarioPadrao: the employee linked to the logged
                ' user, or 0 when the user has none.
                _sql = _sql & " isnull((Select us.CodFuncionarios "
                _sql = _sql & "        From Tab_Usuarios us "
                _sql = _sql & "        Where us.Cod = " & Configuracao.CodUsuarioLogado & "), 0) "
                _sql = _sql & " As FuncionarioPadrao "
                _sql = _sql & " FROM Tab_Funcionarios "
                ' Only active employees not flagged as non-sellers are listed; employees with no
                ' company (0 or null) appear for every company.
                _sql = _sql & " Where ativo = 1 And isnull(NaoRealizaVendas, 0) = 0" & " And isnull(CodEmpresas, 0) In (0, " & Configuracao.CodEmpresas & ") "
                ds = modiDB.ConsultaSQLDataSet(_sql)
            Catch ex As Exception
                ds = Nothing
            End Try
        End If

        Return ds
    End Function

    ''' <summary>
    ''' Returns True only when the typed password equals the stored one and the stored one is not
    ''' empty. An employee with no stored password can never be confirmed, and an empty typed
    ''' password fails before any lookup.
    ''' </summary>
    Public Function VerificaOperador(codFuncionarios As Integer, Senha As String, Conectado As Boolean) As Boolean
        If String.IsNullOrEmpty(Senha) Then
            Return False
        Else
            Dim lSenha As String = ""

            If Configuracao.Rede = Entidades.Enumerados.TipoRede.Servidor Then
                lSenha = WS.RetornaSenhaFuncionario(codFuncionarios)
            Else
                lSenha = PegaCampo("TAB_Funcionarios", "Senha", codFuncionarios, "", "Cod")
            End If

            If Senha = lSenha And lSenha <> "" Then
                Return True
            Else
                Return False
            End If
        End If
    End Function

    ''' <summary>
    ''' Reads the current number for the company and series. Single quotes in Serie are doubled so
    ''' the value stays one SQL literal, and isnull makes a null number read as 0.
    ''' </summary>
    Public Function PegaNumeroNotaOffLine(CodEmpresas As Integer, Serie As String) As Integer
        Return Convert.ToInt32(RetornaZero(PegaCampo("TAB_ConfiguradorNumeracoes", "Numero", 0, "Select isnull(Numero,0) As Numero from  TAB_ConfiguradorNumeracoes where codEmpresas = " & CodEmpresas & " And Serie = '" & Replace(Serie, "'", "''") & "'", "Cod")))
    End Function

    ''' <summary>
    ''' A positive Numero is stored as given; otherwise the next number is the stored one plus 1,
    ''' e.g. stored 41 and Numero 0 give 42. The existing row's Cod for the same company and series
    ''' is looked up, and lInclusao is True exactly when such a row exists. Both values go to
    ''' GravaDados.
    ''' </summary>
    Function GravaNumeroNota(CodEmpresas As Integer, Serie As String, Numero As Integer) As String
        Dim lNumero As Integer
        Dim lInclusao As Boolean = False
        Dim lCod As Integer = 0

        Dim lcampos As New ArrayList
        Dim lValores As New ArrayList

        If Numero > 0 Then
            lNumero = Numero
        Else
            lNumero = PegaNumeroNotaOffLine(CodEmpresas, Serie) + 1
        End If

        lCod = Val(PegaCampo("TAB_ConfiguradorNumeracoes", "Cod", 0, "Select cod from  TAB_ConfiguradorNumeracoes where codEmpresas = " & CodEmpresas & " and Serie = '" & Replace(Serie, "'", "''") & "'", "Cod"))

        If lCod > 0 Then
            lInclusao = True

        End If

        lcampos.Add("CodEmpresas")
        lValores.Add(CodEmpresas)

        lcampos.Add("Serie")
        lValores.Add(Serie)

        lcampos.Add("Numero")
        lValores.Add(lNumero)

        Mensagem = modiDB.GravaDados("TAB_ConfiguradorNumeracoes", lInclusao, lCod, "", True, lcampos, lValores, "Cod", False, False, "", Nothing)

        If InStr(Mensagem, "Erro: ") Then
            Return Mensagem
        End If

        Return Mensagem

    End Function

    ''' <summary>
    ''' Flattens the sale items' lots into rows of item, lot and quantity; an item with lots A (2)
    ''' and B (3) gives two rows, and items without lots give none. Each item's Lotes list must not
    ''' be Nothing.
    ''' </summary>
    Public Function ConvertTabelaLotes(ItensVenda As List(Of Entidades.ItemVenda)) As DataTable
        Dim resultado = New DataTable()
        resultado.Columns.Add("Item", GetType(Integer))
        resultado.Columns.Add("Lote", GetType(String))
        resultado.Columns.Add("Quantidade", GetType(Decimal))

        Dim linha As DataRow

        For Each it As Entidades.ItemVenda In ItensVenda
            If it.Lotes.Count > 0 Then
                For Each lote As Entidades.ItemVendaLotes In it.Lotes
                    linha = resultado.NewRow()
                    linha.Item("Item") = it.Item
                    linha.Item("Lote") = lote.Lote
                    linha.Item("Quantidade") = lote.Quantidade
                    resultado.Rows.Add(linha)
                Next
            End If
        Next

        Return resultado
    End Function


End Class
