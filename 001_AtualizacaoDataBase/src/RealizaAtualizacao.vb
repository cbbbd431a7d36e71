' Creates and migrates the SQL Server databases listed in the connection configuration, running
' ordered script lists from the Scripts_ERP and Scripts_PDV classes through one shared MOD_Modulo
' instance whose StrSQL is repointed between master, each client database and its audit database.
' Atualizar drives the flow: it converts a legacy conn.webinfo file into the connection store,
' then for each database creates it if missing. It skips the database when the stored VersaoAtual
' matches the application version; otherwise it runs table, view, PAF, menu and directory scripts,
' records the new version and updates the audit database. Progress through each script list is
' checkpointed in TAB_ConfiguradorGeral after every statement, so a later run continues after the
' last script that succeeded. Contracted-plan data is decrypted lazily from the current database's
' configuration and has to be reset for each database. The PDV methods apply the same checkpoint
' pattern to a caller-supplied connection string.
Imports System.IO
Imports System.Drawing
Imports System.Drawing.Imaging
Imports System.Drawing.Drawing2D
Imports System.Web

Public Class RealizaAtualizacao

    ''' <summary>
    ''' Single helper shared by every method; its StrSQL property is the active connection string,
    ''' so each step sets it before querying, and the order of those assignments decides which
    ''' database a statement reaches.
    ''' </summary>
    Dim modi As New MOD_Modulo
    ''' <summary>
    ''' Connection string template: {0} user, {1} password, {2} Initial Catalog, {3} server; the
    ''' catalog is swapped between master, the client database and the audit database.
    ''' </summary>
    Dim StrSQLFormat As String = "Persist Security Info=False;User ID={0};Password={1};Initial Catalog={2};Data Source={3};Connection TimeOut=200"

    ''' <summary>
    ''' When set to a non-empty value, replaces the DiretorioConn of the Connection object built in
    ''' Atualizar; left empty, that object's own value is kept.
    ''' </summary>
    Public Property DiretorioConn As String

    ''' <summary>
    ''' Plan codes decoded from the PlanoContratado setting; Nothing or an empty list means not
    ''' loaded yet.
    ''' </summary>
    Private _codigoPlanoContratado As List(Of Integer)
    ''' <summary>
    ''' Client code decoded from the same setting; 0 is the not-loaded marker.
    ''' </summary>
    Private _codigoClientePlanoContratado As Integer = 0

    Public ReadOnly Property CodigoPlanoContratado As List(Of Integer)
        Get
            If _codigoPlanoContratado Is Nothing Then _codigoPlanoContratado = New List(Of Integer)

            ' Loaded lazily: an empty list triggers a reload on each read, so a setting that
            ' yields no plan codes is re-read on every access.
            If _codigoPlanoContratado.Count = 0 Then
                CarregaDadosPlanoContratado()
            End If

            Return _codigoPlanoContratado
        End Get
    End Property

    Public ReadOnly Property CodigoClientePlanoContratado As Integer
        Get
            ' Because zero means not loaded, a decoded client code of 0 also causes a reload on
            ' every read.
            If _codigoClientePlanoContratado = 0 Then
                CarregaDadosPlanoContratado()
            End If

            Return _codigoClientePlanoContratado
        End Get
    End Property

    ''' <summary>
    ''' Reads the encrypted PlanoContratado value from whatever database modi.StrSQL currently
    ''' points to, decrypts it and splits on '#': element 0 is the client code and element 3 a
    ''' comma-separated list of plan codes. For example a decrypted value of 15#a#b#2,5,9 yields
    ''' client 15 and plans 2, 5 and 9.
    ''' </summary>
    Private Sub CarregaDadosPlanoContratado()
        Dim planosdecrtipt = modi.PegaConfiguracao("PlanoContratado", "C")

        If Not String.IsNullOrEmpty(planosdecrtipt) Then
            Dim arraydeplanos() As String = New String() {""}

            ' AES decryption is tried first and the older DecryptText only if that throws; if both
            ' throw, arraydeplanos keeps its one-element default.
            Try
                arraydeplanos = MOD_Modulo.DecryptText_AES(planosdecrtipt).Split("#")
            Catch ex As Exception
                Try
                    arraydeplanos = MOD_Modulo.DecryptText(planosdecrtipt).Split("#")
                Catch ex2 As Exception

                End Try
            End Try

            If arraydeplanos.Length > 0 Then
                ' The string element is converted to Integer implicitly.
                _codigoClientePlanoContratado = arraydeplanos(0)

                If Not String.IsNullOrEmpty(arraydeplanos(3)) Then
                    ' Int32.Parse throws on any non-numeric entry, so the codes must be plain
                    ' integers separated by commas with no blank entries.
                    _codigoPlanoContratado = arraydeplanos(3).Split(",").Select(Function(n) Int32.Parse(n)).ToList()
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' True when the enum's integer value is among the contracted plan codes; reading
    ''' CodigoPlanoContratado may trigger the lazy load against the current database.
    ''' </summary>
    Public Function ModuloMenuAtivo(ModuloMenu As Enumerados.ModuloMenuEnum.ModuloMenu) As Boolean
        Dim _ModuloMenuIsActive As Integer = ModuloMenu

        Return CodigoPlanoContratado.Contains(_ModuloMenuIsActive)
    End Function

    ''' <summary>
    ''' Runs the same full update as the parameterless Atualizar and returns its result.
    ''' </summary>
    Public Function Atualizar(VersaoAplicacao As String) As String
        Return Atualizar()
    End Function

    ''' <summary>
    ''' Also runs the full Atualizar pass; databases that don't exist yet are created inside that
    ''' pass.
    ''' </summary>
    Public Function CriarDataBase(DataBaseName As String, VersaoAplicacao As String) As String
        Return Atualizar()
    End Function

    ''' <summary>
    ''' Escapes a value for a single-quoted SQL literal by doubling quotes, e.g. O'Neil becomes
    ''' O''Neil; Nothing becomes an empty string.
    ''' </summary>
    Private Shared Function SqlTexto(valor As String) As String
        Return If(valor, String.Empty).Replace("'", "''")
    End Function

    ''' <summary>
    ''' Quotes an identifier in brackets, doubling any closing bracket, e.g. a]b becomes [a]]b].
    ''' </summary>
    Private Shared Function SqlNome(valor As String) As String
        Return "[" & If(valor, String.Empty).Replace("]", "]]") & "]"
    End Function

    ''' <summary>
    ''' Returns an empty string on success. Each step's result is tested with VerificaErro, and a
    ''' non-empty answer ends the whole run with an error text, so databases later in the list are
    ''' not visited.
    ''' </summary>
    Public Function Atualizar() As String

        'PREPARANDO PARA UTILIZAR MULTIPLOS BANCOS
        Dim _Connection As New Jalritor.Util.Conn.Connection

        'COLOCADO APENAS PARA OS CONTRUTORES DO SETUP
        If (Not DiretorioConn = "") Then
            _Connection.DiretorioConn = DiretorioConn
        End If

        ' Runs before Read; when no connection file exists yet, it fills and writes this same
        ' Connection object from conn.webinfo.
        ConverterArquivoConnWebinfo(_Connection)

        _Connection.Read()

        Dim Retorno

        ' CriouNovoBanco is reset per database; AtualizouBanco stays True once any database was
        ' updated and decides whether procedures are refreshed after the loop.
        Dim CriouNovoBanco As Boolean = False
        Dim AtualizouBanco As Boolean = False

        If _Connection.DataBase.Count > 0 Then
            Dim _StringBuilder As System.Text.StringBuilder
            ' Both script lists are loaded once and reused for every database; each database skips
            ' the entries it already ran using its own stored checkpoint.
            Dim ListaSql = New Scripts_ERP.SQLsTabelas().RetornaQuerySQL()
            Dim ListaSqlAuditoria = New Scripts_ERP.SQLsTabelasAuditoria().CarregaQuerySQL()

            Dim Query As New Entidades.QuerySQL()

            'REALIZA A ATUALIZAÇÃO DE TODOS OS BANCOS
            For Each _dataBase In _Connection.DataBase

                'Zera as configurações a serem carregadas, busca atualizar entidades do codigo antigo
                Me._codigoClientePlanoContratado = 0
                ' After this reset the lazy properties reload from this database's own
                ' configuration the first time they are read, which happens only after modi.StrSQL
                ' points to it, in AtualizaPAF and the directory scripts.
                Me._codigoPlanoContratado = Nothing

                ' Read again for each database; it is compared with the VersaoAtual stored in that
                ' database and written back only when non-empty.
                Dim _versaoAplicacao = System.Configuration.ConfigurationManager.AppSettings("ApplicationVersion")

                CriouNovoBanco = False

                ' The existence check has to run on master, since the target database may not
                ' exist yet.
                modi.StrSQL = String.Format(StrSQLFormat, _Connection.User, _Connection.Password, "master", _Connection.Server)

                ' An empty result means sys.databases has no row with that name.
                Dim VerificaSeExisteBanco = modi.PegaCampo("", "Name", "", "", "SELECT name FROM sys.databases Where name = '" & SqlTexto(_dataBase.DataBaseName) & "'", "Cod")

                If String.IsNullOrEmpty(VerificaSeExisteBanco) Then

                    CriouNovoBanco = True

                    Retorno = CriarBancoDados(_Connection.Server, _Connection.User, _Connection.Password, _dataBase.DataBaseName)

                    If modi.VerificaErro(Retorno) <> "" Then
                        Return String.Format("Erro: {0}", Retorno)
                    End If

                End If

                ' From here on every statement runs inside the client database.
                modi.StrSQL = String.Format(StrSQLFormat, _Connection.User, _Connection.Password, _dataBase.DataBaseName, _Connection.Server)

                ' Equal versions mean this database is already current, so nothing at all is done
                ' for it, including its audit database.
                If _versaoAplicacao = modi.PegaConfiguracao("VersaoAtual", "C") Then

                Else

                    AtualizouBanco = True

                    ' Turns off three menu-related foreign keys while the table, view, PAF and
                    ' menu scripts below run; they are switched back on only after the desktop
                    ' menu scripts.
                    Retorno = modi.ExecutaSQL(SQLDesativarFKs())

                    If modi.VerificaErro(Retorno) <> "" Then
                        Return String.Format("Erro: {0}", Retorno)
                    End If

                    ' Checkpoint of the main table list, stored separately from the
                    ' CodigoAtualizacaoDB key that Atualizar_Old advances.
                    Dim CodigoDB As Integer = modi.PegaConfiguracao("CodigoAtualizacaoDBNew", "N")

                    If CodigoDB = 0 Then
                        'Se não encontrou esse nó, significa que ainda não foi feita atualização dessa forma
                        'Temporariamente, após feita a atualização em todos os bancos de clientes, deixará de ser chamado esse método

                        Retorno = Atualizar_Old()

                        ' Atualizar_Old reports script failures as text but rethrows other errors
                        ' as exceptions, which propagate out of Atualizar.
                        If modi.VerificaErro(Retorno) <> "" Then
                            Return Retorno
                        End If

                    End If

                    ' Resumption treats the stored value as the next list index, which works
                    ' because each script's Cod equals its position plus one: with 5 stored the
                    ' loop starts at index 5, the sixth script, and a first run starts at index 0.
                    For _i As Integer = CodigoDB To ListaSql.Count - 1
                        Query = ListaSql(_i)

                        Retorno = modi.ExecutaSQL(Query.Query)

                        If modi.VerificaErro(Retorno) <> "" Then
                            Return String.Format("Erro: SQL: {0} - {1}{2}{3}", Query.Cod, Query.Query, vbNewLine, Retorno)
                        End If

                        CodigoDB = Query.Cod

                        ' Saved after every successful script, so if script 8 fails the stored
                        ' value stays 7 and the next run retries script 8 first.
                        modi.ExecutaSQL("Update TAB_ConfiguradorGeral Set CodigoAtualizacaoDBNew = " & CodigoDB)

                    Next

                    Dim UsarControleCustoLote As Boolean = modi.PegaConfiguracao("UsarControleCustoLote", "B")
                    ' Views are rebuilt in full on every update with no checkpoint; which set is
                    ' returned depends on UsarControleCustoLote.
                    Dim Views = New Scripts_ERP.SQLsViews().RetornaQueryViews(UsarControleCustoLote)

                    For _i As Integer = 0 To Views.Count - 1
                        Query = Views(_i)

                        Retorno = modi.ExecutaSQL(Query.Query)

                        If modi.VerificaErro(Retorno) <> "" Then
                            Return String.Format("Erro: SQL Views: {0} - {1}{2}{3}", Query.Cod, Query.Query, vbNewLine, Retorno)
                        End If
                    Next

                    'Executar SQLs do PAF
                    Retorno = AtualizaPAF()
                    If modi.VerificaErro(Retorno) <> "" Then
                        Return Retorno
                    End If

                    ' All desktop menu statements are joined with line breaks and sent in a single
                    ' ExecutaSQL call.
                    _StringBuilder = New System.Text.StringBuilder()
                    Dim SQLsMenus = New Scripts_ERP.SQLsMenus()
                    Dim ListaSQLs = SQLsMenus.CarregaQuerySQL()

                    ListaSQLs.ForEach(Sub(_strsql) _StringBuilder.AppendLine(_strsql))

                    Retorno = modi.ExecutaSQL(_StringBuilder.ToString())

                    If modi.VerificaErro(Retorno) <> "" Then
                        Return String.Format("Erro: {0}", Retorno)
                    End If

                    ' Re-enables the three foreign keys; CHECK CONSTRAINT without WITH CHECK
                    ' enforces them for later writes but does not revalidate rows changed while
                    ' they were off.
                    Retorno = modi.ExecutaSQL(SQLAtivarFKs())

                    If modi.VerificaErro(Retorno) <> "" Then
                        Return String.Format("Erro: {0}", Retorno)
                    End If

                    ' Mobile menu statements run after the keys are back on, so they execute with
                    ' those constraints enforced.
                    Dim SQLsMenusMobile = New Scripts_ERP.SQLsMenusMobile()
                    Dim ListaSQLsMobile = SQLsMenusMobile.CarregaQuerySQL()

                    'Aproveitando a variavel _StringBuilder para reutilizacao.
                    _StringBuilder = New System.Text.StringBuilder()

                    ListaSQLsMobile.ForEach(Sub(_strsql) _StringBuilder.AppendLine(_strsql))

                    Retorno = modi.ExecutaSQL(_StringBuilder.ToString())

                    If modi.VerificaErro(Retorno) <> "" Then
                        Return String.Format("Erro: {0}", Retorno)
                    End If

                    'RODAR SQLs de atualização que envolvam diretório
                    Retorno = New Scripts_ERP.FuncoesAtualizacaoDataBase(modi, _dataBase, CodigoClientePlanoContratado).Atualizar()
                    If modi.VerificaErro(Retorno) <> "" Then
                        Return String.Format("Erro: {0}", Retorno)
                    End If

                    _StringBuilder = New System.Text.StringBuilder()

                    ' The version is recorded only after every script above succeeded, so a
                    ' failure leaves the old version and the whole update reruns next time,
                    ' relying on the checkpoints to skip finished scripts.
                    If Not String.IsNullOrEmpty(_versaoAplicacao) Then
                        modi.ExecutaSQL("Update TAB_ConfiguradorGeral Set VersaoAtual = '" & SqlTexto(_versaoAplicacao) & "', Serial = '" & SqlTexto(_dataBase.Serial) & "'")
                    End If

                    ' Default data is loaded only for a database created in this run, after the
                    ' full update has built its schema.
                    If CriouNovoBanco Then

                        Retorno = AtualizarDadosPadrao(_Connection.Server, _Connection.User, _Connection.Password, _dataBase.DataBaseName)

                        If modi.VerificaErro(Retorno) <> "" Then
                            Return String.Format("Erro: {0}", Retorno)
                        End If

                    End If

                    ' Databases with client code 1000 stop here, without any of the audit database
                    ' steps.
                    If _dataBase.CodigoCliente = 1000 Then
                        Continue For
                    End If

                    'CRIA O BANCO DE AUDITORIA CASO NÃO EXISTA
                    If String.IsNullOrEmpty(_dataBase.DataBaseAuditName) Then
                        ' The default audit name appends Auditoria to the database name, e.g. Loja
                        ' becomes LojaAuditoria; Write persists it to the connection store so
                        ' later runs reuse it.
                        _dataBase.DataBaseAuditName = String.Format("{0}Auditoria", _dataBase.DataBaseName)

                        _Connection.Write()
                    End If

                    ' Back to master to check for and create the audit database.
                    modi.StrSQL = String.Format(StrSQLFormat, _Connection.User, _Connection.Password, "master", _Connection.Server)

                    'CRIA O BANCO DE AUDITORIA CASO NÃO EXISTA
                    If String.IsNullOrEmpty(modi.PegaCampo("", "Name", "", "", "SELECT name FROM sys.databases Where name = '" & SqlTexto(_dataBase.DataBaseAuditName) & "'", "Cod")) Then

                        ' Same collation as the main database created by CriarBancoDados.
                        modi.ExecutaSQL("CREATE DATABASE " & SqlNome(_dataBase.DataBaseAuditName) & " COLLATE Latin1_General_CI_AS;")

                        Retorno = modi.ExecutaSQL("ALTER DATABASE " & SqlNome(_dataBase.DataBaseAuditName) & " SET AUTO_CLOSE OFF")

                        If modi.VerificaErro(Retorno) <> "" Then
                            Return String.Format("Erro: {0}", Retorno)
                        End If

                        ' Switches to the new audit database to build its tables; this full list
                        ' runs only when the audit database is created.
                        modi.StrSQL = String.Format(StrSQLFormat, _Connection.User, _Connection.Password, _dataBase.DataBaseAuditName, _Connection.Server)

                        Dim ListaTabelas = New Scripts_ERP.SQLsTabelasAuditoria().CarregaQuerySQLNewDataBase()

                        For _i As Integer = 0 To ListaTabelas.Count - 1
                            Retorno = modi.ExecutaSQL(ListaTabelas(_i).Query)

                            If modi.VerificaErro(Retorno) <> "" Then
                                Return String.Format("Erro: {0}", Retorno)
                            End If
                        Next

                    End If

                    'CODIGO DE ATUALIZACAO DE AUDITORIA
                    modi.StrSQL = String.Format(StrSQLFormat, _Connection.User, _Connection.Password, _dataBase.DataBaseAuditName, _Connection.Server)
                    ' Read from the audit database's own TAB_ConfiguradorGeral, independent of the
                    ' main database's keys; the loop below uses the same index-equals-Cod
                    ' resumption as the main list.
                    Dim CodigoDBAuditoria As Integer = modi.PegaConfiguracao("CodigoAtualizacaoDB", "N")

                    For _i As Integer = CodigoDBAuditoria To ListaSqlAuditoria.Count - 1
                        Query = ListaSqlAuditoria(_i)

                        Retorno = modi.ExecutaSQL(Query.Query)

                        If modi.VerificaErro(Retorno) <> "" Then
                            Return String.Format("Erro: SQL Auditoria: {0} - {1}{2}{3}", Query.Cod, Query.Query, vbNewLine, Retorno)
                        End If

                        CodigoDBAuditoria = Query.Cod

                        modi.ExecutaSQL("Update TAB_ConfiguradorGeral Set CodigoAtualizacaoDB = " & CodigoDBAuditoria)
                    Next

                End If

            Next
        End If

        ' Procedures are refreshed once after all databases, and only if at least one was updated
        ' in this run.
        If AtualizouBanco Then
            If Not String.IsNullOrEmpty(_Connection.Server) AndAlso Not String.IsNullOrEmpty(_Connection.User) AndAlso Not String.IsNullOrEmpty(_Connection.Password) Then
                'ATUALIZACAO DE PROCEDURES
                modi.StrSQL = String.Format(StrSQLFormat, _Connection.User, _Connection.Password, "master", _Connection.Server)

                ' Runs against master, set just above.
                Retorno = AtualizaProcedure()

                If modi.VerificaErro(Retorno) <> "" Then
                    Return Retorno
                End If

            End If
        End If

        Return String.Empty
    End Function

    ''' <summary>
    ''' Creates an empty database, builds its schema from SQLsNewDataBase and loads its base data;
    ''' the caller's Atualizar pass then applies the incremental scripts. Returns an empty string or
    ''' an error text and leaves modi.StrSQL on the new database.
    ''' </summary>
    Private Function CriarBancoDados(Servidor As String, Usuario As String, Senha As String, DataBaseName As String) As String

        Dim Retorno

        modi.StrSQL = String.Format(StrSQLFormat, Usuario, Senha, "master", Servidor)

        ' Checked after modi.StrSQL has already been switched to master.
        If String.IsNullOrEmpty(DataBaseName) Then
            Return "Erro: Nome do banco a ser criado não foi informado. Verifique! "
        End If

        ' SqlNome bracket-quotes the name, so names with spaces or brackets are accepted.
        Retorno = modi.ExecutaSQL("CREATE DATABASE " & SqlNome(DataBaseName) & " COLLATE Latin1_General_CI_AS")

        If modi.VerificaErro(Retorno) <> "" Then
            Return String.Format("Erro: {0}", Retorno)
        End If

        Retorno = modi.ExecutaSQL("ALTER DATABASE " & SqlNome(DataBaseName) & " SET AUTO_CLOSE OFF")

        If modi.VerificaErro(Retorno) <> "" Then
            Return String.Format("Erro: {0}", Retorno)
        End If

        modi.StrSQL = String.Format(StrSQLFormat, Usuario, Senha, DataBaseName, Servidor)

        ' Pauses five seconds before the first statements on the new database.
        Threading.Thread.Sleep(5000)

        Dim SQL_New = New Scripts_ERP.SQLsNewDataBase()
        Dim ListaTabelas = SQL_New.CarregaSQLNewDataBase()
        Dim Query = New Entidades.QuerySQL()

        For _i As Integer = 0 To ListaTabelas.Count - 1
            Query = ListaTabelas(_i)

            Retorno = modi.ExecutaSQL(Query.Query)

            If modi.VerificaErro(Retorno) <> "" Then
                Return String.Format("Erro: {0}", Retorno)
            End If
        Next

        Dim SQL_Dados = New Scripts_ERP.SQLsNewDataBaseDados()

        ' The base-data SQL is a single string sent in one call.
        Retorno = modi.ExecutaSQL(SQL_Dados.CarregaSQLsNewDataBaseDados())

        If modi.VerificaErro(Retorno) <> "" Then
            Return String.Format("Erro: {0}", Retorno)
        End If

        Return String.Empty

    End Function

    ''' <summary>
    ''' Runs the default-values SQL against the named database; Atualizar calls it only for
    ''' databases created in the same run.
    ''' </summary>
    Private Function AtualizarDadosPadrao(Servidor As String, Usuario As String, Senha As String, DataBaseName As String) As String

        Dim SQLNeWDB As New Scripts_ERP.SQLsNewDataBaseDados()

        modi.StrSQL = String.Format(StrSQLFormat, Usuario, Senha, DataBaseName, Servidor)

        Dim Retorno As Object = modi.ExecutaSQL(SQLNeWDB.CarregaSQLsValoresPadrao())

        If modi.VerificaErro(Retorno) <> "" Then
            Return String.Format("Erro: {0}", Retorno)
        End If

        Return String.Empty

    End Function

    ''' <summary>
    ''' Builds one batch that marks three foreign keys NOCHECK; each IF EXISTS guard skips a key
    ''' that isn't present, so the batch also runs on databases where those tables or keys don't
    ''' exist yet.
    ''' </summary>
    Private Function SQLDesativarFKs() As String
        Dim StringBuilder As String

        'SQLs para remover chaves estrangeiras
        StringBuilder = " IF EXISTS (SELECT * FROM sys.foreign_keys where name = 'FK_TAB_UsuariosAcessos_TAB_Menu_CodMenu' AND parent_object_id = OBJECT_ID('TAB_UsuariosAcessos')) "
        StringBuilder = StringBuilder & " BEGIN "
        StringBuilder = StringBuilder & "     ALTER TABLE TAB_UsuariosAcessos NOCHECK CONSTRAINT FK_TAB_UsuariosAcessos_TAB_Menu_CodMenu "
        StringBuilder = StringBuilder & " END "

        StringBuilder = StringBuilder & " IF EXISTS (SELECT * FROM sys.foreign_keys where name = 'FK_TAB_GeradorRelatorios_TAB_MenuSubTipo_CodMenuSubTipos' AND parent_object_id = OBJECT_ID('TAB_GeradorRelatorios')) "
        StringBuilder = StringBuilder & " BEGIN "
        StringBuilder = StringBuilder & "     ALTER TABLE TAB_GeradorRelatorios NOCHECK CONSTRAINT FK_TAB_GeradorRelatorios_TAB_MenuSubTipo_CodMenuSubTipos "
        StringBuilder = StringBuilder & " END "

        StringBuilder = StringBuilder & " IF EXISTS (SELECT * FROM sys.foreign_keys where name = 'FK_TAB_GeradorRelatorios_TAB_MenuTipo_CodMenuTipos' AND parent_object_id = OBJECT_ID('TAB_GeradorRelatorios')) "
        StringBuilder = StringBuilder & " BEGIN "
        StringBuilder = StringBuilder & "     ALTER TABLE TAB_GeradorRelatorios NOCHECK CONSTRAINT FK_TAB_GeradorRelatorios_TAB_MenuTipo_CodMenuTipos "
        StringBuilder = StringBuilder & " END "

        Return StringBuilder
    End Function

    ''' <summary>
    ''' Mirror of SQLDesativarFKs using CHECK CONSTRAINT, with the same guards so a missing key is
    ''' skipped.
    ''' </summary>
    Private Function SQLAtivarFKs() As String
        Dim StringBuilder As String

        'SQLs para reativar chaves estrangeiras
        StringBuilder = " IF EXISTS (SELECT * FROM sys.foreign_keys where name = 'FK_TAB_UsuariosAcessos_TAB_Menu_CodMenu' AND parent_object_id = OBJECT_ID('TAB_UsuariosAcessos')) "
        StringBuilder = StringBuilder & " BEGIN "
        StringBuilder = StringBuilder & "     ALTER TABLE TAB_UsuariosAcessos CHECK CONSTRAINT FK_TAB_UsuariosAcessos_TAB_Menu_CodMenu "
        StringBuilder = StringBuilder & " END "

        StringBuilder = StringBuilder & " IF EXISTS (SELECT * FROM sys.foreign_keys where name = 'FK_TAB_GeradorRelatorios_TAB_MenuSubTipo_CodMenuSubTipos' AND parent_object_id = OBJECT_ID('TAB_GeradorRelatorios')) "
        StringBuilder = StringBuilder & " BEGIN "
        StringBuilder = StringBuilder & "     ALTER TABLE TAB_GeradorRelatorios CHECK CONSTRAINT FK_TAB_GeradorRelatorios_TAB_MenuSubTipo_CodMenuSubTipos "
        StringBuilder = StringBuilder & " END "

        StringBuilder = StringBuilder & " IF EXISTS (SELECT * FROM sys.foreign_keys where name = 'FK_TAB_GeradorRelatorios_TAB_MenuTipo_CodMenuTipos' AND parent_object_id = OBJECT_ID('TAB_GeradorRelatorios')) "
        StringBuilder = StringBuilder & " BEGIN "
        StringBuilder = StringBuilder & "     ALTER TABLE TAB_GeradorRelatorios CHECK CONSTRAINT FK_TAB_GeradorRelatorios_TAB_MenuTipo_CodMenuTipos "
        StringBuilder = StringBuilder & " END "

        Return StringBuilder
    End Function

    ''' <summary>
    ''' Runs the PAF script list only when the PAF module is in the contracted plan, resuming from
    ''' CodigoAtualizacaoDBEXTPAF with the same index-equals-Cod rule; the plan is read from
    ''' whatever database modi.StrSQL currently points to.
    ''' </summary>
    Private Function AtualizaPAF() As String
        Dim nSQL_PAF = New Scripts_ERP.SQLsTabelasPAF()
        Dim nLista_PAF As List(Of Entidades.QuerySQL) = Nothing

        'SQLs DO PAF
        If ModuloMenuAtivo(Enumerados.ModuloMenuEnum.ModuloMenu.PAF) Then
            If nLista_PAF Is Nothing Then nLista_PAF = nSQL_PAF.CarregaQuerySQL

            Dim CodigoDBEXTPAF As Integer = modi.PegaConfiguracao("CodigoAtualizacaoDBEXTPAF", "N")

            For _i As Integer = CodigoDBEXTPAF To nLista_PAF.Count - 1
                Dim Query = nLista_PAF(_i)

                Dim Retorno = modi.ExecutaSQL(Query.Query)

                If modi.VerificaErro(Retorno) <> "" Then
                    Return String.Format("Erro: SQL PAF: {0} - {1}{2}{3}", Query.Cod, Query.Query, vbNewLine, Retorno)
                End If

                CodigoDBEXTPAF = Query.Cod

                ' Checkpoint saved after each script, so a failure resumes at that script on the
                ' next run.
                modi.ExecutaSQL("Update TAB_ConfiguradorGeral Set CodigoAtualizacaoDBEXTPAF = " & CodigoDBEXTPAF)
            Next
        End If

        Return String.Empty

    End Function

    ''' <summary>
    ''' Drops and recreates stored procedures on the current connection; each statement is sent
    ''' separately because CREATE PROCEDURE must be the first statement in its batch.
    ''' </summary>
    Private Function AtualizaProcedure() As String

        Dim strStringBuilder = New List(Of String)()
        Dim strSql As String

        'SEQUENCIA
        strSql = " IF(EXISTS (SELECT 1 FROM sys.procedures WHERE name = 'sp_AjustaSequencia')) "
        strSql += " " & vbTab & "DROP PROCEDURE sp_AjustaSequencia "
        strStringBuilder.Add(strSql)

        strSql = " IF(EXISTS (SELECT 1 FROM sys.procedures WHERE name = 'DisableIdentityCache')) "
        strSql += " " & vbTab & "DROP PROCEDURE DisableIdentityCache "
        strStringBuilder.Add(strSql)

        strSql = "CREATE PROCEDURE DisableIdentityCache as"
        strSql += " DBCC TRACEON (272, -1); "
        strStringBuilder.Add(strSql)

        ' sp_procoption marks the procedure to run automatically each time the SQL Server service
        ' starts, which requires it to live in master; Atualizar points modi.StrSQL there before
        ' calling this method.
        strSql = "exec sp_procoption @ProcName = 'DisableIdentityCache', "
        strSql += "@OptionName = 'STARTUP', @OptionValue = 'ON' "
        strStringBuilder.Add(strSql)

        For Each Strok In strStringBuilder
            Dim Retorno = modi.ExecutaSQL(Strok.ToString())
            If modi.VerificaErro(Retorno) <> "" Then
                ' Returns the text VerificaErro extracts, prefixed with Erro:, rather than the raw
                ' result.
                Return "Erro: " & modi.VerificaErro(Retorno)
            End If
        Next

        Return String.Empty

    End Function

    ''' <summary>
    ''' Legacy update path, called only when a database has no CodigoAtualizacaoDBNew checkpoint. It
    ''' recreates legacy procedures, runs five script lists each with its own checkpoint key, moves
    ''' user profile images once and writes AES-encrypted copies of user and contact passwords.
    ''' Script failures are returned as text; any exception is rethrown with its stack trace
    ''' appended to the message.
    ''' </summary>
    Private Function Atualizar_Old()

        Dim Retorno
        Dim SQL As String

        Try

            'SQLs da Estrutura do banco de dados
            Dim SQLs = New Scripts_ERP.Desativado.SQLsTabelas()
            Dim Lista As List(Of Entidades.QuerySQL) = SQLs.CarregaQuerySQL

            'SQLs do CRM
            Dim SQLsCRM = New Scripts_ERP.Desativado.SQLSTabelasCRM()
            Dim ListaCRM As List(Of Entidades.QuerySQL) = Nothing

            'SQLs da EvraLixFrota
            Dim SQLDSiFrota = New Scripts_ERP.Desativado.SQLsTabelasEvraLixFrota()
            Dim ListaEvraLixFrota As List(Of Entidades.QuerySQL) = Nothing

            'SQLs dos Postos
            Dim SQLsPostos = New Scripts_ERP.Desativado.SQLsTabelasPostos()
            Dim ListaPostos As List(Of Entidades.QuerySQL) = Nothing

            'SQLs da Agropecuaria
            Dim SQLsAgro = New Scripts_ERP.Desativado.SQLsTabelasAgro()
            Dim ListaAgro As List(Of Entidades.QuerySQL) = Nothing

            'SQLs das Stored Procedures
            Dim SQLsProc = New Scripts_ERP.Desativado.SQLsProcedures()

            Dim Query As New Entidades.QuerySQL

            'ATUALIZACAO DE PROCEDURES
            For Each Strok In SQLsProc.RetornaProcedure()
                ' Procedures run in full every time, before the table scripts.
                Retorno = modi.ExecutaSQL(Strok)
                If modi.VerificaErro(Retorno) <> "" Then
                    Return String.Format("Erro: Erro ao executar os SQLs Procedures {0}", Retorno)
                End If
            Next

            '********************************* ATUALIZACAO DE TABELAS *********************
            Dim CodigoDB As Integer = modi.PegaConfiguracao("CodigoAtualizacaoDB", "N")

            ' Each of the five lists resumes from its own key in TAB_ConfiguradorGeral, treating
            ' the stored Cod as the next index.
            For _i As Integer = CodigoDB To Lista.Count - 1
                Query = Lista(_i)

                Retorno = modi.ExecutaSQL(Query.Query)

                If modi.VerificaErro(Retorno) <> "" Then
                    Return String.Format("Erro: SQL: {0} - {1}{2}{3}", Query.Cod, Query.Query, vbNewLine, Retorno)
                End If

                CodigoDB = Query.Cod

                modi.ExecutaSQL("Update TAB_ConfiguradorGeral Set CodigoAtualizacaoDB = " & CodigoDB)
            Next

            'SQLS DO CRM
            If ListaCRM Is Nothing Then ListaCRM = SQLsCRM.CarregaQuerySQL

            Dim CodigoDBCRM As Integer = modi.PegaConfiguracao("CodigoAtualizacaoDBCRM", "N")

            For _i As Integer = CodigoDBCRM To ListaCRM.Count - 1
                Query = ListaCRM(_i)

                Retorno = modi.ExecutaSQL(Query.Query)

                If modi.VerificaErro(Retorno) <> "" Then
                    Return String.Format("Erro: SQL CRM: {0} - {1}{2}{3}", Query.Cod, Query.Query, vbNewLine, Retorno)
                End If

                CodigoDBCRM = Query.Cod

                modi.ExecutaSQL("Update TAB_ConfiguradorGeral Set CodigoAtualizacaoDBCRM = " & CodigoDBCRM)
            Next

            '*********************** ATUALIZACAO DE TABELAS EvraLixFrota
            If ListaEvraLixFrota Is Nothing Then ListaEvraLixFrota = SQLDSiFrota.CarregaQuerySQL

            Dim CodigoDBFrota As Integer = modi.PegaConfiguracao("CodigoAtualizacaoDBDSiFrota", "N")

            For _i As Integer = CodigoDBFrota To ListaEvraLixFrota.Count - 1
                Query = ListaEvraLixFrota(_i)

                Retorno = modi.ExecutaSQL(Query.Query)

                If modi.VerificaErro(Retorno) <> "" Then
                    Return String.Format("Erro: SQL Frota: {0} - {1}{2}{3}", Query.Cod, Query.Query, vbNewLine, Retorno)
                End If

                CodigoDBFrota = Query.Cod

                modi.ExecutaSQL("Update TAB_ConfiguradorGeral Set CodigoAtualizacaoDBDSiFrota = " & CodigoDBFrota)
            Next

            '**********************ATUALIZACAO DE TABELAS POSTOS
            If ListaPostos Is Nothing Then ListaPostos = SQLsPostos.CarregaQuerySQL

            Dim CodigoDBPostos As Integer = modi.PegaConfiguracao("CodigoAtualizacaoDBEXTPostos", "N")

            For _i As Integer = CodigoDBPostos To ListaPostos.Count - 1
                Query = ListaPostos(_i)

                Retorno = modi.ExecutaSQL(Query.Query)

                If modi.VerificaErro(Retorno) <> "" Then
                    Return String.Format("Erro: SQL Postos: {0} - {1}{2}{3}", Query.Cod, Query.Query, vbNewLine, Retorno)
                End If

                CodigoDBPostos = Query.Cod

                modi.ExecutaSQL("Update TAB_ConfiguradorGeral Set CodigoAtualizacaoDBEXTPostos = " & CodigoDBPostos)
            Next

            '*********************** ATUALIZACAO DE TABELAS AGRO
            If ListaAgro Is Nothing Then ListaAgro = SQLsAgro.CarregaQuerySQL

            Dim CodigoDBEXTAgro As Integer = modi.PegaConfiguracao("CodigoAtualizacaoDBEXTAgro", "N")

            For _i As Integer = CodigoDBEXTAgro To ListaAgro.Count - 1
                Query = ListaAgro(_i)

                Retorno = modi.ExecutaSQL(Query.Query)

                If modi.VerificaErro(Retorno) <> "" Then
                    Return String.Format("Erro: SQL Agro: {0} - {1}{2}{3}", Query.Cod, Query.Query, vbNewLine, Retorno)
                End If

                CodigoDBEXTAgro = Query.Cod

                modi.ExecutaSQL("Update TAB_ConfiguradorGeral Set CodigoAtualizacaoDBEXTAgro = " & CodigoDBEXTAgro)
            Next

            'Atualiza as imagens dos usuários para o novo diretório no servidor
            If Not CBool(modi.PegaConfiguracao("ImagemUsuarioConvertida", "B")) And CodigoClientePlanoContratado > 0 Then
                ' Runs once per database: the ImagemUsuarioConvertida flag is set afterwards even
                ' when no user had an image, and a client code above 0 is required because it
                ' forms the new folder path.
                SQL = "Select Cod, ImagemPerfil From TAB_Usuarios Where isnull(ImagemPerfil,'') <> '' "

                Dim tabEnd = modi.GeraTabela(SQL, "tab")

                If Not tabEnd Is Nothing AndAlso tabEnd.Rows.Count > 0 Then
                    Dim Diretorio As String = String.Empty

                    'Verificar pastas com arquivo de imagens, caso esteja vazio, esvaziar na TAB_Usuarios
                    'Caso exista, copiar a imagem para o novo local convertendo para JPG.
                    For Each dtRows As DataRow In tabEnd.Rows()

                        ' HttpContext.Current must be available, so this branch works only inside
                        ' a web request; paths are mapped relative to the current request.
                        Diretorio = HttpContext.Current.Server.MapPath("IMG/Usuarios/")

                        If File.Exists(Diretorio & dtRows("ImagemPerfil")) Then

                            Dim fs = New MemoryStream(File.ReadAllBytes(Diretorio & dtRows("ImagemPerfil")))

                            ' The new location is ../<client code>/Usuario/<user Cod>/ and the
                            ' file is always saved as ImagemPerfil_<Cod>.jpg.
                            Dim DiretorioNovoServidor As String = HttpContext.Current.Server.MapPath(String.Format("../{0}/Usuario/{1}/", CodigoClientePlanoContratado, dtRows("Cod")))
                            Dim ArquivoNome As String = String.Format("ImagemPerfil_{0}.jpg", dtRows("Cod"))

                            If Not Directory.Exists(DiretorioNovoServidor) Then
                                Directory.CreateDirectory(DiretorioNovoServidor)
                            End If

                            Dim bmp = New Bitmap(fs)

                            Dim srcWidth As Integer
                            Dim srcHeight As Integer

                            ' Fits the image inside 100x100 keeping its aspect ratio: 400x200
                            ' becomes 100x50, 150x300 becomes 50x100 and a square becomes 100x100.
                            ' The division is floating point and the assignment to Integer rounds,
                            ' e.g. 333x200 gives 20000/333 ≈ 60.06, stored as 60.
                            If bmp.Width > bmp.Height Then
                                srcWidth = 100
                                srcHeight = (bmp.Height * 100) / bmp.Width
                            Else
                                srcWidth = (bmp.Width * 100) / bmp.Height
                                srcHeight = 100
                            End If

                            Dim ScaledBmp As New Bitmap(srcWidth, srcHeight)

                            Using g As Graphics = Graphics.FromImage(ScaledBmp)

                                ' SourceCopy writes pixels without blending, and bicubic
                                ' interpolation is used for the downscale.
                                g.CompositingQuality = Drawing2D.CompositingQuality.HighSpeed
                                g.InterpolationMode = InterpolationMode.HighQualityBicubic
                                g.CompositingMode = CompositingMode.SourceCopy
                                g.DrawImage(bmp, 0, 0, srcWidth, srcHeight)

                                Using ms As New MemoryStream()
                                    ScaledBmp.Save(ms, ImageFormat.Jpeg)
                                    ScaledBmp.Save(String.Format("{0}\\{1}", DiretorioNovoServidor, ArquivoNome), ImageFormat.Jpeg)

                                    ScaledBmp.Dispose()
                                End Using

                            End Using

                            bmp.Dispose()
                            fs.Dispose()

                            ' The row now stores only the file name; the folder is derived from
                            ' the client and user codes.
                            modi.ExecutaSQL("Update TAB_Usuarios Set ImagemPerfil = '" & ArquivoNome & "' Where Cod = " & dtRows("Cod"))

                        Else
                            ' A referenced file that is missing clears the user's image field.
                            modi.ExecutaSQL("Update TAB_Usuarios Set ImagemPerfil = '' Where Cod = " & dtRows("Cod"))
                        End If
                    Next

                    ' The old image folder is deleted recursively after all rows are handled,
                    ' including any files no row referenced.
                    If Directory.Exists(Diretorio) Then
                        Directory.Delete(Diretorio, True)
                    End If
                End If

                modi.ExecutaSQL("Update TAB_ConfiguradorGeral Set ImagemUsuarioConvertida = 1")

            End If

            'Tratamento de senhas
            SQL = "Select Cod, isnull(Senha,'') as Senha, isnull(SenhaLiberacao,'') as SenhaLiberacao From TAB_Usuarios  "

            Dim tab = modi.GeraTabela(SQL, "tab")

            If Not tab Is Nothing AndAlso tab.Rows.Count > 0 Then
                For Each dtRows As DataRow In tab.Rows()
                    ' Each stored password is decrypted with the older scheme and re-encrypted
                    ' with AES into the SenhaNew and SenhaLiberacaoNew columns; the original
                    ' columns are left unchanged and blank values stay blank.
                    Dim Senha As String = MOD_Modulo.DecryptText(dtRows("Senha"))
                    Dim SenhaLiberacao As String = MOD_Modulo.DecryptText(dtRows("SenhaLiberacao"))

                    If (Not String.IsNullOrWhiteSpace(Senha)) Then
                        Senha = MOD_Modulo.EncryptText_AES(Senha)
                    End If

                    If (Not String.IsNullOrWhiteSpace(SenhaLiberacao)) Then
                        SenhaLiberacao = MOD_Modulo.EncryptText_AES(SenhaLiberacao)
                    End If

                    modi.ExecutaSQL("Update TAB_Usuarios Set SenhaNew = '" & Senha & "', SenhaLiberacaoNew = '" & SenhaLiberacao & "' Where Cod = " & dtRows("Cod"))

                Next
            End If

            'Tratamento de senhas contatos
            SQL = "Select Cod, Senha From TAB_Contatos Where isnull(Senha,'') <> '' "

            Dim tabContatos = modi.GeraTabela(SQL, "tab")

            If Not tabContatos Is Nothing AndAlso tabContatos.Rows.Count > 0 Then
                For Each dtRows As DataRow In tabContatos.Rows()
                    ' Contacts get the same conversion into SenhaNew, limited to rows with a
                    ' non-empty password.
                    Dim Senha As String = MOD_Modulo.DecryptText(dtRows("Senha"))

                    If (Not String.IsNullOrWhiteSpace(Senha)) Then
                        Senha = MOD_Modulo.EncryptText_AES(Senha)
                    End If

                    modi.ExecutaSQL("Update TAB_Contatos Set SenhaNew = '" & Senha & "' Where Cod = " & dtRows("Cod"))

                Next
            End If

        Catch ex As Exception
            ' Message and stack trace are combined into a new exception, so the caller sees the
            ' original location only in the text.
            Dim Mensagem As String = ex.Message

            If Not String.IsNullOrWhiteSpace(ex.StackTrace) Then
                Mensagem = Mensagem & "  |   " & ex.StackTrace
            End If

            Throw New Exception(Mensagem)
        End Try

        Return String.Empty
    End Function

    ''' <summary>
    ''' Converts a legacy conn.webinfo file in the application base directory into the Connection
    ''' store, only when no connection file exists yet. The file's first row holds encrypted values
    ''' in fixed columns: 0 server, 1 database, 2 audit database, 3 user, 4 password, 5 external
    ''' system address, 7 client serial. After writing the new store the old file is deleted and the
    ''' external address is saved into the database; any exception from that update is caught
    ''' without being reported.
    ''' </summary>
    Private Sub ConverterArquivoConnWebinfo(ByRef connection As Jalritor.Util.Conn.Connection)

        If Not connection.VerificaExistenciaArquivoConn() Then

            Dim caminhoArquivoWebinfo As String = AppDomain.CurrentDomain.BaseDirectory & "conn.webinfo"

            If File.Exists(caminhoArquivoWebinfo) Then

                Dim arquivoConfig As New Data.DataSet()
                arquivoConfig.ReadXml(caminhoArquivoWebinfo)

                If arquivoConfig.Tables(0).Rows.Count > 0 Then

                    Dim Server = MOD_Modulo.DecryptText(arquivoConfig.Tables(0).Rows(0)(0))
                    Dim DataBase = MOD_Modulo.DecryptText(arquivoConfig.Tables(0).Rows(0)(1))
                    Dim DatabaseAudit = MOD_Modulo.DecryptText(arquivoConfig.Tables(0).Rows(0)(2))
                    Dim User = MOD_Modulo.DecryptText(arquivoConfig.Tables(0).Rows(0)(3))
                    Dim Password = MOD_Modulo.DecryptText(arquivoConfig.Tables(0).Rows(0)(4))
                    Dim CodCliente = MOD_Modulo.DecryptText(arquivoConfig.Tables(0).Rows(0)(7))

                    Dim codClienteInteiro As Integer = 0

                    ' The serial 1000 maps to client code 1000; otherwise the code is the text
                    ' between the first character and the first dash, e.g. A123-XYZ gives IndexOf
                    ' 4 and Substring(1, 3) = 123. A serial without a dash leaves 0.
                    If Not String.IsNullOrEmpty(CodCliente) Then

                        If CodCliente.Equals("1000") Then
                            codClienteInteiro = 1000
                        Else

                            If CodCliente.Contains("-") Then
                                codClienteInteiro = CodCliente.Substring(1, CodCliente.IndexOf("-") - 1)
                            End If

                        End If

                    End If

                    connection.Server = Server
                    connection.User = User
                    connection.Password = Password
                    ' Replaces any database list with a single entry built from the file.
                    connection.DataBase = New List(Of Jalritor.Util.Conn.DataBase)

                    Dim dataBase1 As New Jalritor.Util.Conn.DataBase
                    dataBase1.Cod = connection.DataBase.Count + 1
                    dataBase1.DataBaseName = DataBase
                    dataBase1.DataBaseAuditName = DatabaseAudit
                    dataBase1.Serial = CodCliente
                    dataBase1.CodigoCliente = codClienteInteiro
                    connection.DataBase.Add(dataBase1)

                    ' The store is written before the file is deleted, so if Write throws,
                    ' conn.webinfo is still there for the next attempt.
                    connection.Write()
                    File.Delete(caminhoArquivoWebinfo)

                    Dim StrSQL As String = String.Format("Persist Security Info=False;User ID={0};Password={1};Initial Catalog={2};Data Source={3};Connection TimeOut=200", User, Password, DataBase, Server)
                    Dim sqlConnection As New SqlClient.SqlConnection(StrSQL)

                    sqlConnection.Open()

                    ' Parameterized, so the decrypted address needs no quoting; the timeout is
                    ' raised for this single command.
                    Dim sqlCommand As New SqlClient.SqlCommand("Update TAB_ConfiguradorGeral Set EnderecoExternoSistema = @EnderecoExternoSistema", sqlConnection)
                    sqlCommand.Parameters.AddWithValue("@EnderecoExternoSistema", MOD_Modulo.DecryptText(arquivoConfig.Tables(0).Rows(0)(5)))
                    sqlCommand.CommandTimeout = 9999
                    Try

                        sqlCommand.ExecuteNonQuery()
                    Catch ex As Exception

                    Finally
                        If sqlConnection.State = ConnectionState.Open Then
                            sqlConnection.Close()
                        End If
                    End Try

                End If

                arquivoConfig.Dispose()

            End If

        End If

    End Sub

    ''' <summary>
    ''' Applies the PDV table scripts to the database named by the caller's connection string,
    ''' resuming from CodigoAtualizacaoDB with the index-equals-Cod rule and saving the checkpoint
    ''' after each script; returns an empty string or an error text.
    ''' </summary>
    Public Function AtualizarPDV(StrSQL As String)

        modi.StrSQL = StrSQL

        Dim Retorno

        Dim SQLs = New Scripts_PDV.SQLsTabelas()
        Dim Lista As List(Of Entidades.QuerySQL) = SQLs.CarregaQuerySQL
        Dim Query As New Entidades.QuerySQL()

        Dim CodigoDB As Integer = modi.PegaConfiguracao("CodigoAtualizacaoDB", "N")

        For _i As Integer = CodigoDB To Lista.Count - 1
            Query = Lista(_i)

            Retorno = modi.ExecutaSQL(Query.Query)

            If modi.VerificaErro(Retorno) <> "" Then
                Return String.Format("Erro: SQL: {0} - {1}{2}{3}", Query.Cod, Query.Query, vbNewLine, Retorno)
            End If

            CodigoDB = Query.Cod

            modi.ExecutaSQL("Update TAB_ConfiguradorGeral Set CodigoAtualizacaoDB = " & CodigoDB)
        Next

        Return String.Empty

    End Function

    Public Function CriarDataBasePDV(StrSQL As String, DataBaseName As String) As String

        ' Reaches master by text replacement, so the string must contain exactly Initial
        ' Catalog=<DataBaseName>; otherwise it stays unchanged and CREATE DATABASE runs against
        ' the original catalog.
        StrSQL = StrSQL.Replace("Initial Catalog=" & DataBaseName, "Initial Catalog=master")

        modi.StrSQL = StrSQL

        Dim Retorno

        If String.IsNullOrEmpty(DataBaseName) Then
            Return "Erro: Nome do banco a ser criado não foi informado. Verifique! "
        End If

        Retorno = modi.ExecutaSQL("CREATE DATABASE " & SqlNome(DataBaseName) & " COLLATE Latin1_General_CI_AS")

        If modi.VerificaErro(Retorno) <> "" Then
            Return String.Format("Erro: {0}", Retorno)
        End If

        Retorno = modi.ExecutaSQL("ALTER DATABASE " & SqlNome(DataBaseName) & " SET AUTO_CLOSE OFF")

        If modi.VerificaErro(Retorno) <> "" Then
            Return String.Format("Erro: {0}", Retorno)
        End If

        ' Switches to the new database by the reverse text replacement.
        modi.StrSQL = modi.StrSQL.Replace("Initial Catalog=master", "Initial Catalog=" & DataBaseName)

        Dim SQL_New = New Scripts_PDV.SQLsNewDataBase()
        Dim ListaTabelas = SQL_New.CarregaSQLNewDataBase()
        Dim Query As New Entidades.QuerySQL()

        For _i As Integer = 0 To ListaTabelas.Count - 1
            Query = ListaTabelas(_i)

            Retorno = modi.ExecutaSQL(Query.Query)

            If modi.VerificaErro(Retorno) <> "" Then
                Return String.Format("Erro: {0}", Retorno)
            End If
        Next

        ' Seeds the configuration row with checkpoint 0 so AtualizarPDV runs every PDV script from
        ' index 0.
        Retorno = modi.ExecutaSQL("Insert Into TAB_ConfiguradorGeral (Cod, CodigoAtualizacaoDB) values (1,0)")

        If modi.VerificaErro(Retorno) <> "" Then
            Return String.Format("Erro: {0}", Retorno)
        End If

        Retorno = AtualizarPDV(modi.StrSQL)

        If modi.VerificaErro(Retorno) <> "" Then
            Return String.Format("Erro: {0}", Retorno)
        End If

        Return String.Empty

    End Function

End Class
