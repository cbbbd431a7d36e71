' Produces an ordered list of DDL statements that build the posto schema. The statements create
' tanks, pumps and nozzles tables, restructure them by renaming tables and moving key columns, add
' columns, and create pump seal and daily measurement tables. CarregaQuerySQL wraps each statement
' in a QuerySQL and numbers it from 1 in list order. Later statements refer to tables, indexes and
' columns by the names that earlier ones give them, so the order must not change. Only the schema
' creation checks whether its object already exists; every CREATE TABLE and CREATE INDEX assumes
' it does not.
Imports AtualizacaoDataBase.Entidades
Namespace Scripts_ERP.Desativado
Class SQLsTabelasPostos

    ''' <summary>
    ''' Each element of the returned list is one complete statement, meant to be run as its own
    ''' batch.
    ''' </summary>
    Private Function RetornaQuerySQL() As ArrayList

        Dim tempColecao As New ArrayList
        Dim tempString As String

        tempString = " IF NOT EXISTS (Select name From sys.schemas Where name = 'posto') "
        tempString = tempString & " BEGIN "
        ' CREATE SCHEMA must stand alone in a batch, so it is run through EXEC so that it can sit
        ' inside the IF existence check.
        tempString = tempString & " EXEC ('CREATE SCHEMA [posto]') "
        tempString = tempString & " END;"
        tempColecao.Add(tempString)

        tempString = " CREATE TABLE [posto].[TAB_Tanques]( "
        tempString = tempString & "    [Cod] [Int] Not NULL, "
        tempString = tempString & "    [CodEmpresas] [Int] Not NULL, "
        tempString = tempString & "    [Abreviatura] [varchar](10) NULL, "
        tempString = tempString & "    [Descricao] [varchar](50) NULL, "
        tempString = tempString & "    [CodProdutos] [Int] Not NULL, "
        tempString = tempString & " Constraint [PK_TAB_Tanques] PRIMARY KEY CLUSTERED "
        tempString = tempString & " ("
        tempString = tempString & "    [Cod] Asc"
        tempString = tempString & " )"
        tempString = tempString & " ) On [PRIMARY]"
        tempColecao.Add(tempString)

        ' Despite the FK_ prefix, this is a plain nonclustered index and no foreign key constraint
        ' is declared. Index names only need to be unique per table, which is why FK_TAB_Empresas
        ' is reused on several tables.
        tempString = "CREATE NONCLUSTERED INDEX FK_TAB_Empresas ON posto.TAB_Tanques "
        tempString = tempString & "  ( "
        tempString = tempString & " 	CodEmpresas ASC "
        tempString = tempString & "  ) ON [PRIMARY] "
        tempColecao.Add(tempString)

        tempString = " CREATE NONCLUSTERED INDEX FK_TAB_Produtos ON posto.TAB_Tanques "
        tempString = tempString & " ( "
        tempString = tempString & " 	CodProdutos ASC "
        tempString = tempString & " ) ON [PRIMARY] "
        tempColecao.Add(tempString)

        ' This table is created with a CodTanques link and is renamed to TAB_Bombas further down
        ' the list. Its final shape is therefore set by the later statements.
        tempString = " CREATE TABLE [posto].[TAB_TanquesBombas]("
        tempString = tempString & "    [Cod] [Int] Not NULL, "
        tempString = tempString & "    [CodTanques] [Int] Not NULL, "
        tempString = tempString & "    [Abreviatura] [varchar](10) NULL, "
        tempString = tempString & "    [Descricao] [varchar](50) NULL, "
        tempString = tempString & " Constraint [PK_TAB_TanquesBombas] PRIMARY KEY CLUSTERED "
        tempString = tempString & " ("
        tempString = tempString & "        [Cod] Asc"
        tempString = tempString & " )"
        tempString = tempString & " ) On [PRIMARY]"
        tempColecao.Add(tempString)

        tempString = " CREATE NONCLUSTERED INDEX FK_TAB_Tanques ON posto.TAB_TanquesBombas "
        tempString = tempString & " ( "
        tempString = tempString & "     CodTanques ASC "
        tempString = tempString & " ) ON [PRIMARY]; "
        tempColecao.Add(tempString)

        tempString = " CREATE TABLE [posto].[TAB_TanquesBombasBicos]("
        tempString = tempString & "    [Cod] [Int] Not NULL, "
        tempString = tempString & "    [CodTanquesBombas] [Int] Not NULL, "
        tempString = tempString & "    [Abreviatura] [varchar](10) NULL, "
        tempString = tempString & "    [Descricao] [varchar](50) NULL, "
        tempString = tempString & " Constraint [PK_TAB_TanquesBombasBicos] PRIMARY KEY CLUSTERED "
        tempString = tempString & " ("
        tempString = tempString & "    [Cod] Asc"
        tempString = tempString & " )"
        tempString = tempString & " ) On [PRIMARY]"
        tempColecao.Add(tempString)

        tempString = " CREATE NONCLUSTERED INDEX FK_TAB_TanquesBombas ON posto.TAB_TanquesBombasBicos "
        tempString = tempString & " ( "
        tempString = tempString & "    CodTanquesBombas ASC "
        tempString = tempString & "  ) ON [PRIMARY]; "
        tempColecao.Add(tempString)


        'Renomeia a tabela TAB_TanquesBombas para TAB_Bombas e apaga a coluna CodTanques
        tempColecao.Add(" EXEC sp_rename 'posto.TAB_TanquesBombas', 'TAB_Bombas' ")
        ' This must use the new table name because the rename in the previous statement has
        ' already run. The 'INDEX' argument renames the primary key index to match the new table
        ' name.
        tempColecao.Add(" EXEC sp_rename 'posto.TAB_Bombas.PK_TAB_TanquesBombas', 'PK_TAB_Bombas', 'INDEX'")
        ' The index on CodTanques has to be dropped before the column, or the following DROP
        ' COLUMN fails.
        tempColecao.Add(" DROP INDEX posto.TAB_Bombas.FK_TAB_Tanques ")
        tempColecao.Add(" ALTER TABLE posto.TAB_Bombas DROP COLUMN CodTanques ")

        'Renomeia a tabela TAB_TanquesBombasBicos para TAB_BombasBicos e apaga a coluna CodTanquesBombas
        tempColecao.Add(" EXEC sp_rename 'posto.TAB_TanquesBombasBicos', 'TAB_BombasBicos' ")
        tempColecao.Add(" EXEC sp_rename 'posto.TAB_BombasBicos.PK_TAB_TanquesBombasBicos', 'PK_TAB_BombasBicos', 'INDEX'")
        tempColecao.Add(" DROP INDEX posto.TAB_BombasBicos.FK_TAB_TanquesBombas ")
        tempColecao.Add(" ALTER TABLE posto.TAB_BombasBicos DROP COLUMN CodTanquesBombas ")
        ' The new link column is added as nullable, which lets the ALTER succeed even when the
        ' table already holds rows.
        tempColecao.Add(" ALTER TABLE posto.TAB_BombasBicos ADD CodBombas int ")

        tempString = " CREATE NONCLUSTERED INDEX FK_TAB_Bombas ON posto.TAB_BombasBicos "
        tempString = tempString & " ( "
        tempString = tempString & "    CodBombas ASC "
        tempString = tempString & "  ) ON [PRIMARY]; "
        tempColecao.Add(tempString)

        ' After this step each nozzle row can point to both its pump (CodBombas) and its tank
        ' (CodTanques), replacing the old link through TanquesBombas.
        tempColecao.Add(" ALTER TABLE posto.TAB_BombasBicos ADD CodTanques int ")

        tempString = " CREATE NONCLUSTERED INDEX FK_TAB_Tanques ON posto.TAB_BombasBicos "
        tempString = tempString & " ( "
        tempString = tempString & "    CodTanques ASC "
        tempString = tempString & "  ) ON [PRIMARY]; "
        tempColecao.Add(tempString)


        'TAB_Tanques
        tempColecao.Add(" ALTER TABLE posto.TAB_Tanques ADD EstoqueInicial money ")

        'TAB_Bombas
        tempColecao.Add(" ALTER TABLE posto.TAB_Bombas ADD NumeroSerie varchar(50) ")
        tempColecao.Add(" ALTER TABLE posto.TAB_Bombas ADD Fabricante varchar(50) ")
        tempColecao.Add(" ALTER TABLE posto.TAB_Bombas ADD Modelo varchar(50) ")
        tempColecao.Add(" ALTER TABLE posto.TAB_Bombas ADD TipoMedicao tinyint ")
        ' CodEmpresas is added as nullable here, unlike the NOT NULL CodEmpresas in the CREATE
        ' TABLE of TAB_Tanques.
        tempColecao.Add(" ALTER TABLE posto.TAB_Bombas ADD CodEmpresas int ")

        tempString = " CREATE NONCLUSTERED INDEX FK_TAB_Empresas ON posto.TAB_Bombas "
        tempString = tempString & " ( "
        tempString = tempString & "    CodEmpresas ASC "
        tempString = tempString & "  ) ON [PRIMARY]; "
        tempColecao.Add(tempString)


        'TAB_BombasLacres
        tempString = " CREATE TABLE [posto].[TAB_BombasLacres]( "
        ' Cod has no IDENTITY, so whoever inserts rows must supply the key values, as with the
        ' other tables above.
        tempString = tempString & " 	[Cod] [int] NOT NULL, "
        tempString = tempString & " 	[Lacre] [varchar](30) NULL, "
        tempString = tempString & " 	[Data] [DateTime] NULL, "
        tempString = tempString & " 	[CodBombas] [int] NULL "
        tempString = tempString & " Constraint [PK_TAB_BombasLacres] PRIMARY KEY CLUSTERED "
        tempString = tempString & " ("
        tempString = tempString & "    [Cod] Asc"
        tempString = tempString & " )"
        tempString = tempString & " ) On [PRIMARY]"
        tempColecao.Add(tempString)

        tempString = " CREATE NONCLUSTERED INDEX FK_TAB_Bombas ON posto.TAB_BombasLacres "
        tempString = tempString & " ( "
        tempString = tempString & "    CodBombas ASC "
        tempString = tempString & "  ) ON [PRIMARY]; "
        tempColecao.Add(tempString)


        'TAB_MedicaoFisicaDiaria
        tempString = " CREATE TABLE [posto].[TAB_MedicaoFisicaDiaria]( "
        ' IDENTITY(1,1) makes the server generate Cod here, starting at 1, unlike the other posto
        ' tables.
        tempString = tempString & "    [Cod] [Int] IDENTITY(1,1) Not NULL, "
        tempString = tempString & "    [CodEmpresas] [Int] Not NULL, "
        tempString = tempString & "    [CodProdutos] [Int] Not NULL, "
        tempString = tempString & "    [CodTanques] [Int] Not NULL, "
        tempString = tempString & "    [CodBombasBicos] [Int] Not NULL, "
        tempString = tempString & "    [Data] [datetime] NULL, "
        tempString = tempString & "    [Leitura] [int] NULL, "
        tempString = tempString & " Constraint [PK_TAB_MedicaoFisicaDiaria] PRIMARY KEY CLUSTERED "
        tempString = tempString & " ("
        tempString = tempString & "    [Cod] Asc"
        tempString = tempString & " )"
        tempString = tempString & " ) On [PRIMARY]"
        tempColecao.Add(tempString)

        tempString = "CREATE NONCLUSTERED INDEX FK_TAB_Empresas ON posto.TAB_MedicaoFisicaDiaria "
        tempString = tempString & "  ( "
        tempString = tempString & " 	CodEmpresas ASC "
        tempString = tempString & "  ) ON [PRIMARY] "
        tempColecao.Add(tempString)

        tempString = " CREATE NONCLUSTERED INDEX FK_TAB_Produtos ON posto.TAB_MedicaoFisicaDiaria "
        tempString = tempString & " ( "
        tempString = tempString & " 	CodProdutos ASC "
        tempString = tempString & " ) ON [PRIMARY] "
        tempColecao.Add(tempString)

        tempString = " CREATE NONCLUSTERED INDEX FK_TAB_Tanques ON posto.TAB_MedicaoFisicaDiaria "
        tempString = tempString & " ( "
        tempString = tempString & " 	CodTanques ASC "
        tempString = tempString & " ) ON [PRIMARY] "
        tempColecao.Add(tempString)


        Return tempColecao

    End Function

    ''' <summary>
    ''' Numbers each statement by its position plus one. The list holds 33 statements, so the schema
    ''' check gets Cod 1, the TAB_Tanques creation gets Cod 2, and the last index on
    ''' TAB_MedicaoFisicaDiaria gets Cod 33.
    ''' </summary>
    Public Function CarregaQuerySQL() As List(Of QuerySQL)

        Dim tempQueryArrayList As ArrayList
        tempQueryArrayList = RetornaQuerySQL()

        Dim tempQueryColecao As List(Of QuerySQL)
        tempQueryColecao = New List(Of QuerySQL)

        For i As Integer = 0 To tempQueryArrayList.Count - 1
            ' ArrayList.Item returns Object, so passing it to the String parameter relies on
            ' implicit conversion.
            tempQueryColecao.Add(AdicionaQuerySQL((i + 1), tempQueryArrayList.Item(i)))
        Next

        Return tempQueryColecao

    End Function

    ''' <summary>
    ''' Copies the sequence number and the SQL text into a new QuerySQL without any checks.
    ''' </summary>
    Private Function AdicionaQuerySQL(ByVal _Cod As Integer, ByVal _Query As String) As QuerySQL

        Dim tempQuerySQL As New QuerySQL

        tempQuerySQL.Cod = _Cod
        tempQuerySQL.Query = _Query

        Return tempQuerySQL

    End Function

End Class
End Namespace
