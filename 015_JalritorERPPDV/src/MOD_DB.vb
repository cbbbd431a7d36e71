''' <summary>
''' Access to the terminal's local SQL Server database (Rede = 1). The connection comes from
''' Configuracao.xml (ServidorSQL, BaseDados, UsuarioSQL, SenhaSQL); StrSql can be set to reach
''' another database, as formStart does with master. Failures come back as text starting with
''' "Erro: ", which the callers test with VerificaErro or InStr.
''' </summary>
Public Class MOD_DB

    Public Property StrSql As String

    Sub New()
        Dim configuracao As New Entidades.Configuracoes
        Entidades.Serializacao(Of Entidades.Configuracoes).Deserialize(configuracao, Entidades.Enumerados.pathArquivo.Configuracao)
        StrSql = String.Format("Persist Security Info=False;User ID={0};Password={1};Initial Catalog={2};Data Source={3};Connection TimeOut=200", configuracao.UsuarioSQL, configuracao.SenhaSQL, configuracao.BaseDados, configuracao.ServidorSQL)
    End Sub

    Public Function GeraTabela(ByVal sql As String, Optional ByVal tabela As String = "tab") As DataTable
        Dim dt As New DataTable(tabela)
        Using conexao As New SqlClient.SqlConnection(StrSql)
            conexao.Open()
            Using da As New SqlClient.SqlDataAdapter(New SqlClient.SqlCommand(sql, conexao) With {.CommandTimeout = 9999})
                da.Fill(dt)
            End Using
        End Using
        Return dt
    End Function

    Public Function ConsultaSQLDataSet(ByVal sql As String, ParamArray parametros() As SqlClient.SqlParameter) As DataSet
        Dim ds As New DataSet
        Using conexao As New SqlClient.SqlConnection(StrSql)
            conexao.Open()
            Dim cmd As New SqlClient.SqlCommand(sql, conexao) With {.CommandTimeout = 9999}
            cmd.Parameters.AddRange(parametros)
            Using da As New SqlClient.SqlDataAdapter(cmd)
                da.Fill(ds)
            End Using
        End Using
        Return ds
    End Function

    ''' <summary>
    ''' First row's Campo of Tabela where CampoChave = Chave, or of ConsultaSQL when given; "" when
    ''' there is no row or the value is null.
    ''' </summary>
    Public Function PegaCampo(ByVal Tabela As String, ByVal Campo As String, ByVal Chave As String, Optional ByVal FiltroAdicional As String = "", Optional ByVal ConsultaSQL As String = "", Optional ByVal CampoChave As String = "Cod") As String
        Try
            Using conexao As New SqlClient.SqlConnection(StrSql)
                conexao.Open()
                Dim cmd As New SqlClient.SqlCommand(ConsultaSQL, conexao)
                If ConsultaSQL = "" Then
                    cmd.CommandText = "SELECT " & Campo & " FROM " & Tabela & " " & If(FiltroAdicional <> "", FiltroAdicional, "WHERE " & CampoChave & " = @Chave")
                    cmd.Parameters.AddWithValue("@Chave", Chave)
                End If
                Using leitor As SqlClient.SqlDataReader = cmd.ExecuteReader()
                    If leitor.Read AndAlso Not IsDBNull(leitor(Campo)) Then Return CStr(leitor(Campo))
                End Using
            End Using
            Return ""
        Catch ex As Exception
            Return "Erro: " & ex.Message
        End Try
    End Function

    Public Function ExecutaSQLDBLocal(ByVal sql As String, ParamArray parametros() As SqlClient.SqlParameter) As String
        Try
            Using conexao As New SqlClient.SqlConnection(StrSql)
                conexao.Open()
                Using cmd As New SqlClient.SqlCommand(sql, conexao) With {.CommandTimeout = 999999}
                    cmd.Parameters.AddRange(parametros)
                    cmd.ExecuteNonQuery()
                End Using
            End Using
            Return ""
        Catch ex As Exception
            Return "Erro: " & ex.Message
        End Try
    End Function

    ''' <summary>
    ''' Runs the statements as one batch in one transaction, so a variable declared by
    ''' DeclareVariavelIdentity holds across them. With RetornaValor the first value of the last
    ''' result is returned (the code a closing "Select @var" hands back); otherwise "".
    ''' </summary>
    Public Function VariasEtapasSQL(ByVal SQLs As IEnumerable, ByVal RetornaValor As Boolean) As String
        Dim lote As New Text.StringBuilder
        For Each etapa As Object In SQLs
            If Not IsNothing(etapa) AndAlso Trim(etapa) <> "" Then lote.AppendLine(etapa & ";")
        Next
        Using conexao As New SqlClient.SqlConnection(StrSql)
            conexao.Open()
            Dim transacao As SqlClient.SqlTransaction = conexao.BeginTransaction(IsolationLevel.ReadCommitted)
            Try
                Dim retorno As String = ""
                Using cmd As New SqlClient.SqlCommand(lote.ToString, conexao, transacao) With {.CommandTimeout = 99999}
                    Using leitor As SqlClient.SqlDataReader = cmd.ExecuteReader()
                        Do
                            If leitor.FieldCount > 0 AndAlso leitor.Read Then retorno = Convert.ToString(leitor(0))
                        Loop While leitor.NextResult
                    End Using
                End Using
                transacao.Commit()
                Return If(RetornaValor, retorno, "")
            Catch ex As Exception
                Try
                    transacao.Rollback()
                Catch
                End Try
                Return "Erro: " & ex.Message
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Insert (Atualiza False) or update of Tabela with the columns VetorCampos and the values
    ''' VetorValores ("NULL" writes null). The key: ValorAtualiza when above 0, else NovoCodigo,
    ''' else none with ChaveAutomatica (identity column), whose new value goes into the SQL variable
    ''' VariavelIdentity when named. RetornaSQL returns the statement instead of running it.
    ''' An update uses SQLFiltro when it holds a WHERE, else CodExterno = ValorAtualiza.
    ''' </summary>
    Public Function GravaDados(ByVal Tabela As String, ByVal Atualiza As Boolean, ByVal ValorAtualiza As Integer, ByVal SQLFiltro As String, ByVal RetornaSQL As Boolean, ByVal VetorCampos As ArrayList, ByVal VetorValores As ArrayList, Optional ByVal CodExterno As String = "Cod", Optional ByVal CodigoVerificador As Boolean = False, Optional ByVal ChaveAutomatica As Boolean = False, Optional ByVal VariavelIdentity As String = "", Optional ByVal Transacao As SqlClient.SqlTransaction = Nothing) As String
        Dim campos As New List(Of String)
        Dim valores As New List(Of Object)
        Try
            ' The column types decide how each value is written.
            Dim tipos As New Dictionary(Of String, Type)(StringComparer.OrdinalIgnoreCase)
            For Each coluna As DataColumn In GeraTabela("SELECT * FROM " & Tabela & " WHERE 1 = 0").Columns
                tipos(coluna.ColumnName) = coluna.DataType
            Next
            For i = 0 To VetorCampos.Count - 1
                Dim campo As String = VetorCampos(i)
                If Not tipos.ContainsKey(campo) Then Return "Erro: Campo " & Chr(34) & campo & Chr(34) & " inexistente."
                campos.Add(campo)
                valores.Add(ConverteValor(VetorValores(i), tipos(campo)))
            Next
            If Not Atualiza AndAlso Not ChaveAutomatica AndAlso Not campos.Contains(CodExterno, StringComparer.OrdinalIgnoreCase) Then
                campos.Insert(0, CodExterno)
                valores.Insert(0, If(ValorAtualiza > 0, ValorAtualiza, NovoCodigo(Tabela, CodExterno)))
            End If
        Catch ex As Exception
            Return "Erro: " & ex.Message
        End Try
        If campos.Count = 0 Then Return "Erro: Parametros de gravação vazios ou inválidos. Nada foi executado."

        Dim nomes = campos.Select(Function(c, i) If(RetornaSQL, Literal(valores(i)), "@p" & i)).ToList
        Dim sql As String
        If Atualiza Then
            sql = "UPDATE " & Tabela & " SET " & String.Join(", ", campos.Select(Function(c, i) c & " = " & nomes(i)))
            sql &= If(InStr(SQLFiltro, "WHERE", CompareMethod.Text) > 0, " " & SQLFiltro, " WHERE " & CodExterno & " = " & If(RetornaSQL, CStr(ValorAtualiza), "@Chave"))
        Else
            sql = "INSERT INTO " & Tabela & " (" & String.Join(", ", campos) & ") VALUES (" & String.Join(", ", nomes) & ")"
            If VariavelIdentity <> "" Then sql &= "; SET " & VariavelIdentity & " = SCOPE_IDENTITY()"
        End If
        If RetornaSQL Then Return sql

        Try
            Dim conexao As SqlClient.SqlConnection = If(Transacao Is Nothing, New SqlClient.SqlConnection(StrSql), Transacao.Connection)
            If Transacao Is Nothing Then conexao.Open()
            Try
                Dim cmd As New SqlClient.SqlCommand(sql, conexao, Transacao)
                For i = 0 To valores.Count - 1
                    cmd.Parameters.AddWithValue("@p" & i, If(valores(i), DBNull.Value))
                Next
                If sql.Contains("@Chave") Then cmd.Parameters.AddWithValue("@Chave", ValorAtualiza)
                cmd.ExecuteNonQuery()
            Finally
                If Transacao Is Nothing Then conexao.Close()
            End Try
            Return ""
        Catch ex As Exception
            Return "Erro: " & ex.Message
        End Try
    End Function

    ''' <summary>
    ''' Value as the column takes it: Nothing for "NULL", DBNull or an empty non-text value;
    ''' numbers given as text are read as the callers wrote them (Format, current culture).
    ''' </summary>
    Private Function ConverteValor(ByVal valor As Object, ByVal tipo As Type) As Object
        If IsNothing(valor) OrElse IsDBNull(valor) OrElse UCase(valor.ToString) = "NULL" Then Return Nothing
        If tipo Is GetType(String) Then Return valor.ToString
        ' A batch refers to a row inserted before it through the SQL variable holding its identity
        ' (MOD_Caixa passes "@CodFinanceiroBancosCaixaFechamento" as the till's code).
        If TypeOf valor Is String AndAlso System.Text.RegularExpressions.Regex.IsMatch(valor, "^@\w+$") Then Return New VariavelSql With {.Nome = valor}
        If valor.ToString = "" Then Return If(tipo Is GetType(Decimal), CObj(0D), Nothing)
        If tipo Is GetType(Boolean) Then Return valor.ToString = "1" OrElse UCase(valor.ToString) = "TRUE" OrElse UCase(valor.ToString) = "S"
        If tipo Is GetType(DateTime) Then Return If(TypeOf valor Is DateTime, valor, DateTime.Parse(valor.ToString, New Globalization.CultureInfo("pt-BR")))
        If TypeOf valor Is String Then Return Convert.ChangeType(Decimal.Parse(valor, Globalization.NumberStyles.Number, Globalization.CultureInfo.CurrentCulture), tipo, Globalization.CultureInfo.InvariantCulture)
        Return Convert.ChangeType(valor, tipo, Globalization.CultureInfo.InvariantCulture)
    End Function

    Private Class VariavelSql
        Public Nome As String
    End Class

    Private Function Literal(ByVal valor As Object) As String
        If IsNothing(valor) Then Return "null"
        If TypeOf valor Is VariavelSql Then Return CType(valor, VariavelSql).Nome
        If TypeOf valor Is String Then Return "'" & Replace(valor, "'", "''") & "'"
        If TypeOf valor Is Boolean Then Return If(valor, "1", "0")
        If TypeOf valor Is DateTime Then Return "convert(datetime,'" & CDate(valor).ToString("dd/MM/yyyy HH:mm:ss", Globalization.CultureInfo.InvariantCulture) & "',103)"
        Return Convert.ToString(valor, Globalization.CultureInfo.InvariantCulture)
    End Function

    ''' <summary>
    ''' Next free code of Tabela: the highest Codigo (within FiltroAdicional) plus one.
    ''' </summary>
    Public Function NovoCodigo(ByVal Tabela As String, Optional ByVal Codigo As String = "Cod", Optional ByVal FiltroAdicional As String = "") As Integer
        Dim dt = GeraTabela("SELECT MAX(" & Codigo & ") AS Codigo FROM " & Tabela & " " & FiltroAdicional)
        If dt.Rows.Count = 0 OrElse IsDBNull(dt.Rows(0)(0)) Then Return 1
        Return CInt(dt.Rows(0)(0)) + 1
    End Function

    ''' <summary>
    ''' Reserves the tables for the terminal in TAB_TabelasEmUso (one row per table). A table held by
    ''' another terminal is waited for; a reservation older than TempoEspera seconds is taken over.
    ''' </summary>
    Public Sub UsarTabelas(ByVal Tabelas As ArrayList, ByVal CodTerminal As Integer, Optional ByVal TempoEspera As Integer = 300)
        Dim limite = Now.AddSeconds(TempoEspera)
        Using conexao As New SqlClient.SqlConnection(StrSql)
            conexao.Open()
            For Each tabela As String In Tabelas
                Do
                    Dim cmd As New SqlClient.SqlCommand("DELETE FROM TAB_TabelasEmUso WHERE Tabela = @Tabela AND (CodTerminal = @CodTerminal OR Data < @Vencida); " &
                                              "INSERT INTO TAB_TabelasEmUso (CodTerminal, Tabela, Data) SELECT @CodTerminal, @Tabela, @Data WHERE NOT EXISTS (SELECT 1 FROM TAB_TabelasEmUso WHERE Tabela = @Tabela)", conexao)
                    cmd.Parameters.AddWithValue("@Tabela", tabela)
                    cmd.Parameters.AddWithValue("@CodTerminal", CodTerminal)
                    cmd.Parameters.AddWithValue("@Data", Now)
                    cmd.Parameters.AddWithValue("@Vencida", Now.AddSeconds(-TempoEspera))
                    If cmd.ExecuteNonQuery() > 0 AndAlso EmUsoPor(conexao, tabela) = CodTerminal Then Exit Do
                    If Now > limite Then Exit Do
                    Threading.Thread.Sleep(500)
                Loop
            Next
        End Using
    End Sub

    Private Function EmUsoPor(ByVal conexao As SqlClient.SqlConnection, ByVal tabela As String) As Integer
        Dim cmd As New SqlClient.SqlCommand("SELECT CodTerminal FROM TAB_TabelasEmUso WHERE Tabela = @Tabela", conexao)
        cmd.Parameters.AddWithValue("@Tabela", tabela)
        Return Convert.ToInt32(cmd.ExecuteScalar)
    End Function

    Public Sub LiberarTabelas(ByVal CodTerminal As Integer)
        Using conexao As New SqlClient.SqlConnection(StrSql)
            conexao.Open()
            Dim cmd As New SqlClient.SqlCommand("DELETE FROM TAB_TabelasEmUso WHERE CodTerminal = @CodTerminal", conexao)
            cmd.Parameters.AddWithValue("@CodTerminal", CodTerminal)
            cmd.ExecuteNonQuery()
        End Using
    End Sub

    ''' <summary>
    ''' Number written the Brazilian way ("1.234,56") as SQL takes it ("1234.56").
    ''' </summary>
    Public Function Ponto(ByVal Valor As String) As String
        Return Replace(Replace(Valor, ".", ""), ",", ".")
    End Function

    Public Function GeraNewId() As String
        Return Guid.NewGuid.ToString.ToUpper
    End Function

    ''' <summary>
    ''' Declaration of the SQL variable that GravaDados fills with a new identity.
    ''' </summary>
    Public Function DeclareVariavelIdentity(ByVal Variavel As String) As String
        Return "DECLARE " & Variavel & " INT"
    End Function

End Class
