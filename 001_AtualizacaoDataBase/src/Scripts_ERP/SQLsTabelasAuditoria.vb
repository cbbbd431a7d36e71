' Builds ordered lists of T-SQL statements for the audit table and wraps each one as an
' Entidades.QuerySQL numbered from 1 in list order. RetornaQuerySQL yields the upgrade script. It
' ensures the configuration table exists and rebuilds TAB_Auditoria through a temporary copy so
' its columns become NOT NULL. It then restores the rows, drops __MigrationHistory and adds a
' column. RetornaQuerySQLNewDataBase yields only the create-table and index statements. The
' statements rely on running one after another in list order.
Namespace Scripts_ERP
Partial Class SQLsTabelas

    ''' <summary>
    ''' Cod is one more than the entries already held, so the first call gets 1 and the third gets
    ''' 3; the numbering stays gapless only while entries are appended and never removed.
    ''' </summary>
    Private Sub SQLAdd(query As String)
        QuerySQL.Add(New Entidades.QuerySQL With {.Cod = QuerySQL.Count + 1, .Query = query})
    End Sub

End Class

Class SQLsTabelasAuditoria
    Private Function RetornaQuerySQL() As ArrayList
        Dim ListaSQL As New ArrayList
        Dim SQLs As String

        ' IF NOT EXISTS applies to the CREATE TABLE and the INSERT inside BEGIN ... END, so the
        ' row with 0 is added only when the table is created.
        SQLs = " IF NOT EXISTS (Select Name From sys.tables where name = 'TAB_ConfiguradorGeral') BEGIN "
        SQLs = SQLs & " CREATE TABLE [dbo].[TAB_ConfiguradorGeral]( "
        SQLs = SQLs & " 	[Cod] [int] IDENTITY(1,1) NOT NULL, "
        SQLs = SQLs & " 	[CodigoAtualizacaoDB] [int] NOT NULL, "
        SQLs = SQLs & " CONSTRAINT [PK_TAB_ConfiguradorGeral] PRIMARY KEY CLUSTERED "
        SQLs = SQLs & " ( "
        SQLs = SQLs & " 	[Cod] ASC "
        SQLs = SQLs & " )) ON [PRIMARY]; "
        SQLs = SQLs & " INSERT INTO TAB_ConfiguradorGeral (CodigoAtualizacaoDB) VALUES (0); END "
        ListaSQL.Add(SQLs)

        ' Copies every row, nulls included, into TAB_AuditoriaTemp before the drop; SELECT INTO
        ' fails if TAB_AuditoriaTemp already exists or TAB_Auditoria does not, and until the
        ' restore below this copy is the only place the old rows survive.
        SQLs = " Select * Into TAB_AuditoriaTemp From TAB_Auditoria; "
        SQLs = SQLs & " Drop Table TAB_Auditoria; "
        ListaSQL.Add(SQLs)

        ' Recreated with every column NOT NULL, so the restore below must supply a value for each
        ' one.
        SQLs = " CREATE TABLE [dbo].[TAB_Auditoria]( "
        SQLs = SQLs & " 	[Cod] [int] IDENTITY(1,1) NOT NULL, "
        SQLs = SQLs & " 	[Acao] [varchar](15) NOT NULL, "
        SQLs = SQLs & " 	[Texto] [varchar](2000) NOT NULL, "
        SQLs = SQLs & " 	[Objeto] [varchar](100) NOT NULL, "
        SQLs = SQLs & " 	[Chave] [varchar](30) NOT NULL, "
        SQLs = SQLs & " 	[Pagina] [varchar](100) NOT NULL, "
        SQLs = SQLs & " 	[CodUsuarios] [int] NOT NULL, "
        SQLs = SQLs & " 	[Data] [datetime] NOT NULL, "
        SQLs = SQLs & " 	[IP] [varchar](20) NOT NULL, "
        SQLs = SQLs & " CONSTRAINT [PK_TAB_Auditoria] PRIMARY KEY CLUSTERED "
        SQLs = SQLs & " ( "
        SQLs = SQLs & " 	[Cod] ASC "
        SQLs = SQLs & " )) ON [PRIMARY]; "
        ListaSQL.Add(SQLs)

        ' Both indexes are built on the still-empty table, before the rows are copied back into
        ' it.
        SQLs = " CREATE NONCLUSTERED INDEX IDX_CodUsuarios ON TAB_Auditoria "
        SQLs = SQLs & " ( "
        SQLs = SQLs & " 	CodUsuarios ASC "
        SQLs = SQLs & " ) ON [PRIMARY]; "
        ListaSQL.Add(SQLs)

        SQLs = " CREATE NONCLUSTERED INDEX IDX_Data ON TAB_Auditoria "
        SQLs = SQLs & " ( "
        SQLs = SQLs & " 	Data ASC "
        SQLs = SQLs & " ) ON [PRIMARY]; "
        ListaSQL.Add(SQLs)

        SQLs = " INSERT INTO TAB_Auditoria (Acao, Texto, Objeto, Chave, Pagina, CodUsuarios, Data, IP) "
        ' ISNULL turns old NULLs into empty strings or 0 so the rows pass the NOT NULL columns;
        ' Cod is left out, so IDENTITY renumbers the restored rows starting at 1.
        SQLs = SQLs & " 	Select isnull(Acao,''), "
        SQLs = SQLs & " 		   isnull(Texto,''), "
        SQLs = SQLs & " 		   isnull(Objeto,''), "
        SQLs = SQLs & " 		   isnull(Chave,''), "
        SQLs = SQLs & " 		   isnull(Pagina,''), "
        SQLs = SQLs & " 		   isnull(CodUsuarios,0), "
        ' Style 103 reads the text as day/month/year, giving 1 January 1900 for rows that had no
        ' date.
        SQLs = SQLs & " 		   isnull(Data, convert(datetime, '01/01/1900', 103)), "
        SQLs = SQLs & " 		   isnull(IP,'') "
        SQLs = SQLs & " 	From TAB_AuditoriaTemp; "
        ListaSQL.Add(SQLs)

        SQLs = " DROP TABLE TAB_AuditoriaTemp; "
        ListaSQL.Add(SQLs)

        ' The IF EXISTS keeps this step from failing on databases that never had the
        ' migration-history table.
        SQLs = " IF EXISTS (SELECT TABLE_NAME FROM INFORMATION_SCHEMA.TABLES "
        SQLs = SQLs & "             WHERE TABLE_SCHEMA = 'dbo' "
        SQLs = SQLs & "              and TABLE_NAME = '__MigrationHistory') "
        SQLs = SQLs & " 	BEGIN "
        SQLs = SQLs & " 		DROP TABLE dbo.__MigrationHistory "
        SQLs = SQLs & " 	End "
        ListaSQL.Add(SQLs)

        ' Runs without an existence check, and the added column is nullable, so existing rows get
        ' NULL.
        SQLs = "ALTER TABLE TAB_Auditoria ADD CodigoUsuarioPortal int; "
        ListaSQL.Add(SQLs)

        Return ListaSQL
    End Function

    Private Function RetornaQuerySQLNewDataBase() As ArrayList
        Dim ListaSQL As New ArrayList
        Dim SQLs As String

        ' Column widths here are narrower than in the upgrade script (Texto 200 against 2000,
        ' Objeto 30 against 100, Pagina 40 against 100), and CodigoUsuarioPortal is not created.
        SQLs = " CREATE TABLE [dbo].[TAB_Auditoria]( "
        SQLs = SQLs & " 	[Cod] [int] IDENTITY(1,1) NOT NULL, "
        SQLs = SQLs & " 	[Acao] [varchar](15) NOT NULL, "
        SQLs = SQLs & " 	[Texto] [varchar](200) NOT NULL, "
        SQLs = SQLs & " 	[Objeto] [varchar](30) NOT NULL, "
        SQLs = SQLs & " 	[Chave] [varchar](30) NOT NULL, "
        SQLs = SQLs & " 	[Pagina] [varchar](40) NOT NULL, "
        SQLs = SQLs & " 	[CodUsuarios] [int] NOT NULL, "
        SQLs = SQLs & " 	[Data] [datetime] NOT NULL, "
        SQLs = SQLs & " 	[IP] [varchar](20) NOT NULL, "
        SQLs = SQLs & " CONSTRAINT [PK_TAB_Auditoria] PRIMARY KEY CLUSTERED "
        SQLs = SQLs & " ( "
        SQLs = SQLs & " 	[Cod] ASC "
        SQLs = SQLs & " )) ON [PRIMARY]; "
        ListaSQL.Add(SQLs)

        SQLs = " CREATE NONCLUSTERED INDEX IDX_CodUsuarios ON TAB_Auditoria "
        SQLs = SQLs & " ( "
        SQLs = SQLs & " 	CodUsuarios ASC "
        SQLs = SQLs & " ) ON [PRIMARY]; "
        ListaSQL.Add(SQLs)

        SQLs = " CREATE NONCLUSTERED INDEX IDX_Data ON TAB_Auditoria "
        SQLs = SQLs & " ( "
        SQLs = SQLs & " 	Data ASC "
        SQLs = SQLs & " ) ON [PRIMARY]; "
        ListaSQL.Add(SQLs)

        Return ListaSQL
    End Function

    Public Function CarregaQuerySQL() As List(Of Entidades.QuerySQL)
        Dim Query As ArrayList
        Dim lista As New List(Of Entidades.QuerySQL)

        Query = RetornaQuerySQL()

        ' Each statement at index i gets Cod i + 1, so the nine upgrade statements are numbered 1
        ' to 9 in the order they must run.
        For i = 0 To Query.Count - 1
            lista.Add(AdicionaQuerySQL(i + 1, Query(i)))
        Next

        Return lista
    End Function

    Public Function CarregaQuerySQLNewDataBase() As List(Of Entidades.QuerySQL)
        Dim Query As ArrayList
        Dim lista As New List(Of Entidades.QuerySQL)

        Query = RetornaQuerySQLNewDataBase()

        ' Same numbering as the upgrade path; the three new-database statements get Cod 1 to 3.
        For i = 0 To Query.Count - 1
            lista.Add(AdicionaQuerySQL(i + 1, Query(i)))
        Next

        Return lista
    End Function

    ''' <summary>
    ''' Shared by both loaders, so the numbers in both lists come from the loop index alone and not
    ''' from any stored counter.
    ''' </summary>
    Private Function AdicionaQuerySQL(_Cod As Integer, _Query As String) As Entidades.QuerySQL
        Dim query As New Entidades.QuerySQL

        query.Cod = _Cod
        query.Query = _Query

        Return query
    End Function

End Class
End Namespace
