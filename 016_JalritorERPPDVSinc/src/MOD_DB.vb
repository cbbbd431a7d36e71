Option Compare Text

Imports System
Imports System.Data
Imports System.Data.SqlClient
Imports System.Globalization


''' <summary>
''' Every query in this class is built as T-SQL text and runs on a new SqlConnection opened from
''' StrSql1. Most methods report failure by returning a string that starts with "Erro:" instead of
''' throwing. Callers such as AtualizaTabelaBanco test for that prefix to decide whether to
''' continue.
''' </summary>
Public Class MOD_DB

    ''' <summary>
    ''' modi must stay declared before the fields below, because field initializers run in textual
    ''' order and each of them reads modi.Configuracao.
    ''' </summary>
    Dim modi As MOD_Modulo = New MOD_Modulo
    Public ServidorSQL As String = modi.Configuracao.ServidorSQL 'Servidor do SQL
    Public SenhaSQL As String = modi.Configuracao.SenhaSQL               'Senha do usuário no SQL
    Public UsuarioSQL As String = modi.Configuracao.UserSQL                'Usuário no SQL
    Public BancoDados As String = modi.Configuracao.BancoSQL          'Banco de dados
    ''' <summary>
    ''' SQL is shared by NovoCodigo and GravaDados. NovoCodigo overwrites it when GravaDados calls
    ''' it inside its field loop, which works only because GravaDados assigns SQL again after the
    ''' loop ends.
    ''' </summary>
    Private SQL As String                               'Instrução SQL
    ''' <summary>
    ''' StrSql1 is built once per instance, when the object is created. Assigning ServidorSQL,
    ''' SenhaSQL, UsuarioSQL or BancoDados afterwards does not change the connection string used by
    ''' the methods.
    ''' </summary>
    Public StrSql1 As String = "Persist Security Info=False;User ID=" & UsuarioSQL & ";Password=" + SenhaSQL + ";Initial Catalog=" + BancoDados & ";Data Source=" + ServidorSQL + ";Connection TimeOut=9999"
    ''' <summary>
    ''' Holds the latest result of GravaDados or VariasEtapasSQL inside AtualizaTabelaBanco.
    ''' </summary>
    Private Mensagem As String

    ''' <summary>
    ''' Returns the highest value of column Codigo plus one, or 1 when the query returns no rows;
    ''' for example, a maximum of 41 gives "42". FiltroAdicional is appended directly after the
    ''' table name with no added space, so it must begin with one, as in " where Tipo = 2".
    ''' </summary>
    Public Function NovoCodigo(ByVal Tabela As String, Optional ByVal Codigo As String = "Cod", Optional ByVal FiltroAdicional As String = "") As String
        Dim Valor As String
        SQL = "select " & Codigo & " from " & Tabela
        If FiltroAdicional <> "" Then
            SQL += FiltroAdicional
        End If
        SQL += " order by " & Codigo & " desc "

        Using Conexao As New SqlConnection(StrSql1)
        Conexao.Open()
        Dim Cmd As New SqlCommand(SQL, Conexao)
        Using Leitor As SqlDataReader = Cmd.ExecuteReader(CommandBehavior.CloseConnection)
            ' Because the query sorts descending, the first row read holds the maximum value; the
            ' sum is then stored in a String.
            If Not Leitor.Read Then Valor = 1 Else Valor = Leitor(Codigo) + 1
            Leitor.Close()
            Conexao.Close()
        End Using
        End Using

        Return Valor
    End Function

    ''' <summary>
    ''' Builds one INSERT or UPDATE statement from the parallel lists of column names and values,
    ''' formatting each value as a literal according to the column's SQL type. It returns "" on
    ''' success, the statement text when RetornaSQL is set, or the accumulated "Erro:" messages.
    ''' </summary>
    Public Function GravaDados(ByVal Tabela As String, Atualiza As Boolean, ByVal ValorAtualiza As Integer, ByVal SQLFiltro As String, ByVal RetornaSQL As Boolean, ByVal VetorCampos As ArrayList, ByVal VetorValores As ArrayList, Optional ByVal CodExterno As String = "Cod", Optional ByVal CodigoVerificador As Boolean = False, Optional ByVal ChaveAutomatica As Boolean = False) As String
        Dim Array() As Object
        Dim Dados() As Object
        Dim Texto As String
        Dim Texto2 As String
        Dim Tamanho As Integer
        Dim Atualizacao As String
        Dim Virgula As Boolean
        Dim Campo As String
        Array = VetorCampos.ToArray
        Dados = VetorValores.ToArray
        GravaDados = ""
        Texto = ""
        Texto2 = ""
        Tamanho = 0
        Atualizacao = ""
        Virgula = False
        ' "where 1=0" returns no rows, only the schema, so the reader can resolve column ordinals
        ' and type names without reading data.
        SQL = " Set dateformat dmy; Select * from " + Tabela + " where 1=0"
        Dim Conexao As SqlConnection = New SqlConnection(StrSql1)
        Conexao.Open()
        Dim Cmd As SqlCommand = New SqlCommand(SQL, Conexao)
        Try
            Using Leitor As SqlDataReader = Cmd.ExecuteReader(CommandBehavior.CloseConnection)
                ' The loop runs over the values list, so VetorCampos must have at least as many
                ' entries as VetorValores.
                For Tamanho = 0 To Dados.Length - 1
                    Try
                        ' An unknown column name makes GetOrdinal throw. That column is skipped
                        ' with a message, and the statement is still built from the remaining
                        ' columns.
                        Campo = Leitor.GetOrdinal(Array(Tamanho))
                    Catch ex As Exception
                        GravaDados = GravaDados & "Erro: Campo " & Chr(34) & Array(Tamanho) & Chr(34) & " inexistente. <BR>"
                        Continue For
                    End Try
                    Dim CampoTabela As String = Leitor.GetDataTypeName(Leitor.GetOrdinal(Array(Tamanho)))


                    ' In insert mode, the key column CodExterno is added in front of the first
                    ' processed field; Virgula is still False only at that point. ChaveAutomatica
                    ' omits the key column entirely.
                    If Atualiza = False Then
                        Dim ExistCod As Boolean = False
                        'Verifica Existencia do Campo de Incremento Externo (se o campo não existir, segue o nome Cod)
                        Try
                            'se nao houver as colunas, vai gerar este erro
                            Campo = Leitor.GetOrdinal(CodExterno)
                        Catch ex As Exception
                            'coloco para gerar o erro somente se a descrição do erro estiver preenchida, pois a condição abaixo gera true para campos vazios, 
                            'e é o que acontece caso não haja erro
                            If Microsoft.VisualBasic.Err.Description <> "" Then
                                ' Despite its name, ExistCod becomes True when CodExterno is not a
                                ' column of the table, and in that case no key value is inserted.
                                ExistCod = True
                            End If
                        End Try
                        'Caso exista o campo de codigo de identificação, INCLUSÃO sendo true 
                        If Not ExistCod Then
                            If Not ChaveAutomatica Then
                                ' A positive ValorAtualiza on insert becomes the key value.
                                ' Otherwise a new key is generated: with CodExterno "Cod" and a
                                ' current maximum of 41, Texto starts as "Cod, " and Texto2 starts
                                ' as "42, ".
                                If Atualiza = False And ValorAtualiza > 0 Then
                                    If Not Virgula Then
                                        Texto2 = ValorAtualiza & ", "
                                        Texto = CodExterno & ", "
                                    End If
                                Else
                                    If Not Virgula Then
                                        If Not CodigoVerificador Then
                                            Texto2 = NovoCodigo(Tabela, CodExterno) & ", "
                                        Else
                                            Texto2 = DigitoVerificador(Tabela) & ", "
                                        End If
                                        Texto = CodExterno & ", "
                                    End If
                                End If
                            End If
                        End If
                        ' In insert mode, every field after the first is preceded by a comma in
                        ' both the column list and the value list.
                        If Virgula Then
                            Texto = Texto & ", "
                            Texto2 = Texto2 & ", "
                        End If
                    Else

                        'Acrescenta campos no Update
                        If Virgula Then
                            ' In update mode, Texto and Texto2 are cleared after each field, so
                            ' the separator goes into Atualizacao instead.
                            Atualizacao = Atualizacao & ", "
                        End If

                    End If

                    Texto = Texto & Array(Tamanho)

                    ' The text "NULL", in any letter case, becomes the SQL null literal whatever
                    ' the column type is.
                    If UCase(Dados(Tamanho).ToString) = "NULL" Then
                        Texto2 = Texto2 & "null"

                    Else


                        ' An empty value becomes '' for character columns, 0 for decimal and
                        ' money, and null for every other type; an empty value for an int column
                        ' therefore inserts null.
                        If Dados(Tamanho).ToString() = "" Then
                            If CampoTabela = "varchar" Or CampoTabela = "char" Or CampoTabela = "text" Then
                                Texto2 = Texto2 & "''"
                            ElseIf CampoTabela = "decimal" Or CampoTabela = "money" Then
                                Texto2 = Texto2 & "0"
                            Else
                                Texto2 = Texto2 & "null"
                            End If
                        Else
                            If CampoTabela = "decimal" Then
                                ' The value must use a comma as its decimal separator: Ponto turns
                                ' "1.234,56" into "1234.56", and LiteralNumerico then writes it
                                ' without quotes.
                                Texto2 = Texto2 & LiteralNumerico(Ponto(Dados(Tamanho).ToString))

                            ElseIf CampoTabela = "money" Then
                                Texto2 = Texto2 & LiteralNumerico(Ponto(Dados(Tamanho).ToString))

                            ElseIf CampoTabela = "datetime" Then
                                ' CDate parses the value with the current culture. It is then
                                ' rewritten as dd/MM/yyyy, which matches SQL Server style 103 in
                                ' the convert call.
                                Texto2 = Texto2 & "convert(datetime,'" & Format(CDate(Dados(Tamanho)), "dd/MM/yyyy HH:mm:ss") + "',103)"

                            ElseIf CampoTabela = "smalldatetime" Then
                                ' smalldatetime columns keep only the date part; the time is
                                ' dropped.
                                Texto2 = Texto2 & "convert(datetime,'" & Format(CDate(Dados(Tamanho)), "dd/MM/yyyy") + "',103)"

                            ElseIf CampoTabela = "varchar" Or CampoTabela = "char" Or CampoTabela = "text" Then
                                Texto2 = Texto2 & "'" & Replace(Dados(Tamanho), "'", "''") + "'"

                            ElseIf CampoTabela = "bit" Then
                                ' Option Compare Text makes this test case-insensitive, so "true"
                                ' also writes '1'. Any other text writes '0'.
                                If Dados(Tamanho).ToString = "True" Or Dados(Tamanho).ToString = "1" Then
                                    Texto2 = Texto2 & "'1'"
                                Else
                                    Texto2 = Texto2 & "'0'"
                                End If

                            ElseIf CampoTabela = "int" Or CampoTabela = "tinyint" Or CampoTabela = "smallint" Then
                                ' Integer columns skip Ponto, so a value written with a dot is
                                ' read as having a decimal point.
                                Texto2 = Texto2 & LiteralNumerico(Dados(Tamanho).ToString)

                            Else
                                ' All remaining types, such as nvarchar or uniqueidentifier, are
                                ' written as quoted text with embedded single quotes doubled.
                                Texto2 = Texto2 & "'" & Replace(Dados(Tamanho).ToString, "'", "''") & "'"
                            End If
                        End If

                    End If


                    If Atualiza Then
                        ' Each field becomes "column = literal", for example "Nome = 'Ana'".
                        Atualizacao = Atualizacao & Texto & " = " & Texto2
                        Texto2 = ""
                        Texto = ""
                    End If

                    Virgula = True


                Next

                Conexao.Close()
                Leitor.Close()

            End Using
        Catch ex As Exception
            ' Even after this error the method goes on to build and run the statement from
            ' whatever fields were collected before the failure.
            GravaDados = GravaDados & "Erro: " & ex.Message
            Conexao.Close()
        End Try

        If Not Atualiza Then

            ' If an insert collected no columns or no values, the method stops without running
            ' anything.
            If Texto2 = "" Or Texto = "" Then
                GravaDados = GravaDados & "Erro: Parametros de gravação fazios ou inválidos. Nada foi excutado. <BR>"
                Exit Function
            End If

            SQL = " Set dateformat dmy; Insert Into " & Tabela & " (" + Texto
            SQL = SQL & ") values ("
            SQL = SQL & Texto2 & ")"
        Else
            SQL = " Set dateformat dmy; UPDATE " & Tabela

            SQL = SQL & " set " & Atualizacao
            ' When SQLFiltro contains no WHERE, the update targets one key: with CodExterno "Cod"
            ' and ValorAtualiza 7, " where Cod = 7" is appended. Otherwise SQLFiltro is appended
            ' exactly as given.
            If InStr(UCase(SQLFiltro), "WHERE", CompareMethod.Text) = 0 Then
                SQL = SQL & " where " & CodExterno & " = " & ValorAtualiza
            Else
                SQL = SQL & " " & SQLFiltro
            End If

        End If

        ' When the statement text is requested, any collected errors are returned in its place,
        ' and nothing is executed.
        If RetornaSQL Then
            If GravaDados = "" Then
                GravaDados = SQL
            End If
            Exit Function
        End If

        Dim Conex As New SqlConnection(StrSql1)
        Conex.Open()
        Dim Cmd2 As New SqlCommand
        Cmd2.Connection = Conex
        Cmd2.CommandText = SQL

        Try
            Cmd2.ExecuteNonQuery()
            ' After a successful execution the result is cleared only if no earlier "Erro:"
            ' message was collected, so per-column errors are still returned even though the
            ' statement ran.
            If InStr(GravaDados, "Erro:", CompareMethod.Text) = 0 Then GravaDados = ""
        Catch ex As Exception
            GravaDados = GravaDados & "Erro: " & Microsoft.VisualBasic.Err.Description
            Try
                Conex.Close()
            Catch
            End Try
        End Try

        Try
            Conex.Close()
        Catch
        End Try


    End Function

    ''' <summary>
    ''' Runs the statements in order inside one ReadCommitted transaction, skipping Nothing, "" and
    ''' " ". If any statement fails, every earlier one is rolled back and "Erro: ..." is returned;
    ''' on success the result is "".
    ''' </summary>
    Public Function VariasEtapasSQL(ByVal SQLs() As String) As String
        Dim Mensagem As String = ""
        Dim C As Integer
        Dim Conex As New SqlConnection(StrSql1)
        Conex.Open()
        Dim Cmd2 As SqlCommand = Conex.CreateCommand
        Dim Trans As SqlTransaction = Conex.BeginTransaction(IsolationLevel.ReadCommitted)
        Cmd2.Transaction = Trans
        Cmd2.CommandTimeout = 99999
        VariasEtapasSQL = ""
        Try
            For C = 0 To SQLs.Length - 1
                If Not IsNothing(SQLs(C)) And SQLs(C) <> "" And SQLs(C) <> " " Then
                    Cmd2.CommandText = SQLs(C)
                    Cmd2.ExecuteNonQuery()
                End If
            Next

            Trans.Commit()
        Catch ex As Exception
            Trans.Rollback()
            VariasEtapasSQL = "Erro: " & Microsoft.VisualBasic.Err.Description
        End Try
        Conex.Close()
    End Function

    ''' <summary>
    ''' Converts a number from dot-thousands, comma-decimal format to dot-decimal: "1.234,56"
    ''' becomes "1234,56" and then "1234.56". Any dot in the input is treated as a thousands
    ''' separator.
    ''' </summary>
    Public Function Ponto(ByVal Valor As String) As String
        Ponto = Replace(Valor, ".", "")
        Ponto = Replace(Ponto, ",", ".")
    End Function

    ''' <summary>
    ''' Parses the value with the invariant culture, allowing only a leading sign and a decimal
    ''' point. "-12.50" comes back unquoted as "-12.50", while "abc" or "1,000" comes back quoted as
    ''' "'abc'" or "'1,000'".
    ''' </summary>
    Private Function LiteralNumerico(ByVal Valor As String) As String
        Dim Numero As Decimal
        If Decimal.TryParse(Valor.Trim, NumberStyles.AllowLeadingSign Or NumberStyles.AllowDecimalPoint, CultureInfo.InvariantCulture, Numero) Then
            Return Numero.ToString(CultureInfo.InvariantCulture)
        End If
        Return "'" & Replace(Valor, "'", "''") & "'"
    End Function


    ''' <summary>
    ''' Runs any statement. When CampoRetornar is given, it returns that column from the first row,
    ''' or "" when there is no row or the value is null. If execution fails, it returns "Erro: ...".
    ''' An error while reading, such as an unknown column, is raised to the caller after the Finally
    ''' block closes the reader and connection.
    ''' </summary>
    Public Function ExecutaSQL(ByVal SQLExecutar As String, Optional ByVal CampoRetornar As String = "") As String
        Dim Informacoes As String = ""
        Dim Conex3 As New SqlConnection(StrSql1)
        Conex3.Open()
        Dim Cmd3 As New SqlCommand(SQLExecutar, Conex3)
        Dim Leitor2 As SqlDataReader
        Cmd3.CommandTimeout = 999999
        Try
            Leitor2 = Cmd3.ExecuteReader
        Catch ex As Exception
            ExecutaSQL = "Erro: " & Microsoft.VisualBasic.Err.Description
            Conex3.Close()
            Exit Function
        End Try
        Try
        If CampoRetornar <> "" Then
            If Leitor2.Read Then
                If Not IsDBNull(Leitor2(CampoRetornar)) Then
                    Informacoes = Leitor2(CampoRetornar)
                Else
                    Informacoes = ""
                End If
            Else
                Informacoes = ""
            End If
        End If
        Finally
            Leitor2.Close()
            Conex3.Close()
        End Try
        ExecutaSQL = Informacoes
    End Function

    ''' <summary>
    ''' Fills a DataTable named after tabela. An exception during Fill is swallowed, so the caller
    ''' may receive an empty or partly filled table. An error while opening the connection still
    ''' propagates.
    ''' </summary>
    Public Function GeraTabela(ByVal sql As String, Optional ByVal tabela As String = "tab") As DataTable

        Dim DT As New DataTable(tabela)
        Dim strBanco As String = StrSql1
        Dim cnnSQl As New SqlConnection(strBanco)

        cnnSQl.Open()

        Dim cmd2 As New SqlCommand(sql, cnnSQl)
        cmd2.CommandTimeout = 9999
        Dim da As New SqlDataAdapter(cmd2)

        Try
            Try
                da.Fill(DT)
            Catch ex As Exception
            End Try

        Finally
            If cnnSQl.State = ConnectionState.Open Then
                cnnSQl.Close()
            End If
        End Try
        GeraTabela = DT
    End Function

    ''' <summary>
    ''' Same as GeraTabela, with the values of the query passed as parameters (@Nome).
    ''' </summary>
    Public Function GeraTabela(ByVal sql As String, ByVal tabela As String, ByVal ParamArray parametros() As SqlParameter) As DataTable
        ' Unlike the overload above, errors from Fill reach the caller here, and the Using block
        ' closes the connection either way.
        Dim DT As New DataTable(tabela)
        Using cnnSQl As New SqlConnection(StrSql1)
            cnnSQl.Open()
            Dim cmd2 As New SqlCommand(sql, cnnSQl)
            cmd2.CommandTimeout = 9999
            cmd2.Parameters.AddRange(parametros)
            Dim da As New SqlDataAdapter(cmd2)
            da.Fill(DT)
        End Using
        Return DT
    End Function

    ''' <summary>
    ''' Generates a key whose last digit is a mod-11 check digit. It takes the next code from
    ''' NovoCodigo, recovers the base number, adds one, and appends the digit. On an empty table the
    ''' result is 19; when the stored maximum is 19, the next result is 27.
    ''' </summary>
    Public Function DigitoVerificador(ByVal Tabela As String) As Integer

        Dim Serie As Integer 'Variável Temporária
        Dim CodNovo As Long
        Dim SerieTXT As String
        Dim Num(6) As Integer
        Dim Soma As Integer
        Dim NumTemp As Integer
        Dim Quociente As Integer

        'Pegando o codigo da ferramenta
        Serie = NovoCodigo(Tabela)
        ' NovoCodigo returns the maximum plus one, so subtracting one gives back the stored
        ' maximum, check digit included.
        CodNovo = Serie - 1
        'Verificação do valor

        If Not CodNovo = 0 Then
            ' Drops the trailing check digit and increments the base. For a maximum of 19,
            ' Mid("19", 1, 1) is "1", so CodNovo becomes 2.
            CodNovo = CLng(Val(Mid(CodNovo.ToString, 1, Len(Serie.ToString) - 1)) + 1)
        Else
            CodNovo = 1
        End If

        ' Padding to five digits gives exactly the five positions weighted 6, 5, 4, 3 and 2 below.
        SerieTXT = Format(CodNovo, "00000")


        For x = 1 To 5
            Num(x) = Val(Mid(SerieTXT, x, 1))
        Next x

        'Pegando o primeiro dígito
        Soma = Num(1) * 6
        Soma = Soma + Num(2) * 5
        Soma = Soma + Num(3) * 4
        Soma = Soma + Num(4) * 3
        Soma = Soma + Num(5) * 2

        'Realizando a verificação
        If Soma < 11 Then
            Soma = Soma * 10
            NumTemp = Int(Soma / 11)
            NumTemp = NumTemp * 11
            Soma = Soma - NumTemp
            DigitoVerificador = Soma
            GoTo Escreve
        Else
            Quociente = Int(Soma / 11)
            NumTemp = Val((Quociente * 11))
            Soma = Soma - NumTemp
            If Soma = 1 Or Soma = 0 Then
                DigitoVerificador = 0
                GoTo Escreve
            Else
                DigitoVerificador = 11 - Soma
                GoTo Escreve
            End If
        End If


Escreve:
        ' The base and the digit are joined as text and converted back to Integer: base 2 with
        ' digit 7 gives 27.
        DigitoVerificador = CodNovo & DigitoVerificador
    End Function

    ''' <summary>
    ''' Returns Campo from the first row whose CampoChave equals Chave, compared as quoted text.
    ''' FiltroAdicional replaces that default where clause, and ConsultaSQL replaces the whole
    ''' query, but Campo must still name a column in its result. The method returns "" when there is
    ''' no row or the value is null, and "Erro: ..." when the query fails.
    ''' </summary>
    Public Function PegaCampo(ByVal Tabela As String, ByVal Campo As String, ByVal Chave As String, Optional ByVal FiltroAdicional As String = "", Optional ByVal ConsultaSQL As String = "", Optional ByVal CampoChave As String = "Cod") As String
        Dim SQL1 As String = " Set dateformat dmy; SELECT " + Campo + " From " & Tabela
        If FiltroAdicional <> "" Then
            SQL1 += " " + FiltroAdicional
        Else
            SQL1 += " where " & CampoChave & " = " & "'" + Replace(Chave, "'", "''") + "'"
        End If
        If ConsultaSQL <> "" Then
            SQL1 = ConsultaSQL
        End If
        Dim Conexao As New SqlConnection(StrSql1)
        Conexao.Open()
        Dim Cmd As New SqlCommand(SQL1, Conexao)
        Try
            Using Leitor As SqlDataReader = Cmd.ExecuteReader(CommandBehavior.CloseConnection)
                If Leitor.Read Then
                    If Not IsDBNull(Leitor(Campo)) Then
                        PegaCampo = Leitor(Campo)
                    Else
                        PegaCampo = ""
                    End If
                Else
                    PegaCampo = ""
                End If
                Leitor.Close()
                Conexao.Close()

            End Using

        Catch
            PegaCampo = "Erro: " & Microsoft.VisualBasic.Err.Description
            Conexao.Close()
        End Try
    End Function

    ''' <summary>
    ''' Replaces the whole contents of the table named by dt.TableName. The first step deletes every
    ''' row; then each row's INSERT text is generated by GravaDados. VariasEtapasSQL runs all of it
    ''' in one transaction, so a failing insert also undoes the delete.
    ''' </summary>
    Public Function AtualizaTabelaBanco(ByVal dt As DataTable, ByVal CampoChave As String) As String

        Dim Campos As New ArrayList
        Dim Itens As New ArrayList
        Dim Atualiza As Boolean = False
        Dim CodAtualiza As Integer = 0
        AtualizaTabelaBanco = ""
        Dim Etapas As New ArrayList
        Etapas.Add("Delete from " & dt.TableName)

        For C = 0 To dt.Rows.Count - 1


            For x = 0 To dt.Columns.Count - 1

                ' The key value must convert to Integer. It is left out of the column list and
                ' passed as ValorAtualiza instead, so GravaDados writes it into the default key
                ' column "Cod".
                CodAtualiza = dt.Rows(C).Item(CampoChave)

                If UCase(CampoChave) <> UCase(dt.Columns(x).ColumnName.ToString) Then
                    Campos.Add(dt.Columns(x).ColumnName.ToString)
                    If Not IsDBNull(dt.Rows(C).Item(x)) Then
                        ' True and False become 1 and 0. A DBNull value is passed through
                        ' unchanged, and GravaDados then writes it as '', 0 or null depending on
                        ' the column type.
                        If UCase(CStr(dt.Rows(C).Item(x))) = "TRUE" Then 'Os valores TRUE e FALSE vem em MAIÚSCULAS do Banco Entretanto os campos BIT esperam 1 ou 0
                            Itens.Add(1)
                        Else
                            If UCase(CStr(dt.Rows(C).Item(x))) = "FALSE" Then
                                Itens.Add(0)
                            Else
                                Itens.Add(dt.Rows(C).Item(x))
                            End If
                        End If
                    Else
                        Itens.Add(dt.Rows(C).Item(x))
                    End If
                End If
            Next x

            Mensagem = GravaDados(dt.TableName, Atualiza, CodAtualiza, "", True, Campos, Itens,)

            ' Any message starting with "Erro:", including a per-column error, stops the method
            ' before any statement runs.
            If InStr(Mensagem, "Erro:", CompareMethod.Text) = 1 Then
                AtualizaTabelaBanco = Mensagem
                Exit Function
            End If
            Etapas.Add(Mensagem)
            Campos.Clear()
            Itens.Clear()

            Atualiza = False

        Next
        ' VariasEtapasSQL returns "" on success, so any other text here is an error message.
        Mensagem = VariasEtapasSQL(CType(Etapas.ToArray(GetType(String)), String()))
        If Mensagem <> "" Then
            AtualizaTabelaBanco = Mensagem
            Exit Function
        End If
        AtualizaTabelaBanco = "Tabela Atualizada com Sucesso!"
    End Function

    ''' <summary>
    ''' Returns 0 for DBNull, for 0 and for "NULL". Other values go through CDec using the current
    ''' culture. Any conversion error, such as comparing "abc" with 0, jumps to L0 and also returns
    ''' 0.
    ''' </summary>
    Public Function RetornaZero(ByVal Valor) As Decimal
        On Error GoTo L0
        If IsDBNull(Valor) Then
            RetornaZero = 0
            Exit Function
        End If
        If Valor = 0 Or UCase(Valor) = "NULL" Then
            RetornaZero = 0
            Exit Function
        End If

        Return CDec(Valor)

L0:
        RetornaZero = 0
    End Function
    ''' <summary>
    ''' Returns "" for DBNull, for 0 or "0", for "NULL" and on any conversion error; every other
    ''' value is returned through CStr.
    ''' </summary>
    Public Function RetornaBranco(ByVal Valor) As String
        On Error GoTo L0
        If IsDBNull(Valor) Then
            Return ""
        End If
        If Valor = "0" Or UCase(Valor) = "NULL" Then
            Return ""
        End If
        Return CStr(Valor)
L0:
        Return ""
    End Function

    ''' <summary>
    ''' Returns False for DBNull, "False", "NULL", an empty value and "0", all compared
    ''' case-insensitively. Any exception, including the one Nothing raises at ToString, also gives
    ''' False. Every other value, such as 2 or "no", gives True.
    ''' </summary>
    Public Function RetornaBoolean(Valor) As Boolean


        Try
            If IsDBNull(Valor) Then
                Return False
            End If

            If UCase(Valor) = "FALSE" Or UCase(Valor) = "NULL" Or String.IsNullOrEmpty(Valor) Or Valor.ToString.Equals("0") Then
                Return False
            End If

            Return True
        Catch ex As Exception
            Return False
        End Try

    End Function

    ''' <summary>
    ''' The recursive CTE starts at group CodGrupo and climbs through CodGrupoPai, so a group with
    ''' no value of its own takes one from an ancestor: group 7 whose parent is 3 yields rows for 7
    ''' and then 3. PegaCampo receives the finished query in ConsultaSQL, so its empty table name
    ''' and zero key are ignored.
    ''' </summary>
    Public Function RetornaGrupoCampo(ByVal CodGrupo As Integer, ByVal Campo As String) As String
        Dim strRetornaCampoGrupo As String = " WITH grupos AS  "
        strRetornaCampoGrupo &= " (  "
        strRetornaCampoGrupo &= " " & vbTab & "SELECT grup.Cod, grup.CodGrupoPai, grup." & Campo
        strRetornaCampoGrupo &= " " & vbTab & "FROM TAB_ProdutosGrupos grup "
        strRetornaCampoGrupo &= "    Where grup.Cod = " & CodGrupo
        strRetornaCampoGrupo &= "    UNION ALL "
        strRetornaCampoGrupo &= " " & vbTab & "SELECT grup.cod, grup.codgrupopai, grup." & Campo
        strRetornaCampoGrupo &= " " & vbTab & "FROM tab_produtosgrupos grup "
        strRetornaCampoGrupo &= " " & vbTab & "INNER JOIN grupos m ON grup.cod = m.CodGrupoPai "
        strRetornaCampoGrupo &= " )  "
        strRetornaCampoGrupo &= " SELECT top 1 " & Campo & " FROM grupos "
        strRetornaCampoGrupo &= " where isnull(" & Campo & ",'') <> '' or isnull(" & Campo & ",0) > 0 "
        Return PegaCampo("", Campo, 0, "", strRetornaCampoGrupo)

    End Function


End Class
