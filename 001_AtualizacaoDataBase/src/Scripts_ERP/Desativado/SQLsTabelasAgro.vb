' Builds the ordered list of T-SQL statements that first create the agro schema and its tables and
' then change them step by step on SQL Server. RetornaQuerySQL appends each statement as a string
' to an ArrayList in run order. CarregaQuerySQL walks that list and uses AdicionaQuerySQL to wrap
' each string in a QuerySQL entity numbered by its 1-based position. Nothing here opens a
' connection or executes SQL; the caller receives the numbered list and must run it in order.
' Later ALTER, index, foreign key and UPDATE statements depend on tables and columns created
' earlier in the list, and several depend on dbo tables outside the agro schema.
Imports System.Data.OleDb
Imports Jalritor.Util
Namespace Scripts_ERP.Desativado
''' <summary>
''' Holds no state, so every call to CarregaQuerySQL rebuilds the full statement list from scratch
''' and returns a new list with identical content.
''' </summary>
Friend Class SQLsTabelasAgro

#Region "Declarações de Variáveis - Tabelas"

    ''' <summary>
    ''' Assembles the statements in run order by reusing one string variable, _SQL. A plain
    ''' assignment resets it at the start of each statement and + extends it. Each finished
    ''' statement is added before _SQL is reassigned, so a missing Add silently drops a statement
    ''' and a missing reset glues two statements together. Short statements go straight into Add as
    ''' literals. The list order is both the run order and, through CarregaQuerySQL, the numbering.
    ''' </summary>
    Private Function RetornaQuerySQL() As ArrayList

        Dim _Lista As New ArrayList

        ' CREATE SCHEMA must be the only statement in its batch, so it runs through EXEC with a
        ' string argument. That lets it sit inside IF NOT EXISTS, so this first statement (Cod 1)
        ' does nothing when the agro schema already exists.
        Dim _SQL = " IF NOT EXISTS (Select name From sys.schemas Where name = 'agro') "
        ' Each fragment carries its own leading or trailing spaces because + joins strings with
        ' nothing in between; without them, keywords such as BEGIN and EXEC would run together
        ' into one token.
        _SQL = _SQL + " BEGIN "
        _SQL = _SQL + " EXEC ('CREATE SCHEMA [agro]') "
        _SQL = _SQL + " END;"

        _Lista.Add(_SQL)

        '##################################################################################
        '
        'Início Criação de tabelas diretas e sem dependência
        '
        '################################################################################## 

        _SQL = " CREATE TABLE [agro].[TAB_Propriedades]( "
        ' Every table here has the same shape: an int Cod with IDENTITY(1,1), so keys start at 1
        ' and rise by 1, a clustered primary key on Cod, and nullable other columns. Only the
        ' schema step checks for existence, so each CREATE TABLE expects its table to be absent
        ' when it runs. This one receives Cod 2.
        _SQL = _SQL + "    [Cod] [Int] IDENTITY(1,1) Not NULL, "
        _SQL = _SQL + "    [Descricao] [varchar](50) NULL, "
        _SQL = _SQL + "    [CodCidades] [Int] NULL "
        _SQL = _SQL + " Constraint [PK_TAB_Propriedades] PRIMARY KEY CLUSTERED "
        _SQL = _SQL + " ("
        _SQL = _SQL + "    [Cod] Asc"
        _SQL = _SQL + " )"
        _SQL = _SQL + " ) On [PRIMARY]"

        _Lista.Add(_SQL)

        ' The indexes named FK_* are ordinary nonclustered indexes on the referencing column, not
        ' foreign key constraints, so SQL Server does not check that CodCidades matches an
        ' existing row. Index names are scoped to their table, which is why names such as
        ' FK_TAB_Propriedades can repeat across several agro tables.
        _SQL = "CREATE NONCLUSTERED INDEX FK_TAB_Cidades ON agro.TAB_Propriedades "
        _SQL = _SQL + "  ( "
        _SQL = _SQL + " 	CodCidades ASC "
        _SQL = _SQL + "  ) ON [PRIMARY] "

        _Lista.Add(_SQL)

        ' Links a property row to a user and a company. All three link columns are nullable and
        ' unconstrained, and each gets its own index below so a lookup from any of them can use
        ' one.
        _SQL = " CREATE TABLE [agro].[TAB_PropriedadesEmpresas]( "
        _SQL = _SQL + "    [Cod] [Int] IDENTITY(1,1) Not NULL, "
        _SQL = _SQL + "    [CodUsuarios] [Int] NULL, "
        _SQL = _SQL + "    [CodPropriedades] [Int] NULL, "
        _SQL = _SQL + "    [CodEmpresas] [Int] NULL "
        _SQL = _SQL + " Constraint [PK_TAB_PropriedadesEmpresas] PRIMARY KEY CLUSTERED "
        _SQL = _SQL + " ("
        _SQL = _SQL + "    [Cod] Asc"
        _SQL = _SQL + " )"
        _SQL = _SQL + " ) On [PRIMARY]"

        _Lista.Add(_SQL)

        _SQL = "CREATE NONCLUSTERED INDEX FK_TAB_Usuarios ON agro.TAB_PropriedadesEmpresas "
        _SQL = _SQL + "  ( "
        _SQL = _SQL + " 	CodUsuarios ASC "
        _SQL = _SQL + "  ) ON [PRIMARY] "

        _Lista.Add(_SQL)

        _SQL = "CREATE NONCLUSTERED INDEX FK_TAB_Propriedades ON agro.TAB_PropriedadesEmpresas "
        _SQL = _SQL + "  ( "
        _SQL = _SQL + " 	CodPropriedades ASC "
        _SQL = _SQL + "  ) ON [PRIMARY] "

        _Lista.Add(_SQL)

        _SQL = "CREATE NONCLUSTERED INDEX FK_TAB_Empresas ON agro.TAB_PropriedadesEmpresas "
        _SQL = _SQL + "  ( "
        _SQL = _SQL + " 	CodEmpresas ASC "
        _SQL = _SQL + "  ) ON [PRIMARY] "

        _Lista.Add(_SQL)

        _SQL = " CREATE TABLE [agro].[TAB_Pluviometros]( "
        _SQL = _SQL + "    [Cod] [Int] IDENTITY(1,1) Not NULL, "
        _SQL = _SQL + "    [CodPropriedades] [Int] NULL, "
        _SQL = _SQL + "    [Descricao] [Varchar](50) NULL "
        _SQL = _SQL + " Constraint [PK_TAB_Pluviometros] PRIMARY KEY CLUSTERED "
        _SQL = _SQL + " ("
        _SQL = _SQL + "    [Cod] Asc"
        _SQL = _SQL + " )"
        _SQL = _SQL + " ) On [PRIMARY]"

        _Lista.Add(_SQL)

        _SQL = "CREATE NONCLUSTERED INDEX FK_TAB_Propriedades ON agro.TAB_Pluviometros "
        _SQL = _SQL + "  ( "
        _SQL = _SQL + " 	CodPropriedades ASC "
        _SQL = _SQL + "  ) ON [PRIMARY] "

        _Lista.Add(_SQL)

        ' AreaTotal and AreaProdutiva use money, a fixed-point type with four decimal places, so
        ' 12.34567 is stored as 12.3457; hours and quantities further down use the same type.
        ' Propria is a bit, so it holds 0, 1 or NULL.
        _SQL = " CREATE TABLE [agro].[TAB_Talhoes]( "
        _SQL = _SQL + "    [Cod] [Int] IDENTITY(1,1) Not NULL, "
        _SQL = _SQL + "    [CodPropriedades] [Int] NULL, "
        _SQL = _SQL + "    [CodEmpresas] [Int] NULL, "
        _SQL = _SQL + "    [Descricao] [Varchar] (50) NULL, "
        _SQL = _SQL + "    [AreaTotal] [Money] NULL, "
        _SQL = _SQL + "    [AreaProdutiva] [Money] NULL, "
        _SQL = _SQL + "    [Propria] [Bit] NULL, "
        _SQL = _SQL + "    [Proprietario] [Varchar] (50) NULL "
        _SQL = _SQL + " Constraint [PK_TAB_Talhoes] PRIMARY KEY CLUSTERED "
        _SQL = _SQL + " ("
        _SQL = _SQL + "    [Cod] Asc"
        _SQL = _SQL + " )"
        _SQL = _SQL + " ) On [PRIMARY]"

        _Lista.Add(_SQL)

        _SQL = "CREATE NONCLUSTERED INDEX FK_TAB_Propriedades ON agro.TAB_Talhoes "
        _SQL = _SQL + "  ( "
        _SQL = _SQL + " 	CodPropriedades ASC "
        _SQL = _SQL + "  ) ON [PRIMARY] "

        _Lista.Add(_SQL)

        _SQL = "CREATE NONCLUSTERED INDEX FK_TAB_Empresas ON agro.TAB_Talhoes "
        _SQL = _SQL + "  ( "
        _SQL = _SQL + " 	CodEmpresas ASC "
        _SQL = _SQL + "  ) ON [PRIMARY] "

        _Lista.Add(_SQL)

        ' ValorAquisicao, DataAquisicao, VidaUtil and ValorResidual are plain nullable columns. No
        ' computed column, default or check constraint relates them, so any calculation on them
        ' happens outside this schema.
        _SQL = " CREATE TABLE [agro].[TAB_Maquinas]( "
        _SQL = _SQL + "    [Cod] [Int] IDENTITY(1,1) Not NULL, "
        _SQL = _SQL + "    [CodPropriedades] [Int] NULL, "
        _SQL = _SQL + "    [CodCentrosCusto] [Int] NULL, "
        _SQL = _SQL + "    [Descricao] [Varchar] (50) NULL, "
        _SQL = _SQL + "    [Marca] [Varchar] (30) NULL, "
        _SQL = _SQL + "    [Ano] [Int] NULL, "
        _SQL = _SQL + "    [ValorAquisicao] [Money] NULL, "
        _SQL = _SQL + "    [DataAquisicao] [Datetime] NULL, "
        _SQL = _SQL + "    [VidaUtil] [Int] NULL, "
        _SQL = _SQL + "    [ValorResidual] [Money] NULL "
        _SQL = _SQL + " Constraint [PK_TAB_Maquinas] PRIMARY KEY CLUSTERED "
        _SQL = _SQL + " ("
        _SQL = _SQL + "    [Cod] Asc"
        _SQL = _SQL + " )"
        _SQL = _SQL + " ) On [PRIMARY]"

        _Lista.Add(_SQL)

        _SQL = "CREATE NONCLUSTERED INDEX FK_TAB_Propriedades ON agro.TAB_Maquinas "
        _SQL = _SQL + "  ( "
        _SQL = _SQL + " 	CodPropriedades ASC "
        _SQL = _SQL + "  ) ON [PRIMARY] "

        _Lista.Add(_SQL)

        _SQL = "CREATE NONCLUSTERED INDEX FK_TAB_CentrosCusto ON agro.TAB_Maquinas "
        _SQL = _SQL + "  ( "
        _SQL = _SQL + " 	CodCentrosCusto ASC "
        _SQL = _SQL + "  ) ON [PRIMARY] "

        _Lista.Add(_SQL)

        ' Safra is created as int, and a later ALTER changes it to varchar(10), so code writing to
        ' this column must match the step the database has reached.
        _SQL = " CREATE TABLE [agro].[TAB_Empreendimentos]( "
        _SQL = _SQL + "    [Cod] [Int] IDENTITY(1,1) Not NULL, "
        _SQL = _SQL + "    [Descricao] [varchar](50) NULL, "
        _SQL = _SQL + "    [CodPropriedades] [Int] NULL, "
        _SQL = _SQL + "    [Safra] [Int] NULL, "
        _SQL = _SQL + "    [CodCulturas] [Int] NULL "
        _SQL = _SQL + " Constraint [PK_TAB_Empreendimentos] PRIMARY KEY CLUSTERED "
        _SQL = _SQL + " ("
        _SQL = _SQL + "    [Cod] Asc"
        _SQL = _SQL + " )"
        _SQL = _SQL + " ) On [PRIMARY]"

        _Lista.Add(_SQL)

        _SQL = "CREATE NONCLUSTERED INDEX FK_TAB_Propriedades ON agro.TAB_Empreendimentos "
        _SQL = _SQL + "  ( "
        _SQL = _SQL + " 	CodPropriedades ASC "
        _SQL = _SQL + "  ) ON [PRIMARY] "

        _Lista.Add(_SQL)

        _SQL = "CREATE NONCLUSTERED INDEX FK_TAB_Culturas ON agro.TAB_Empreendimentos "
        _SQL = _SQL + "  ( "
        _SQL = _SQL + " 	CodCulturas ASC "
        _SQL = _SQL + "  ) ON [PRIMARY] "

        _Lista.Add(_SQL)

        ' Pairs a row of TAB_Empreendimentos with a row of TAB_Talhoes and records an Area for
        ' that pair. The identity Cod is the only key, so nothing stops the same pair from being
        ' stored twice.
        _SQL = " CREATE TABLE [agro].[TAB_EmpreendimentosTalhoes]( "
        _SQL = _SQL + "    [Cod] [Int] IDENTITY(1,1) Not NULL, "
        _SQL = _SQL + "    [CodEmpreendimentos] [Int] NULL, "
        _SQL = _SQL + "    [CodTalhoes] [Int] NULL, "
        _SQL = _SQL + "    [Area] [Money] NULL, "
        _SQL = _SQL + "    [CodUsuarios] [Int] NULL "
        _SQL = _SQL + " Constraint [PK_TAB_EmpreendimentosTalhoes] PRIMARY KEY CLUSTERED "
        _SQL = _SQL + " ("
        _SQL = _SQL + "    [Cod] Asc"
        _SQL = _SQL + " )"
        _SQL = _SQL + " ) On [PRIMARY]"

        _Lista.Add(_SQL)

        _SQL = "CREATE NONCLUSTERED INDEX FK_TAB_Empreendimentos ON agro.TAB_EmpreendimentosTalhoes "
        _SQL = _SQL + "  ( "
        _SQL = _SQL + " 	CodEmpreendimentos ASC "
        _SQL = _SQL + "  ) ON [PRIMARY] "

        _Lista.Add(_SQL)

        _SQL = "CREATE NONCLUSTERED INDEX FK_TAB_Talhoes ON agro.TAB_EmpreendimentosTalhoes "
        _SQL = _SQL + "  ( "
        _SQL = _SQL + " 	CodTalhoes ASC "
        _SQL = _SQL + "  ) ON [PRIMARY] "

        _Lista.Add(_SQL)

        _SQL = "CREATE NONCLUSTERED INDEX FK_TAB_Usuarios ON agro.TAB_EmpreendimentosTalhoes "
        _SQL = _SQL + "  ( "
        _SQL = _SQL + " 	CodUsuarios ASC "
        _SQL = _SQL + "  ) ON [PRIMARY] "

        _Lista.Add(_SQL)

        ' TAB_AtividadesStatus, TAB_AtividadesFases and TAB_AtividadesProcedimentos are created
        ' before TAB_Atividades, but no foreign key links them at this point, so the order among
        ' these four CREATE statements could change without failing.
        _SQL = " CREATE TABLE [agro].[TAB_AtividadesStatus]( "
        _SQL = _SQL + "    [Cod] [Int] IDENTITY(1,1) Not NULL, "
        _SQL = _SQL + "    [Descricao] [Varchar](30) NULL "
        _SQL = _SQL + " Constraint [PK_TAB_AtividadesStatus] PRIMARY KEY CLUSTERED "
        _SQL = _SQL + " ("
        _SQL = _SQL + "    [Cod] Asc"
        _SQL = _SQL + " )"
        _SQL = _SQL + " ) On [PRIMARY]"

        _Lista.Add(_SQL)

        _SQL = " CREATE TABLE [agro].[TAB_AtividadesFases]( "
        _SQL = _SQL + "    [Cod] [Int] IDENTITY(1,1) Not NULL, "
        _SQL = _SQL + "    [Descricao] [Varchar](30) NULL "
        _SQL = _SQL + " Constraint [PK_TAB_AtividadesFases] PRIMARY KEY CLUSTERED "
        _SQL = _SQL + " ("
        _SQL = _SQL + "    [Cod] Asc"
        _SQL = _SQL + " )"
        _SQL = _SQL + " ) On [PRIMARY]"

        _Lista.Add(_SQL)

        _SQL = " CREATE TABLE [agro].[TAB_AtividadesProcedimentos]( "
        _SQL = _SQL + "    [Cod] [Int] IDENTITY(1,1) Not NULL, "
        _SQL = _SQL + "    [Descricao] [Varchar](100) NULL "
        _SQL = _SQL + " Constraint [PK_TAB_AtividadesProcedimentos] PRIMARY KEY CLUSTERED "
        _SQL = _SQL + " ("
        _SQL = _SQL + "    [Cod] Asc"
        _SQL = _SQL + " )"
        _SQL = _SQL + " ) On [PRIMARY]"

        _Lista.Add(_SQL)

        ' An activity carries three optional scopes at once (property, TAB_Empreendimentos row,
        ' TAB_Talhoes row) plus status, phase and procedure codes, and gets six indexes below, one
        ' per code. All are nullable, so the schema does not require any of them to be set.
        _SQL = " CREATE TABLE [agro].[TAB_Atividades]( "
        _SQL = _SQL + "    [Cod] [Int] IDENTITY(1,1) Not NULL, "
        _SQL = _SQL + "    [CodPropriedades] [Int] NULL, "
        _SQL = _SQL + "    [CodEmpreendimentos] [Int] NULL, "
        _SQL = _SQL + "    [CodTalhoes] [Int] NULL, "
        _SQL = _SQL + "    [DataPrevisao] [Datetime] NULL, "
        _SQL = _SQL + "    [DataTermino] [Datetime] NULL, "
        _SQL = _SQL + "    [CodAtividadesStatus] [Int] NULL, "
        _SQL = _SQL + "    [CodAtividadesFases] [Int] NULL, "
        _SQL = _SQL + "    [CodAtividadesProcedimentos] [Int] NULL "
        _SQL = _SQL + " Constraint [PK_TAB_Atividades] PRIMARY KEY CLUSTERED "
        _SQL = _SQL + " ("
        _SQL = _SQL + "    [Cod] Asc"
        _SQL = _SQL + " )"
        _SQL = _SQL + " ) On [PRIMARY]"

        _Lista.Add(_SQL)

        _SQL = "CREATE NONCLUSTERED INDEX FK_TAB_Propriedades ON agro.TAB_Atividades "
        _SQL = _SQL + "  ( "
        _SQL = _SQL + " 	CodPropriedades ASC "
        _SQL = _SQL + "  ) ON [PRIMARY] "

        _Lista.Add(_SQL)

        _SQL = "CREATE NONCLUSTERED INDEX FK_TAB_Empreendimentos ON agro.TAB_Atividades "
        _SQL = _SQL + "  ( "
        _SQL = _SQL + " 	CodEmpreendimentos ASC "
        _SQL = _SQL + "  ) ON [PRIMARY] "

        _Lista.Add(_SQL)

        _SQL = "CREATE NONCLUSTERED INDEX FK_TAB_Talhoes ON agro.TAB_Atividades "
        _SQL = _SQL + "  ( "
        _SQL = _SQL + " 	CodTalhoes ASC "
        _SQL = _SQL + "  ) ON [PRIMARY] "

        _Lista.Add(_SQL)

        _SQL = "CREATE NONCLUSTERED INDEX FK_TAB_AtividadesStatus ON agro.TAB_Atividades "
        _SQL = _SQL + "  ( "
        _SQL = _SQL + " 	CodAtividadesStatus ASC "
        _SQL = _SQL + "  ) ON [PRIMARY] "

        _Lista.Add(_SQL)

        _SQL = "CREATE NONCLUSTERED INDEX FK_TAB_AtividadesFases ON agro.TAB_Atividades "
        _SQL = _SQL + "  ( "
        _SQL = _SQL + " 	CodAtividadesFases ASC "
        _SQL = _SQL + "  ) ON [PRIMARY] "

        _Lista.Add(_SQL)

        _SQL = "CREATE NONCLUSTERED INDEX FK_TAB_AtividadesProcedimentos ON agro.TAB_Atividades "
        _SQL = _SQL + "  ( "
        _SQL = _SQL + " 	CodAtividadesProcedimentos ASC "
        _SQL = _SQL + "  ) ON [PRIMARY] "

        _Lista.Add(_SQL)

        ' Horas is money, so fractional hours keep four decimals; 1.5 is stored as 1.5000.
        _SQL = " CREATE TABLE [agro].[TAB_AtividadesMaquinas]( "
        _SQL = _SQL + "    [Cod] [Int] IDENTITY(1,1) Not NULL, "
        _SQL = _SQL + "    [CodAtividades] [Int] NULL, "
        _SQL = _SQL + "    [CodMaquinas] [Int] NULL, "
        _SQL = _SQL + "    [CodUsuarios] [Int] NULL, "
        _SQL = _SQL + "    [Horas] [Money] NULL "
        _SQL = _SQL + " Constraint [PK_TAB_AtividadesMaquinas] PRIMARY KEY CLUSTERED "
        _SQL = _SQL + " ("
        _SQL = _SQL + "    [Cod] Asc"
        _SQL = _SQL + " )"
        _SQL = _SQL + " ) On [PRIMARY]"

        _Lista.Add(_SQL)

        _SQL = "CREATE NONCLUSTERED INDEX FK_TAB_Atividades ON agro.TAB_AtividadesMaquinas "
        _SQL = _SQL + "  ( "
        _SQL = _SQL + " 	CodAtividades ASC "
        _SQL = _SQL + "  ) ON [PRIMARY] "

        _Lista.Add(_SQL)

        _SQL = "CREATE NONCLUSTERED INDEX FK_TAB_Maquinas ON agro.TAB_AtividadesMaquinas "
        _SQL = _SQL + "  ( "
        _SQL = _SQL + " 	CodMaquinas ASC "
        _SQL = _SQL + "  ) ON [PRIMARY] "

        _Lista.Add(_SQL)

        _SQL = "CREATE NONCLUSTERED INDEX FK_TAB_Usuarios ON agro.TAB_AtividadesMaquinas "
        _SQL = _SQL + "  ( "
        _SQL = _SQL + " 	CodUsuarios ASC "
        _SQL = _SQL + "  ) ON [PRIMARY] "

        _Lista.Add(_SQL)

        ' DescProdutosUnidades is a varchar(6) text code rather than an int key. Later statements
        ' drop its index and then the column itself, and that DROP INDEX only succeeds because the
        ' index below is created with exactly the name FK_TAB_ProdutosUnidades.
        _SQL = " CREATE TABLE [agro].[TAB_AtividadesInsumos]( "
        _SQL = _SQL + "    [Cod] [Int] IDENTITY(1,1) Not NULL, "
        _SQL = _SQL + "    [CodAtividades] [Int] NULL, "
        _SQL = _SQL + "    [CodProdutos] [Int] NULL, "
        _SQL = _SQL + "    [DescProdutosUnidades] [Varchar](6) NULL, "
        _SQL = _SQL + "    [CodUsuarios] [Int] NULL, "
        _SQL = _SQL + "    [Quantidade] [Money] NULL "
        _SQL = _SQL + " Constraint [PK_TAB_AtividadesInsumos] PRIMARY KEY CLUSTERED "
        _SQL = _SQL + " ("
        _SQL = _SQL + "    [Cod] Asc"
        _SQL = _SQL + " )"
        _SQL = _SQL + " ) On [PRIMARY]"

        _Lista.Add(_SQL)

        _SQL = "CREATE NONCLUSTERED INDEX FK_TAB_Atividades ON agro.TAB_AtividadesInsumos "
        _SQL = _SQL + "  ( "
        _SQL = _SQL + " 	CodAtividades ASC "
        _SQL = _SQL + "  ) ON [PRIMARY] "

        _Lista.Add(_SQL)

        _SQL = "CREATE NONCLUSTERED INDEX FK_TAB_Produtos ON agro.TAB_AtividadesInsumos "
        _SQL = _SQL + "  ( "
        _SQL = _SQL + " 	CodProdutos ASC "
        _SQL = _SQL + "  ) ON [PRIMARY] "

        _Lista.Add(_SQL)

        _SQL = "CREATE NONCLUSTERED INDEX FK_TAB_ProdutosUnidades ON agro.TAB_AtividadesInsumos "
        _SQL = _SQL + "  ( "
        _SQL = _SQL + " 	DescProdutosUnidades ASC "
        _SQL = _SQL + "  ) ON [PRIMARY] "

        _Lista.Add(_SQL)

        _SQL = "CREATE NONCLUSTERED INDEX FK_TAB_Usuarios ON agro.TAB_AtividadesInsumos "
        _SQL = _SQL + "  ( "
        _SQL = _SQL + " 	CodUsuarios ASC "
        _SQL = _SQL + "  ) ON [PRIMARY] "

        _Lista.Add(_SQL)

        _SQL = " CREATE TABLE [agro].[TAB_AtividadesMaoDeObra]( "
        _SQL = _SQL + "    [Cod] [Int] IDENTITY(1,1) Not NULL, "
        _SQL = _SQL + "    [CodFuncionarios] [Int] NULL, "
        _SQL = _SQL + "    [CodAtividades] [Int] NULL, "
        _SQL = _SQL + "    [CodUsuarios] [Int] NULL, "
        _SQL = _SQL + "    [Horas] [Money] NULL "
        _SQL = _SQL + " Constraint [PK_TAB_AtividadesMaoDeObra] PRIMARY KEY CLUSTERED "
        _SQL = _SQL + " ("
        _SQL = _SQL + "    [Cod] Asc"
        _SQL = _SQL + " )"
        _SQL = _SQL + " ) On [PRIMARY]"

        _Lista.Add(_SQL)

        _SQL = " CREATE NONCLUSTERED INDEX FK_TAB_Funcionarios ON agro.TAB_AtividadesMaoDeObra "
        _SQL = _SQL + " ( "
        _SQL = _SQL + "    CodFuncionarios Asc"
        _SQL = _SQL + " ) ON [PRIMARY]"

        _Lista.Add(_SQL)

        _SQL = "CREATE NONCLUSTERED INDEX FK_TAB_Atividades ON agro.TAB_AtividadesMaoDeObra "
        _SQL = _SQL + "  ( "
        _SQL = _SQL + " 	CodAtividades ASC "
        _SQL = _SQL + "  ) ON [PRIMARY] "

        _Lista.Add(_SQL)

        _SQL = "CREATE NONCLUSTERED INDEX FK_TAB_Usuarios ON agro.TAB_AtividadesMaoDeObra "
        _SQL = _SQL + "  ( "
        _SQL = _SQL + " 	CodUsuarios ASC "
        _SQL = _SQL + "  ) ON [PRIMARY] "

        _Lista.Add(_SQL)

        _SQL = " CREATE TABLE [agro].[TAB_OcorrenciasGrupos]( "
        _SQL = _SQL + "    [Cod] [Int] IDENTITY(1,1) Not NULL, "
        _SQL = _SQL + "    [Descricao] [Varchar] (50) NULL "
        _SQL = _SQL + " Constraint [PK_TAB_OcorrenciasGrupos] PRIMARY KEY CLUSTERED "
        _SQL = _SQL + " ("
        _SQL = _SQL + "    [Cod] Asc"
        _SQL = _SQL + " )"
        _SQL = _SQL + " ) On [PRIMARY]"

        _Lista.Add(_SQL)

        ' Local and TipoValor are tinyint, so they accept 0 to 255. IntervaloInicial and
        ' IntervaloFinal are money, and no check constraint requires the initial value to be at or
        ' below the final one.
        _SQL = " CREATE TABLE [agro].[TAB_OcorrenciasTipos]( "
        _SQL = _SQL + "    [Cod] [Int] IDENTITY(1,1) Not NULL, "
        _SQL = _SQL + "    [Descricao] [Varchar] (100) NULL, "
        _SQL = _SQL + "    [CodOcorrenciasGrupos] [Int] NULL, "
        _SQL = _SQL + "    [Local] [Tinyint] NULL, "
        _SQL = _SQL + "    [TipoValor] [Tinyint] NULL, "
        _SQL = _SQL + "    [IntervaloInicial] [Money] NULL, "
        _SQL = _SQL + "    [IntervaloFinal] [Money] NULL "
        _SQL = _SQL + " Constraint [PK_TAB_OcorrenciasTipos] PRIMARY KEY CLUSTERED "
        _SQL = _SQL + " ("
        _SQL = _SQL + "    [Cod] Asc"
        _SQL = _SQL + " )"
        _SQL = _SQL + " ) On [PRIMARY]"

        _Lista.Add(_SQL)

        _SQL = "CREATE NONCLUSTERED INDEX FK_TAB_OcorrenciasGrupos ON agro.TAB_OcorrenciasTipos "
        _SQL = _SQL + "  ( "
        _SQL = _SQL + " 	CodOcorrenciasGrupos ASC "
        _SQL = _SQL + "  ) ON [PRIMARY] "

        _Lista.Add(_SQL)

        ' An occurrence may reference TAB_Propriedades, TAB_Pluviometros, TAB_Talhoes and
        ' TAB_Maquinas at the same time. All are nullable, so the schema does not force any
        ' particular one to be set. Descricao allows 1000 characters.
        _SQL = " CREATE TABLE [agro].[TAB_Ocorrencias]( "
        _SQL = _SQL + "    [Cod] [Int] IDENTITY(1,1) Not NULL, "
        _SQL = _SQL + "    [CodOcorrenciasTipos] [Int] NULL, "
        _SQL = _SQL + "    [CodPropriedades] [Int] NULL, "
        _SQL = _SQL + "    [CodPluviometros] [Int] NULL, "
        _SQL = _SQL + "    [CodTalhoes] [Int] NULL, "
        _SQL = _SQL + "    [CodMaquinas] [Int] NULL, "
        _SQL = _SQL + "    [CodUsuariosCriacao] [Int] NULL, "
        _SQL = _SQL + "    [Data] [Datetime] NULL, "
        _SQL = _SQL + "    [Descricao] [Varchar] (1000) NULL, "
        _SQL = _SQL + "    [Valor] [Money] NULL, "
        _SQL = _SQL + "    [DataCriacao] [Datetime] NULL "
        _SQL = _SQL + " Constraint [PK_TAB_Ocorrencias] PRIMARY KEY CLUSTERED "
        _SQL = _SQL + " ("
        _SQL = _SQL + "    [Cod] Asc"
        _SQL = _SQL + " )"
        _SQL = _SQL + " ) On [PRIMARY]"

        _Lista.Add(_SQL)

        _SQL = "CREATE NONCLUSTERED INDEX FK_TAB_OcorrenciasTipos ON agro.TAB_Ocorrencias "
        _SQL = _SQL + "  ( "
        _SQL = _SQL + " 	CodOcorrenciasTipos ASC "
        _SQL = _SQL + "  ) ON [PRIMARY] "

        _Lista.Add(_SQL)

        _SQL = "CREATE NONCLUSTERED INDEX FK_TAB_Propriedades ON agro.TAB_Ocorrencias "
        _SQL = _SQL + "  ( "
        _SQL = _SQL + " 	CodPropriedades ASC "
        _SQL = _SQL + "  ) ON [PRIMARY] "

        _Lista.Add(_SQL)

        _SQL = "CREATE NONCLUSTERED INDEX FK_TAB_Pluviometros ON agro.TAB_Ocorrencias "
        _SQL = _SQL + "  ( "
        _SQL = _SQL + " 	CodPluviometros ASC "
        _SQL = _SQL + "  ) ON [PRIMARY] "

        _Lista.Add(_SQL)

        _SQL = "CREATE NONCLUSTERED INDEX FK_TAB_Talhoes ON agro.TAB_Ocorrencias "
        _SQL = _SQL + "  ( "
        _SQL = _SQL + " 	CodTalhoes ASC "
        _SQL = _SQL + "  ) ON [PRIMARY] "

        _Lista.Add(_SQL)

        _SQL = "CREATE NONCLUSTERED INDEX FK_TAB_Maquinas ON agro.TAB_Ocorrencias "
        _SQL = _SQL + "  ( "
        _SQL = _SQL + " 	CodMaquinas ASC "
        _SQL = _SQL + "  ) ON [PRIMARY] "

        _Lista.Add(_SQL)

        _SQL = "CREATE NONCLUSTERED INDEX FK_TAB_Usuarios_Criacao ON agro.TAB_Ocorrencias "
        _SQL = _SQL + "  ( "
        _SQL = _SQL + " 	CodUsuariosCriacao ASC "
        _SQL = _SQL + "  ) ON [PRIMARY] "

        _Lista.Add(_SQL)

        ' Stores only a file name of up to 100 characters per image, not the image bytes, and one
        ' occurrence can have many rows here.
        _SQL = " CREATE TABLE [agro].[TAB_OcorrenciasImagens]( "
        _SQL = _SQL + "    [Cod] [Int] IDENTITY(1,1) Not NULL, "
        _SQL = _SQL + "    [CodOcorrencias] [Int] NULL, "
        _SQL = _SQL + "    [NomeArquivo] [Varchar] (100) NULL "
        _SQL = _SQL + " Constraint [PK_TAB_OcorrenciasImagens] PRIMARY KEY CLUSTERED "
        _SQL = _SQL + " ("
        _SQL = _SQL + "    [Cod] Asc"
        _SQL = _SQL + " )"
        _SQL = _SQL + " ) On [PRIMARY]"

        _Lista.Add(_SQL)

        _SQL = "CREATE NONCLUSTERED INDEX FK_TAB_Ocorrencias ON agro.TAB_OcorrenciasImagens "
        _SQL = _SQL + "  ( "
        _SQL = _SQL + " 	CodOcorrencias ASC "
        _SQL = _SQL + "  ) ON [PRIMARY] "

        _Lista.Add(_SQL)

        ' From here on, the statements change tables created above, so they must stay after those
        ' CREATE statements. varchar(MAX) lets CoordenadasArea hold text beyond the 8000-character
        ' limit of a sized varchar.
        _SQL = " ALTER TABLE agro.TAB_Talhoes ADD CoordenadasArea varchar(MAX) "
        _Lista.Add(_SQL)

        ' Changing Safra from int to varchar(10) converts existing values to text, so a stored 15
        ' becomes '15'; comparisons on this column become string comparisons afterwards.
        _SQL = " ALTER TABLE agro.TAB_Empreendimentos ALTER COLUMN Safra varchar(10) "
        _Lista.Add(_SQL)

        _SQL = " ALTER TABLE agro.TAB_Atividades ADD Observacao varchar(1000) "
        _Lista.Add(_SQL)

        _SQL = " ALTER TABLE agro.TAB_Atividades ADD Area money "
        _Lista.Add(_SQL)

        ' The column is added in its own statement before its index because an index cannot name a
        ' column that does not exist yet. The same add-then-index order repeats for
        ' CodFuncionarios, CodEmpresas, the CodPlanoContas columns and
        ' CodUsuariosIntegracaoContabil.
        _SQL = " ALTER TABLE agro.TAB_Empreendimentos ADD CodCentrosCusto int "
        _Lista.Add(_SQL)

        _SQL = "CREATE NONCLUSTERED INDEX FK_TAB_CentrosCusto ON agro.TAB_Empreendimentos "
        _SQL = _SQL + "  ( "
        _SQL = _SQL + " 	CodCentrosCusto ASC "
        _SQL = _SQL + "  ) ON [PRIMARY] "

        _Lista.Add(_SQL)

        ' Clears any status rows and resets the identity. The count guard means the reseed only
        ' runs on a table that has held rows, where RESEED 0 makes the next identity 1. On a table
        ' never filled, the seed of 1 applies instead, so the insert below receives Cod 1 in both
        ' cases.
        _SQL = "  IF (SELECT count(*) From agro.TAB_AtividadesStatus) > 0 " & _
                " BEGIN " & _
                "    DELETE From agro.TAB_AtividadesStatus; " & _
                "    DBCC CHECKIDENT ('agro.TAB_AtividadesStatus', RESEED, 0); " & _
                " END "

        _Lista.Add(_SQL)

        ' Has no effect on the schema, but it still takes a position, so removing it would shift
        ' the Cod of every later entry down by one.
        _Lista.Add("Select 1 + 1 ")

        ' Inserts one status row, which gets Cod 1 because of the reset above.
        _Lista.Add("Insert Into agro.TAB_AtividadesStatus (Descricao) Values('Finalizado')")

        _SQL = " ALTER TABLE agro.TAB_Ocorrencias ADD CodFuncionarios int "
        _Lista.Add(_SQL)

        _SQL = "CREATE NONCLUSTERED INDEX FK_TAB_Funcionarios ON agro.TAB_Ocorrencias "
        _SQL = _SQL + "  ( "
        _SQL = _SQL + " 	CodFuncionarios ASC "
        _SQL = _SQL + "  ) ON [PRIMARY] "

        _Lista.Add(_SQL)

        _SQL = " ALTER TABLE agro.TAB_AtividadesInsumos ADD CodEmpresas int "
        _Lista.Add(_SQL)

        _SQL = "CREATE NONCLUSTERED INDEX FK_TAB_Empresas ON agro.TAB_AtividadesInsumos "
        _SQL = _SQL + "  ( "
        _SQL = _SQL + " 	CodEmpresas ASC "
        _SQL = _SQL + "  ) ON [PRIMARY] "

        _Lista.Add(_SQL)

        _SQL = " ALTER TABLE agro.TAB_AtividadesInsumos ADD Lote varchar(50) "
        _Lista.Add(_SQL)

        ' SQL Server refuses to drop a column that an index still references, so the index must go
        ' before the DROP COLUMN that follows; reversing these two statements would make the
        ' column drop fail.
        _Lista.Add("DROP INDEX FK_TAB_ProdutosUnidades ON agro.TAB_AtividadesInsumos;")

        _SQL = " ALTER TABLE agro.TAB_AtividadesInsumos DROP COLUMN DescProdutosUnidades "
        _Lista.Add(_SQL)

        _SQL = " ALTER TABLE agro.TAB_Empreendimentos ADD CodStatus int "
        _Lista.Add(_SQL)

        ' Has no WHERE, so every existing row gets CodStatus 2. Rows inserted later get NULL
        ' unless the inserting code supplies a value, because the column was added without a
        ' default.
        _SQL = " UPDATE agro.TAB_Empreendimentos SET CodStatus = 2 "
        _Lista.Add(_SQL)

        _Lista.Add("ALTER TABLE agro.TAB_Empreendimentos ADD CodPlanoContasDebito  int")

        ' IDX_CodPlanoContasDebito is created on this table here and on
        ' TAB_AtividadesProcedimentos below; the shared name works because index names are per
        ' table.
        _SQL = " CREATE NONCLUSTERED INDEX [IDX_CodPlanoContasDebito] ON [agro].[TAB_Empreendimentos] "
        _SQL = _SQL + " ( "
        _SQL = _SQL + " 	CodPlanoContasDebito  ASC "
        _SQL = _SQL + " ) "
        _Lista.Add(_SQL)

        ' WITH CHECK makes SQL Server validate existing rows when the constraint is added, so it
        ' fails if any non-NULL CodPlanoContasDebito has no matching Cod in
        ' dbo.TAB_ContabilidadePlanoContas; NULLs always pass. The column was just added, so every
        ' existing row is NULL here. The dbo table must already exist when this list runs.
        _SQL = " ALTER TABLE [agro].[TAB_Empreendimentos] "
        _SQL = _SQL + "  	WITH CHECK ADD  CONSTRAINT [FK_TAB_Empreendimentos_TAB_ContabilidadePlanoContas_CodPlanoContasDebito] "
        _SQL = _SQL + "  	FOREIGN KEY([CodPlanoContasDebito]) "
        _SQL = _SQL + "  	REFERENCES [dbo].[TAB_ContabilidadePlanoContas] ([Cod]) "
        _Lista.Add(_SQL)

        _Lista.Add("ALTER TABLE agro.TAB_Empreendimentos ADD CodPlanoContasCredito int")

        _SQL = " CREATE NONCLUSTERED INDEX [IDX_CodPlanoContasCredito] ON [agro].[TAB_Empreendimentos] "
        _SQL = _SQL + " ( "
        _SQL = _SQL + " 	CodPlanoContasCredito  ASC "
        _SQL = _SQL + " ) "
        _Lista.Add(_SQL)

        ' Same pattern as the debit constraint: the credit column was just added, so every
        ' existing row is NULL and the check passes. Afterwards, inserts and updates must use a
        ' Cod present in dbo.TAB_ContabilidadePlanoContas or NULL.
        _SQL = " ALTER TABLE [agro].[TAB_Empreendimentos] "
        _SQL = _SQL + "  	WITH CHECK ADD  CONSTRAINT [FK_TAB_Empreendimentos_TAB_ContabilidadePlanoContas_CodPlanoContasCredito]  "
        _SQL = _SQL + "  	FOREIGN KEY([CodPlanoContasCredito]) "
        _SQL = _SQL + "  	REFERENCES [dbo].[TAB_ContabilidadePlanoContas] ([Cod]) "
        _Lista.Add(_SQL)

        ' Repeats the debit and credit column, index and foreign key sequence on
        ' TAB_AtividadesProcedimentos, in the same order and for the same reasons as on
        ' TAB_Empreendimentos.
        _Lista.Add("ALTER TABLE agro.TAB_AtividadesProcedimentos ADD CodPlanoContasDebito  int")

        _SQL = " CREATE NONCLUSTERED INDEX [IDX_CodPlanoContasDebito] ON [agro].[TAB_AtividadesProcedimentos] "
        _SQL = _SQL + " ( "
        _SQL = _SQL + " 	CodPlanoContasDebito  ASC "
        _SQL = _SQL + " ) "
        _Lista.Add(_SQL)

        _SQL = " ALTER TABLE [agro].[TAB_AtividadesProcedimentos] "
        _SQL = _SQL + "  	WITH CHECK ADD  CONSTRAINT [FK_TAB_AtividadesProcedimentos_TAB_ContabilidadePlanoContas_CodPlanoContasDebito] "
        _SQL = _SQL + "  	FOREIGN KEY([CodPlanoContasDebito]) "
        _SQL = _SQL + "  	REFERENCES [dbo].[TAB_ContabilidadePlanoContas] ([Cod]) "
        _Lista.Add(_SQL)

        _Lista.Add("ALTER TABLE agro.TAB_AtividadesProcedimentos ADD CodPlanoContasCredito int")

        _SQL = " CREATE NONCLUSTERED INDEX [IDX_CodPlanoContasCredito] ON [agro].[TAB_AtividadesProcedimentos] "
        _SQL = _SQL + " ( "
        _SQL = _SQL + " 	CodPlanoContasCredito  ASC "
        _SQL = _SQL + " ) "
        _Lista.Add(_SQL)

        _SQL = " ALTER TABLE [agro].[TAB_AtividadesProcedimentos] "
        _SQL = _SQL + "  	WITH CHECK ADD  CONSTRAINT [FK_TAB_AtividadesProcedimentos_TAB_ContabilidadePlanoContas_CodPlanoContasCredito]  "
        _SQL = _SQL + "  	FOREIGN KEY([CodPlanoContasCredito]) "
        _SQL = _SQL + "  	REFERENCES [dbo].[TAB_ContabilidadePlanoContas] ([Cod]) "
        _Lista.Add(_SQL)

        ' Adds DataFinalizacao as a nullable column, which the next statement fills from
        ' TAB_Kardex.
        _Lista.Add("ALTER TABLE agro.TAB_Atividades ADD DataFinalizacao Datetime")

        ' Copies the Kardex Data onto each activity whose Cod appears in
        ' TAB_Kardex.CodAgroAtividades; activities without a match keep NULL. When several Kardex
        ' rows match one activity, the statement does not decide whose Data is written. TAB_Kardex
        ' has no schema prefix, so it resolves through the connecting user's default schema.
        _SQL = " Update agro.TAB_Atividades Set agro.TAB_Atividades.DataFinalizacao = k.Data "
        _SQL = _SQL + " From agro.TAB_Atividades atv "
        _SQL = _SQL + " Inner Join TAB_Kardex k on k.CodAgroAtividades = atv.Cod "
        _Lista.Add(_SQL)

        _Lista.Add("ALTER TABLE agro.TAB_AtividadesInsumos ADD ValorCusto Money")

        ' Fills ValorCusto from CustoMedio, matching only on the activity code, so one input row
        ' can take the cost of any Kardex row for that activity.
        _SQL = " Update agro.TAB_AtividadesInsumos Set agro.TAB_AtividadesInsumos.ValorCusto = k.CustoMedio "
        _SQL = _SQL + " From agro.TAB_AtividadesInsumos atv "
        _SQL = _SQL + " Inner Join TAB_Kardex k on k.CodAgroAtividades = atv.CodAtividades "
        _Lista.Add(_SQL)

        ' Adds a constraint on a dbo table that points into agro. It requires
        ' dbo.TAB_Contabilidade to already have CodAgroAtividades, and it fails if any existing
        ' non-NULL value there has no matching agro.TAB_Atividades Cod.
        _SQL = " ALTER TABLE [dbo].[TAB_Contabilidade] "
        _SQL = _SQL + "  	WITH CHECK ADD  CONSTRAINT [FK_TAB_Contabilidade_TAB_Atividades_CodAgroAtividades] "
        _SQL = _SQL + "  	FOREIGN KEY([CodAgroAtividades]) "
        _SQL = _SQL + "  	REFERENCES [agro].[TAB_Atividades] ([Cod]) "
        _Lista.Add(_SQL)

        ' Runs the ValorCusto fill again, now also matching company and product. Rows that match
        ' overwrite the value set above. Rows that matched only by activity keep the earlier
        ' value, because this UPDATE does not touch them.
        _SQL = " Update agro.TAB_AtividadesInsumos Set agro.TAB_AtividadesInsumos.ValorCusto = k.CustoMedio "
        _SQL = _SQL + " From agro.TAB_AtividadesInsumos atv "
        _SQL = _SQL + " Inner Join TAB_Kardex k on k.CodAgroAtividades = atv.CodAtividades "
        _SQL = _SQL + " And k.CodEmpresas = atv.CodEmpresas And k.CodProdutos = atv.CodProdutos"
        _Lista.Add(_SQL)

        _Lista.Add("ALTER TABLE agro.TAB_Atividades ADD CodUsuariosIntegracaoContabil  int")

        ' Indexes the new column before the foreign key that follows, the same order used for the
        ' CodPlanoContas columns.
        _SQL = "  CREATE NONCLUSTERED INDEX [IDX_CodUsuariosIntegracaoContabil] ON [agro].[TAB_Atividades] "
        _SQL = _SQL + " ( "
        _SQL = _SQL + " 	[CodUsuariosIntegracaoContabil] ASC "
        _SQL = _SQL + " ) "
        _Lista.Add(_SQL)

        ' Requires dbo.TAB_Usuarios to exist. Every existing row is NULL in the just-added column,
        ' so the WITH CHECK validation passes.
        _SQL = "  ALTER TABLE [agro].[TAB_Atividades] "
        _SQL = _SQL + " 	WITH CHECK ADD CONSTRAINT [FK_TAB_Atividades_TAB_Usuarios_CodUsuariosIntegracaoContabil] "
        _SQL = _SQL + " 	FOREIGN KEY([CodUsuariosIntegracaoContabil]) "
        _SQL = _SQL + " 	REFERENCES [dbo].[TAB_Usuarios] ([Cod]) "
        _Lista.Add(_SQL)

        ' Explicitly enables the constraint just added, so it checks future inserts and updates.
        ' This is the last statement and so receives the highest Cod.
        _SQL = " ALTER TABLE [agro].[TAB_Atividades] CHECK CONSTRAINT [FK_TAB_Atividades_TAB_Usuarios_CodUsuariosIntegracaoContabil] "
        _Lista.Add(_SQL)

        ' The returned ArrayList holds only String elements, in run order.
        Return _Lista

    End Function

    ''' <summary>
    ''' Converts the raw statement list into numbered QuerySQL entities: entry i of the ArrayList
    ''' becomes Cod i + 1, so the schema statement is 1 and TAB_Propriedades is 2. Appending new
    ''' statements at the end of RetornaQuerySQL keeps existing Cods stable, while inserting or
    ''' removing one in the middle renumbers everything after it.
    ''' </summary>
    Public Function CarregaQuerySQL() As List(Of AtualizacaoDataBase.Entidades.QuerySQL)
        '**********************************************************************
        '
        ' NÃO É PARA MEXER AQUI - ESSE PROCESSO É FIXO E NÃO SERÁ TRABALHADO
        '
        '**********************************************************************

        Dim _Lista As ArrayList = Me.RetornaQuerySQL

        Dim _Retorno As List(Of AtualizacaoDataBase.Entidades.QuerySQL) = New List(Of AtualizacaoDataBase.Entidades.QuerySQL)

        ' The loop runs from 0 to Count - 1. For an empty list the upper bound is -1 and the body
        ' never runs, so an empty list would be returned.
        For _Registro As Integer = 0 To _Lista.Count - 1

            ' _Lista(_Registro) is typed Object because ArrayList is untyped. It reaches the
            ' String parameter through implicit conversion, which succeeds because RetornaQuerySQL
            ' only adds String values.
            _Retorno.Add(Me.AdicionaQuerySQL(_Registro + 1, _Lista(_Registro)))

        Next

        Return _Retorno

    End Function

    ''' <summary>
    ''' Builds one entity from a number and a statement text without checking either; numbering and
    ''' order are decided entirely by CarregaQuerySQL.
    ''' </summary>
    Private Function AdicionaQuerySQL(ByVal _Cod As Integer, ByVal _Query As String) As AtualizacaoDataBase.Entidades.QuerySQL

        Dim oQuerySQL As New AtualizacaoDataBase.Entidades.QuerySQL

        oQuerySQL.Cod = _Cod
        oQuerySQL.Query = _Query

        Return oQuerySQL

    End Function

#End Region

End Class
End Namespace
