Option Strict Off
Option Explicit On

Imports System.Data.SqlClient
Imports System.Globalization
Imports System.IO
Imports System.Security.Cryptography
Imports System.Text.RegularExpressions


''' <summary>
''' SQL helpers share StrSQL per instance. The encryption functions are Shared and use fixed keys.
''' </summary>
Friend Class MOD_Modulo

#Region "Criptografia"

#Region "TripleDES"

    Private Shared _cryptoProvider As New TripleDESCryptoServiceProvider
    Private Shared Key_TripleDES() As Byte = {&H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0} 'Chave TripleDES (informar)
    Private Shared IV_TripleDES() As Byte = {&H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0} 'Vetor TripleDES (informar)

    ''' <summary>
    ''' Descriptografa uma string usando TripleDES - 64bits.
    ''' </summary>
    ''' <param name="Text">Texto para descriptografar</param>
    Public Shared Function DecryptText(ByVal Text As String) As String
        If Text = String.Empty Then Return Text
        Dim ms As MemoryStream = Nothing
        Dim cs As CryptoStream = Nothing
        ' Invalid Base64 throws here, before the streams are opened.
        Dim Dados() As Byte = Convert.FromBase64String(Text)
        Dim Tam As Integer
        Try
            ms = New MemoryStream()
            Try
                Dim cryptoTransform As ICryptoTransform = _cryptoProvider.CreateDecryptor(Key_TripleDES, IV_TripleDES)
                cs = New CryptoStream(ms, cryptoTransform, CryptoStreamMode.Write)
                cs.Write(Dados, 0, Dados.Length - 1)
                cs.FlushFinalBlock()
                ms.Position = 0
                Tam = ms.Length
                ReDim Dados(Tam - 1)
                ms.Read(Dados, 0, Tam)
                Dim senha As String = ""
                For i As Integer = 0 To Tam - 1
                    ' Each byte becomes one character, so multi-byte UTF-8 text does not come back
                    ' unchanged.
                    senha = senha & Chr(Dados(i))
                Next
                Return senha
            Finally
                cs.Close()
            End Try
        Finally
            ms.Close()
        End Try
    End Function
#End Region

#Region "AES"

    Private Shared _cryptoProvider_AES As New AesCryptoServiceProvider
    Private Shared Key_AES() As Byte = {&H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0} 'Chave AES (informar)
    Private Shared IV_AES() As Byte = {&H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0} 'Vetor AES (informar)

    ''' <summary>
    ''' Descriptografa uma string usando AES - 256bits.
    ''' </summary>
    ''' <param name="textoCifrado">Texto para descriptografar</param>
    Public Shared Function DecryptText_AES(ByVal textoCifrado As String) As String
        Dim roundtrip As String = Nothing
        ' Empty or Nothing input is returned unchanged rather than decrypted.
        If String.IsNullOrEmpty(textoCifrado) Then Return textoCifrado
        Dim cipherTextBytes() As Byte = Convert.FromBase64String(textoCifrado)
        ' This instance only supplies Key and IV. The shared provider creates the transform, so
        ' its mode and padding apply.
        Using aes As New AesCryptoServiceProvider() With {.Key = Key_AES, .IV = IV_AES}
            Dim decryptor As ICryptoTransform = _cryptoProvider_AES.CreateDecryptor(aes.Key, aes.IV)
            Using ms As New IO.MemoryStream(cipherTextBytes)
                Using cs As New CryptoStream(ms, decryptor, CryptoStreamMode.Read)
                    Using sr As New IO.StreamReader(cs)
                        roundtrip = sr.ReadToEnd()
                    End Using
                End Using
            End Using
        End Using
        Return roundtrip
    End Function

    ''' <summary>
    ''' Criptografa uma string usando AES - 256bits.
    ''' </summary>
    ''' <param name="textoSimples">Textp para encriptar</param>
    Public Shared Function EncryptText_AES(ByVal textoSimples As String) As String
        Dim encrypted() As Byte
        Using aes_IDisposable As New AesCryptoServiceProvider() With {.Key = Key_AES, .IV = IV_AES}
            Dim encryptor As ICryptoTransform = _cryptoProvider_AES.CreateEncryptor(aes_IDisposable.Key, aes_IDisposable.IV)
            Using ms_IDisposable As New IO.MemoryStream()
                Using cs_IDisposable As New CryptoStream(ms_IDisposable, encryptor, CryptoStreamMode.Write)
                    Using sw_IDisposable As New IO.StreamWriter(cs_IDisposable)
                        sw_IDisposable.Write(textoSimples)
                    End Using
                    ' Must run after the StreamWriter block ends. Disposing the writer closes the
                    ' CryptoStream and writes the final padded block, and reading earlier would
                    ' return truncated ciphertext.
                    encrypted = ms_IDisposable.ToArray()
                End Using
            End Using
        End Using
        ' Key and IV are fixed, so equal plaintexts always give equal ciphertexts. Nothing is
        ' encrypted as empty text, which still yields one padded block.
        Return Convert.ToBase64String(encrypted, 0, encrypted.Length)
    End Function

#End Region

#End Region

    ''' <summary>
    ''' Connection string used by every instance method. It must be set before any of them is
    ''' called.
    ''' </summary>
    Public StrSQL As String

    Public Function ExecutaSQL(ByVal Query As String) As String
        Dim Retorno As String = String.Empty
        Dim Conexao As New SqlConnection(StrSQL)
        ' Open is outside the Try, so a connection failure throws instead of returning "Erro:".
        ' Query errors come back as "Erro: " + message, and success returns "".
        Conexao.Open()
        Dim Comando As New SqlCommand(Query, Conexao)
        Comando.CommandTimeout = 9999
        Try
            Comando.ExecuteNonQuery()
        Catch ex As Exception
            Retorno = String.Format("Erro: {0}", ex.Message)
        Finally
            If Conexao.State = ConnectionState.Open Then Conexao.Close()
        End Try
        Return Retorno
    End Function

    ' Obter um campo em uma determinada tabela
    Public Function PegaCampo(ByVal Tabela As String, ByVal Campo As String, ByVal Chave As String, Optional ByVal FiltroAdicional As String = "", Optional ByVal ConsultaSQL As String = "", Optional ByVal CampoChave As String = "Cod") As String
        Dim SQLCampo As String = " Set dateformat dmy; SELECT " & Campo & " From " & Tabela
        If FiltroAdicional <> "" Then
            SQLCampo += " " & FiltroAdicional
        Else
            SQLCampo += " where " & CampoChave & " = @Chave"
        End If
        If ConsultaSQL <> "" Then
            SQLCampo = ConsultaSQL
        End If
        Dim ConnAlerta As New SqlConnection(StrSQL)
        ConnAlerta.Open()
        Dim SQLCMd As New SqlCommand(SQLCampo, ConnAlerta)
        ' @Chave is bound only in the default form. FiltroAdicional replaces the WHERE clause and
        ' ConsultaSQL replaces the whole query, both as raw SQL.
        If FiltroAdicional = "" AndAlso ConsultaSQL = "" Then SQLCMd.Parameters.AddWithValue("@Chave", If(Chave, ""))
        Try
            Using dataReader As SqlDataReader = SQLCMd.ExecuteReader(CommandBehavior.CloseConnection)
                If dataReader.Read() Then
                    ' The column is read by the name Campo, so the query must return a column with
                    ' exactly that name. No row and DBNull both give "".
                    If Not IsDBNull(dataReader.Item(Campo)) Then
                        PegaCampo = dataReader.Item(Campo)
                    Else
                        PegaCampo = ""
                    End If
                Else
                    PegaCampo = ""
                End If
                dataReader.Close()
                ConnAlerta.Close()
            End Using
        Catch ex As Exception
            PegaCampo = "Erro: " & Err.Description
            ConnAlerta.Close()
        End Try

    End Function

    ''' <summary>
    ''' Função que retorna valores gerais do banco de dados
    ''' Tabela: TAB_ConfiguradorGeral
    ''' </summary>
    ''' <param name="Campo">Campo a retornar</param>
    ''' <param name="TipoCampo">Tipo do campo C = Caracter, N = Numero, B = Boolean</param>
    Public Function PegaConfiguracao(ByVal Campo As String, Optional ByVal TipoCampo As String = "") As String
        Select Case TipoCampo
            Case "N"
                ' Reads row key 1 of TAB_ConfiguradorGeral. N and B results are converted back to
                ' String, such as "True" or "0".
                PegaConfiguracao = RetornaZero(PegaCampo("TAB_ConfiguradorGeral", Campo, 1))
            Case "C"
                PegaConfiguracao = RetornaBranco(PegaCampo("TAB_ConfiguradorGeral", Campo, 1))
            Case "B"
                PegaConfiguracao = RetornaBoolean(PegaCampo("TAB_ConfiguradorGeral", Campo, 1))
            Case Else
                PegaConfiguracao = PegaCampo("TAB_ConfiguradorGeral", Campo, 1)
        End Select
    End Function

    Public Function VerificaErro(ByVal Retorno As String) As String
        ' Every error text produced in this module starts with "Erro:", which is what this test
        ' relies on.
        If Retorno.Contains("Erro:") Then Return Retorno
        Return ""
    End Function
    Public Function VerificaErro(ByVal Retorno As ArrayList) As String
        'Verifica o erro em um Array de dados
        VerificaErro = ""
        ' Returns the first item containing "Erro:", or "" for an empty list or no errors.
        For i As Integer = 0 To Retorno.Count - 1 Step 1
            Dim item As String = VerificaErro(Retorno(i))
            If item.Contains("Erro:") Then
                VerificaErro = item
                Exit For
            End If
        Next
    End Function
    Public Function RetornaZero(ByVal Valor) As Decimal
        On Error GoTo L0
        If IsDBNull(Valor) Then
            RetornaZero = 0
            Exit Function
        End If


        ' Comparing non-numeric text with 0 raises an error that lands in L0. So "NULL", "" and
        ' any error text all return 0.
        If Valor = 0 Or UCase(Valor) = "NULL" Then
            RetornaZero = 0
            Exit Function
        Else
            RetornaZero = Valor
            Exit Function
        End If

L0:
        RetornaZero = 0
    End Function
    Public Function RetornaBranco(ByVal Valor) As String
        On Error GoTo L0
        If IsDBNull(Valor) Then
            RetornaBranco = ""
            Exit Function
        End If


        If Valor = "0" Or UCase(Valor) = "NULL" Then
            RetornaBranco = ""
            Exit Function
        Else
            RetornaBranco = Valor
            Exit Function

        End If

L0:
        RetornaBranco = ""
    End Function
    Public Function RetornaBoolean(ByVal Valor) As Boolean
        Try
            If IsDBNull(Valor) Then
                RetornaBoolean = False
                Exit Function
            End If
            ' Anything other than DBNull, FALSE, NULL, empty, "0" or an "Erro:" text returned by
            ' PegaCampo yields True.
            If UCase(Valor) = "FALSE" Or UCase(Valor) = "NULL" Or String.IsNullOrEmpty(Valor) Or Valor.ToString.Equals("0") Or Valor.ToString.StartsWith("Erro:") Then
                RetornaBoolean = False
                Exit Function
            Else
                RetornaBoolean = True
            End If
        Catch ex As Exception
            RetornaBoolean = False
        End Try

    End Function

    Public Function SomenteNumeros(ByVal nomePasta As String) As String
        Dim regex As New Regex("\d+")
        ' Returns only the first run of digits: "v12a34" gives "12", and no digits give "".
        Dim match As Match = regex.Match(nomePasta)
        If match.Success Then
            Return match.Value
        End If
        Return String.Empty
    End Function


    Public Function GeraTabela(ByVal sql As String, Optional ByVal tabela As String = "tab") As DataTable
        Dim Conn As New SqlConnection(StrSQL)
        Conn.Open()
        Dim command As SqlCommand
        Dim adapter As SqlDataAdapter
        Dim dtTable As New DataTable

        command = New SqlCommand(sql, Conn)
        command.CommandTimeout = 9999
        adapter = New SqlDataAdapter(command)
        Try
            dtTable.TableName = tabela
            ' Fill errors are swallowed, and an empty table with the given name is returned.
            adapter.Fill(dtTable)
        Catch ex As Exception
        End Try
        Conn.Close()
        Return dtTable
    End Function

    ''' <summary>
    ''' Grava os dados de qualquer valor em qualquer tabela existente.
    ''' Baseado em consulta prévia para obter os dados da tabela. Isso ajuda no tipo de dados que serão incluídos.
    ''' </summary>
    ''' <param name="Tabela">Informe o nome da tabela</param>
    ''' <param name="Atualiza">Também Chamados de origem o valor que será enviado para o Alerta sobre a gravação ou atualização. False Grava e True Atualiza</param>
    ''' <param name="ValorAtualiza">Conforme o parametro acima (Atualiza), este se refere ao código do produto.</param>
    ''' <param name="SQLFiltro">Executa parametros SQL em "UPDATE" apos o mesmo. E pode executar SQL Full.</param>
    ''' <param name="RetornaSQL">Retorna o SQL para uso em outras interface</param>
    ''' <param name="Campos">Coleção com o nome dos campos a serem adicionados</param>
    ''' <param name="CamposValores">Coleção com os valores dos campos indicados</param>
    ''' <param name="CodExterno">Representa um campo que armazenará o código de outras empresas. Ex: Codigo do fornecedor, codigo do produto, codigo do cliente, etc.</param>
    ''' <returns>String com o código SQL gerado para a execução de códigos genéricos</returns>
    Public Function GravaDados(ByVal Tabela As String, ByVal Atualiza As Boolean, ByVal ValorAtualiza As Integer, ByVal SQLFiltro As String, ByVal RetornaSQL As Boolean, ByVal Campos As Object(), ByVal CamposValores As Object(), Optional ByVal CodExterno As String = "Cod", Optional ByVal CodigoVerificador As Boolean = False, Optional ByVal ChaveAutomatica As Boolean = False, Optional ByVal OrigemComando As String = "") As String
        Dim Retorno As String = ""
        Dim Campo As String = ""
        Dim Valor As String = ""
        Dim Indice As Integer = 0
        Dim VirField As String = ""
        Dim VirValor As Boolean = False
        Dim ValorInvalido As Boolean = False
        Dim LiteralNumero As String = ""
        ' Fetches no rows. It is used only to read each column's existence and SQL type name.
        Dim SQL As String = " Set dateformat dmy; Select * from " & Tabela & " where 1=0 "

        Dim cn As New SqlConnection(StrSQL)
        cn.Open()
        Dim cmd As New SqlCommand(SQL, cn)

        Try
            Using Leitor As SqlDataReader = cmd.ExecuteReader(CommandBehavior.CloseConnection)
                ' Fields and values are paired by index, and the loop length comes from
                ' CamposValores. Campos needs at least that many entries.
                Dim x As Integer = CamposValores.Length - 1
                For Indice = 0 To x
                    Dim Indicecolunas As String

                    'Verifica se o campo existe no Banco de dados 
                    Try
                        Indicecolunas = Leitor.GetOrdinal(Campos(Indice))
                    Catch e As Exception
                        ' An unknown column is skipped with an error, but the statement is still
                        ' built from the remaining fields. The error is kept in Retorno even
                        ' after a successful execution.
                        Retorno += "Erro: Campo """ & Campos(Indice) & """ inexistente. <BR>"
                        Continue For
                    End Try

                    'Obtem qual tipo de dado é esse campo

                    Dim TipoDado As String = Leitor.GetDataTypeName(Leitor.GetOrdinal(Campos(Indice)))
                    If Not Atualiza Then
                        Dim VirCodigo As Boolean = False
                        'Verifica se o campo codigo existe, pois para cada tabela o código tem uma sistemática própria
                        Try
                            Dim IndiceCodigo As String = Leitor.GetOrdinal(CodExterno)
                        Catch e As Exception
                            If Err.Description <> "" Then VirCodigo = True
                        End Try
                        ' On insert the key column is added only on the first valid field
                        ' (VirValor False). No key is added when the table has no CodExterno
                        ' column or when ChaveAutomatica is True.
                        If Not VirCodigo Then
                            If Not ChaveAutomatica Then
                                'Pega o valor fornecido em seu respectivo campo
                                If Not Atualiza And (ValorAtualiza > 0) Then
                                    If Not VirValor Then
                                        Valor = ValorAtualiza & ", "
                                        Campo = CodExterno & ", "
                                    End If
                                Else
                                    ''Gera um novo codigo para o campo indicado
                                    If Not VirValor Then
                                        If CodigoVerificador Then
                                            Valor = CStr(DigitoVerificador(Tabela)) & ", "
                                        Else
                                            Valor = NovoCodigo(Tabela, CodExterno) & ", "
                                        End If

                                        Campo = CodExterno & ", "
                                    End If
                                End If
                            End If
                        End If
                        ''Grava novamente a coleção já indicada, para manter a sequencia
                        If VirValor Then Campo += ", "
                        If VirValor Then Valor += ", "
                    Else
                        If VirValor Then VirField += ", "
                    End If

                    Campo += Campos(Indice)
                    If UCase(CamposValores(Indice).ToString) = "NULL" Then
                        Valor += "null"
                    Else
                        ' Empty input becomes '' for text types, 0 for decimal/money, and NULL for
                        ' every other type.
                        If CamposValores(Indice).ToString = "" Then
                            If TipoDado = "varchar" Or TipoDado = "char" Or TipoDado = "text" Then
                                Valor += "''"
                            ElseIf TipoDado = "decimal" Or TipoDado = "money" Then
                                Valor += "0"
                            Else
                                Valor += "null"
                            End If
                        Else
                            If TipoDado = "decimal" Or TipoDado = "money" Then
                                ' Dots are treated as thousands separators and the comma as the
                                ' decimal mark. "1.234,56" becomes "1234.56", and "1.5" becomes
                                ' 15.
                                If LiteralNumerico(Ponto(CamposValores(Indice)), LiteralNumero) Then
                                    Valor += LiteralNumero
                                Else
                                    Retorno += "Erro: Valor inválido para o campo """ & Campos(Indice) & """. <BR>"
                                    ValorInvalido = True
                                    Valor += "null"
                                End If
                            ElseIf TipoDado = "datetime" Then
                                ' Date.MinValue and "01/01/1900" both mean no date and are stored
                                ' as NULL. Other values are parsed with CDate in the current
                                ' culture, then sent as dd/MM/yyyy with style 103.
                                If CamposValores(Indice) = Date.MinValue Or CamposValores(Indice) = "01/01/1900" Then
                                    Valor += "NULL"
                                Else
                                    Valor += "convert(datetime,'" & Format(CDate(CamposValores(Indice)), "dd/MM/yyyy HH:mm:ss") & "',103)"
                                End If
                            ElseIf TipoDado = "smalldatetime" Then
                                If CamposValores(Indice) = Date.MinValue Or CamposValores(Indice) = "01/01/1900" Then
                                    Valor += "NULL"
                                Else
                                    Valor += "convert(datetime,'" & Format(CDate(CamposValores(Indice)), "dd/MM/yyyy") & "',103)"
                                End If
                            ElseIf TipoDado = "varchar" Or TipoDado = "char" Or TipoDado = "text" Then
                                ' Text values are trimmed and single quotes are doubled. Values of
                                ' unrecognised types below are quoted the same way but not
                                ' trimmed.
                                Valor += "'" & Replace(Trim(CamposValores(Indice)), "'", "''") & "'"
                            ElseIf TipoDado = "bit" Then
                                ' Only the exact texts "True" and "1" store 1. Anything else
                                ' stores 0.
                                If CamposValores(Indice).ToString = "True" Or CamposValores(Indice).ToString = "1" Then
                                    Valor += "'1'"
                                Else
                                    Valor += "'0'"
                                End If
                            ElseIf TipoDado = "int" Or TipoDado = "tinyint" Or TipoDado = "smallint" Then
                                If LiteralNumerico(CamposValores(Indice).ToString, LiteralNumero) Then
                                    Valor += LiteralNumero
                                Else
                                    Retorno += "Erro: Valor inválido para o campo """ & Campos(Indice) & """. <BR>"
                                    ValorInvalido = True
                                    Valor += "null"
                                End If
                            Else
                                'Não verificou? Joga como Varchar mesmo.
                                Valor += "'" & Replace(CStr(CamposValores(Indice)), "'", "''") & "'"
                            End If
                        End If
                    End If

                    If Atualiza Then
                        VirField += Campo & " = " & Valor
                        Valor = ""
                        Campo = ""
                    End If

                    'Adiciona como falso para incluir virgulas durante o laco
                    VirValor = True
                Next
                cn.Close()
                Leitor.Close()
            End Using
        Catch ex As Exception
            Retorno += "Erro: " & ex.Message
            cn.Close()
        End Try

        ' A value that fails numeric parsing stops here, before any SQL is built or run.
        If ValorInvalido Then Return Retorno

        If Not Atualiza Then
            If Valor = "" Or Campo = "" Then
                Retorno += "Erro: Parametros de gravação fazios ou inválidos. Nada foi excutado. <BR>"
                Return Retorno
            End If
            SQL = " Set dateformat dmy; Insert Into " & Tabela & " (" & Campo
            SQL += ") values ("
            SQL += Valor & ")"

        Else
            SQL = " Set dateformat dmy; UPDATE " & Tabela
            SQL += " set " & VirField
            ' If SQLFiltro contains WHERE anywhere (any case), it is appended verbatim and
            ' replaces the key filter. Otherwise SQLFiltro is ignored and the row is chosen by
            ' CodExterno = ValorAtualiza.
            If InStr(UCase(SQLFiltro), "WHERE") = 0 Then
                SQL += " where " & CodExterno & " = " & ValorAtualiza
            Else
                SQL = SQL & " " & SQLFiltro
            End If

        End If

        ' With RetornaSQL, the SQL text is returned only when no error was collected. Otherwise
        ' the error text is returned.
        If RetornaSQL Then
            'Caso tenha erro, então somente retorna o comando sql
            If Retorno = "" Then Retorno = SQL
        Else
            Dim ConnA As New SqlConnection(StrSQL)
            ConnA.Open()
            Dim cmdb As New SqlCommand
            cmdb.Connection = ConnA
            cmdb.CommandText = SQL
            Try
                cmdb.ExecuteNonQuery()
                Retorno = VerificaErro(Retorno)
            Catch ex As Exception
                Retorno += "Erro: " & Err.Description
                Try
                    ConnA.Close()
                Catch
                End Try
                Return Retorno
            End Try

            Try
                ConnA.Close()
            Catch
            End Try


        End If

        Return Retorno

    End Function

    Public Function DigitoVerificador(ByVal Tabela As String) As Integer
        Dim DV As Integer = NovoCodigo(Tabela, "Cod", "", True)
        Dim RESTO As Int64
        RESTO = DV - 1
        ' Strips the last digit (the check digit) from the highest stored code and adds one to get
        ' the new base. For example, a highest code of 603015 gives DV 603016, RESTO 603015, base
        ' "60301" + 1 = 60302. When the table is empty, DV is 1, RESTO is 0 and the base becomes
        ' 1.
        If RESTO <> 0 Then RESTO = Val(Mid(CStr(RESTO), 1, Len(CStr(DV)) - 1)) + 1 Else RESTO = 1
        Dim CONF As String
        Dim AUX(6) As Integer
        ' Pads the base to five digits so the weights 6,5,4,3,2 line up. Only the first five
        ' digits are weighted if the base grows longer.
        CONF = Format(RESTO, "00000")
        'exemplo: 60302
        For cont As Integer = 1 To 5
            AUX(cont) = Val(Mid(CONF, cont, 1))
        Next
        'NUM60302
        Dim SOMA As Integer
        SOMA = (AUX(1) * 6) + (AUX(2) * 5) + (AUX(3) * 4) + (AUX(4) * 3) + (AUX(5) * 2)
        'SOMA: 6*6 + 5*0 + 4*3 + 3*0 + 2*2 = 52
        Dim MOD11, DIV, DIGIT As Integer
        ' For sums below 11 the digit is (SOMA*10) mod 11. For example, base 00001 gives sum 2,
        ' then 20 mod 11 = 9, so the result is 19.
        If SOMA < 11 Then
            SOMA = SOMA * 10
            DIV = Int(SOMA / 11)
            DIV = DIV * 11
            SOMA = SOMA - DIV
            DIGIT = SOMA
        Else
            ' Mod 11 rule: 52 mod 11 = 8, so the digit is 11 - 8 = 3. Remainders 0 and 1 give
            ' digit 0.
            MOD11 = Int(SOMA / 11)
            DIV = Val(MOD11 * 11)
            SOMA = SOMA - DIV
            If SOMA = 1 Or SOMA = 0 Then
                DIGIT = 0
            Else
                DIGIT = 11 - SOMA
            End If
        End If
        ' Appends the digit to the base, so 60302 becomes 603023. The string is converted to
        ' Integer on return.
        DigitoVerificador = CStr(RESTO) & CStr(DIGIT)

    End Function
    ''' <summary>
    ''' Retorna um novo código livre em qualquer tabela com base em qualquer coluna e com qualquer filtro.
    ''' </summary>
    ''' <param name="Tabela">Nome da tabela</param>
    ''' <param name="Codigo">Nome do codigo</param>
    ''' <param name="FiltroAdicional">Filtros SQL após o comando WHERE</param>
    ''' <param name="DV">Se True, ele calcula o próximo código e o dígito verificador como resultado (ex: 123456)</param>
    ''' <returns>String de Cod</returns>
    Public Function NovoCodigo(ByVal Tabela As String, Optional ByVal Codigo As String = "Cod", Optional ByVal FiltroAdicional As String = "", Optional ByVal DV As Boolean = False) As String
        'OBTER O NOVO CODIGO QUANDO NÃO FOR IDENTITY
        'Exemplo de Uso Direto: to.NovoCodigo("tab_contas","Cod_Conta")
        'Sendo: Cod_Conta do tipo INT
        'Este recebe o Prox Código, caso seja DV, ent o cálculo do digito é realisado.
        Dim SQL As String = "select top 1 " & Codigo & " from " & Tabela
        ' Appended with no separator, so the filter must bring its own leading space and WHERE.
        If FiltroAdicional <> "" Then SQL += FiltroAdicional

        ' For TAB_Produtos, codes 999999 and 888888 are excluded, so they are never taken as the
        ' highest code.
        If Tabela = "TAB_Produtos" Then
            If InStr(UCase(SQL), "WHERE") > 0 Then
                SQL += " and Cod <> 999999 and Cod <> 888888 "
            Else
                SQL += " where cod <> 999999 and Cod <> 888888 "
            End If

        End If
        SQL += " order by " & Codigo & " desc "
        Dim cn As New SqlConnection(StrSQL)
        cn.Open()
        Dim cmd As New SqlCommand(SQL, cn)

        Try
            Using Leitor As SqlDataReader = cmd.ExecuteReader(CommandBehavior.CloseConnection)
                ' The highest existing value plus one, or 1 when no row matches.
                If Not Leitor.Read Then
                    NovoCodigo = 1
                Else
                    NovoCodigo = Leitor.Item(Codigo) + 1
                End If
                Leitor.Close()
                cn.Close()
            End Using
        Catch
            cn.Close()
            Throw
        End Try
    End Function
    Public Function Ponto(ByVal Valor As String) As String
        Valor = Replace(Valor, ".", "")
        Valor = Replace(Valor, ",", ".")
        Return Valor
    End Function

    Private Shared Function LiteralNumerico(ByVal Texto As String, ByRef Literal As String) As Boolean
        Dim Numero As Decimal
        ' Float allows sign, decimal point and exponent but not thousands separators. The output
        ' always uses "." whatever the culture, so "1e3" gives "1000".
        If Decimal.TryParse(Texto, NumberStyles.Float, CultureInfo.InvariantCulture, Numero) Then
            Literal = Numero.ToString(CultureInfo.InvariantCulture)
            Return True
        End If
        Literal = ""
        Return False
    End Function
End Class
