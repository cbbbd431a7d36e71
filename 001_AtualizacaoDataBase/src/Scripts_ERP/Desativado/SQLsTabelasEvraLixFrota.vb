' Produces an ordered list of T-SQL statements that build and then reshape a SQL Server schema
' named frota. The schema holds tables for routes, vehicles, trips and their expenses, and the
' list goes on to add foreign keys, indexes, added or renamed columns and seed rows.
' RetornaQuerySQL assembles the statements as plain strings in an ArrayList, and CarregaQuerySQL
' wraps each one through AdicionaQuerySQL into an Entidades.QuerySQL whose Cod is its 1-based
' position. The order is load-bearing: each statement assumes the objects, column names and data
' left by the ones before it, and several dbo tables outside this schema must already exist.
' Because Cod comes from position, new statements belong at the end of the list.
Namespace Scripts_ERP.Desativado
''' <summary>
''' Holds no state; every call rebuilds the same list from literals, so two calls yield equal but
''' separate lists and entities.
''' </summary>
Class SQLsTabelasEvraLixFrota


#Region "Raiz"

    ''' <summary>
    ''' Builds every statement in run order without executing anything. Multi-line statements are
    ''' accumulated in the reused _table string and added once complete; short ones are added
    ''' directly. Most entries hold one statement, but several hold two joined by semicolons (an ADD
    ''' CONSTRAINT plus its CHECK CONSTRAINT) or an IF ... BEGIN ... END block, and each of those is
    ''' kept as a single text.
    ''' </summary>
    Private Function RetornaQuerySQL() As ArrayList


        ' Position in this list becomes the statement's Cod in CarregaQuerySQL, so the order of
        ' Add calls sets both the execution order and the numbering.
        Dim _QueryArray As New ArrayList

        ' Must come before every frota object. SQL Server requires CREATE SCHEMA to be the first
        ' statement of a batch, so it is kept as an entry of its own rather than prefixed to the
        ' first CREATE TABLE.
        _QueryArray.Add("CREATE SCHEMA [frota]")

        ' The first table block sets the pattern the others repeat. Cod is IDENTITY(1,1), so the
        ' first row receives 1 and each insert the next integer, and a clustered primary key sits
        ' on Cod. Coordinates use numeric(18, 4), which allows up to 14 digits before the point
        ' and 4 after, so a latitude of -23.55052 is stored rounded to -23.5505.
        Dim _table As String = " CREATE TABLE [frota].[TAB_Rotas]( "
        _table += " 	[Cod] [int] IDENTITY(1,1) NOT NULL, "
        _table += " 	[Descricao] [varchar](255) NULL, "
        _table += " 	[CidadeOrigem] [varchar](300) NULL, "
        _table += " 	[LatitudeOrigem] [numeric](18, 4) NULL, "
        _table += " 	[LongitudeOrigem] [numeric](18, 4) NULL, "
        _table += " 	[CidadeDestino] [varchar](300) NULL, "
        _table += " 	[LatitudeDestino] [numeric](18, 4) NULL, "
        _table += " 	[LongitudeDestino] [numeric](18, 4) NULL, "
        ' Distancia keeps 2 decimals, so 154.376 is stored as 154.38.
        _table += " 	[Distancia] [numeric](18, 2) NULL, "
        _table += "  CONSTRAINT [PK_TAB_Rotas] PRIMARY KEY CLUSTERED  "
        _table += " ( "
        _table += " 	[Cod] ASC "
        ' These WITH options are the SQL Server defaults written out. With IGNORE_DUP_KEY = OFF,
        ' an insert that repeats a Cod fails as a whole instead of silently skipping the duplicate
        ' row.
        _table += " )WITH (PAD_INDEX = OFF, STATISTICS_NORECOMPUTE = OFF, IGNORE_DUP_KEY = OFF, ALLOW_ROW_LOCKS = ON, ALLOW_PAGE_LOCKS = ON) ON [PRIMARY] "
        _table += " ) ON [PRIMARY] "

        _QueryArray.Add(_table)


        ' Route points belong to a route through CodRotas, the only NOT NULL reference column in
        ' the initial tables. Once the foreign key further down exists, a point cannot be saved
        ' without a valid route. Sequencia is nullable, and nothing here enforces its uniqueness
        ' within a route.
        _table = " CREATE TABLE [frota].[TAB_Rotas_Pontos]( "
        _table += " 	[Cod] [int] IDENTITY(1,1) NOT NULL, "
        _table += " 	[Cidade] [varchar](300) NULL, "
        _table += " 	[Latitude] [numeric](18, 4) NULL, "
        _table += " 	[Longitude] [numeric](18, 4) NULL, "
        _table += " 	[CodRotas] [int] NOT NULL, "
        _table += " 	[Sequencia] [int] NULL, "
        _table += "  CONSTRAINT [PK_TAB_Rotas_Pontos] PRIMARY KEY CLUSTERED  "
        _table += " ( "
        _table += " 	[Cod] ASC "
        _table += " )WITH (PAD_INDEX = OFF, STATISTICS_NORECOMPUTE = OFF, IGNORE_DUP_KEY = OFF, ALLOW_ROW_LOCKS = ON, ALLOW_PAGE_LOCKS = ON) ON [PRIMARY] "
        _table += " ) ON [PRIMARY] "

        _QueryArray.Add(_table)

        ' Lookup table for expense types. Trip advances and trip bills point to it through foreign
        ' keys added below, so it must exist before those constraints are created.
        _table = " CREATE TABLE [frota].[TAB_TiposDespesas]( "
        _table += " 	[Cod] [int] IDENTITY(1,1) NOT NULL, "
        _table += " 	[Descricao] [varchar](30) NULL, "
        _table += "  CONSTRAINT [PK_TAB_TiposDespesas] PRIMARY KEY CLUSTERED  "
        _table += " ( "
        _table += " 	[Cod] ASC "
        _table += " )WITH (PAD_INDEX = OFF, STATISTICS_NORECOMPUTE = OFF, IGNORE_DUP_KEY = OFF, ALLOW_ROW_LOCKS = ON, ALLOW_PAGE_LOCKS = ON) ON [PRIMARY] "
        _table += " ) ON [PRIMARY] "

        _QueryArray.Add(_table)

        ' SolicitaQuantidade is NOT NULL yet gets no default in this statement. The DEFAULT ((0))
        ' constraint is attached a few entries later, so inserts that omit the column only succeed
        ' after that entry has run.
        _table = " CREATE TABLE [frota].[TAB_TiposManutencao]( "
        _table += " 	[Cod] [int] IDENTITY(1,1) NOT NULL, "
        _table += " 	[Descricao] [varchar](30) NULL, "
        _table += " 	[KM] [decimal](18, 2) NULL, "
        _table += " 	[SolicitaQuantidade] [bit] NOT NULL, "
        _table += "  CONSTRAINT [PK_TAB_TiposManutencao] PRIMARY KEY CLUSTERED  "
        _table += " ( "
        _table += " 	[Cod] ASC "
        _table += " )WITH (PAD_INDEX = OFF, STATISTICS_NORECOMPUTE = OFF, IGNORE_DUP_KEY = OFF, ALLOW_ROW_LOCKS = ON, ALLOW_PAGE_LOCKS = ON) ON [PRIMARY] "
        _table += " ) ON [PRIMARY] "

        _QueryArray.Add(_table)


        ' Vehicle master table that most other frota tables reference. Combustivel starts as a
        ' plain int and is later renamed to CodVeiculosCombustivel and tied to a lookup table.
        ' CodFuncionarios points at dbo.TAB_Funcionarios, which must already exist when that
        ' foreign key is added.
        _table = " CREATE TABLE [frota].[TAB_Veiculos]( "
        _table += " 	[Cod] [int] IDENTITY(1,1) NOT NULL, "
        _table += " 	[Descricao] [varchar](30) NULL, "
        _table += " 	[Marca] [varchar](30) NULL, "
        _table += " 	[Modelo] [varchar](30) NULL, "
        _table += " 	[Chassi] [varchar](50) NULL, "
        _table += " 	[AnoFabricacao] [int] NULL, "
        _table += " 	[AnoModelo] [int] NULL, "
        _table += " 	[Combustivel] [int] NULL, "
        _table += " 	[Placa] [varchar](8) NULL, "
        _table += " 	[CodFuncionarios] [int] NULL, "
        _table += " 	[Ativo] [bit] NOT NULL, "
        ' decimal(12, 2) allows up to 10 digits before the point, so 9999999999.99 is the largest
        ' capacity that fits.
        _table += " 	[CapacidadeTanque] [decimal](12, 2) NULL, "
        _table += "  CONSTRAINT [PK_TAB_Veiculos] PRIMARY KEY CLUSTERED  "
        _table += " ( "
        _table += " 	[Cod] ASC "
        _table += " )WITH (PAD_INDEX = OFF, STATISTICS_NORECOMPUTE = OFF, IGNORE_DUP_KEY = OFF, ALLOW_ROW_LOCKS = ON, ALLOW_PAGE_LOCKS = ON) ON [PRIMARY] "
        _table += " ) ON [PRIMARY] "

        _QueryArray.Add(_table)

        ' Fueling records. Several of these columns are renamed, resized or joined by new ones
        ' later in the list (Combustivel, Documento, the Arla amounts, accounts, banks), so this
        ' statement gives only the table's first shape.
        _table = " CREATE TABLE [frota].[TAB_VeiculosAbastecimentos]( "
        _table += " 	[Cod] [int] IDENTITY(1,1) NOT NULL, "
        _table += " 	[CodVeiculos] [int] NULL, "
        _table += " 	[Data] [datetime] NULL, "
        _table += " 	[Combustivel] [int] NULL, "
        _table += " 	[Historico] [varchar](100) NULL, "
        _table += " 	[KM] [decimal](18, 2) NULL, "
        _table += " 	[Quantidade] [decimal](18, 2) NULL, "
        ' money is a fixed-point type with 4 decimal places, so 10.5 is stored as 10.5000; unlike
        ' decimal it takes no precision argument.
        _table += " 	[Valor] [money] NULL, "
        _table += " 	[CodViagens] [int] NULL, "
        _table += " 	[Local] [varchar](30) NULL, "
        _table += " 	[CodClientes] [int] NULL, "
        _table += "  CONSTRAINT [PK_TAB_VeiculosAbastecimentos] PRIMARY KEY CLUSTERED  "
        _table += " ( "
        _table += " 	[Cod] ASC "
        _table += " )WITH (PAD_INDEX = OFF, STATISTICS_NORECOMPUTE = OFF, IGNORE_DUP_KEY = OFF, ALLOW_ROW_LOCKS = ON, ALLOW_PAGE_LOCKS = ON) ON [PRIMARY] "
        _table += " ) ON [PRIMARY] "

        _QueryArray.Add(_table)

        ' Texto uses the text type, which is why this block alone adds TEXTIMAGE_ON [PRIMARY]:
        ' that clause names the filegroup for the table's large-object data.
        _table = " CREATE TABLE [frota].[TAB_VeiculosEquipamentos]( "
        _table += " 	[Cod] [int] IDENTITY(1,1) NOT NULL, "
        _table += " 	[CodVeiculos] [int] NULL, "
        _table += " 	[Descricao] [varchar](50) NULL, "
        _table += " 	[Texto] [text] NULL, "
        _table += "  CONSTRAINT [PK_TAB_VeiculosEquipamentos] PRIMARY KEY CLUSTERED  "
        _table += " ( "
        _table += " 	[Cod] ASC "
        _table += " )WITH (PAD_INDEX = OFF, STATISTICS_NORECOMPUTE = OFF, IGNORE_DUP_KEY = OFF, ALLOW_ROW_LOCKS = ON, ALLOW_PAGE_LOCKS = ON) ON [PRIMARY] "
        _table += " ) ON [PRIMARY] TEXTIMAGE_ON [PRIMARY] "

        _QueryArray.Add(_table)

        ' The vehicle column here is CodVeiculo, singular, unlike CodVeiculos in the sibling
        ' tables. The foreign key further down uses this exact name, so any rename must change
        ' both.
        _table = " CREATE TABLE [frota].[TAB_VeiculosManutencao]( "
        _table += " 	[Cod] [int] IDENTITY(1,1) NOT NULL, "
        _table += " 	[CodVeiculo] [int] NULL, "
        _table += " 	[Data] [datetime] NULL, "
        _table += " 	[CodTiposManutencao] [int] NULL, "
        _table += " 	[Historico] [varchar](500) NULL, "
        _table += " 	[KM] [decimal](18, 2) NULL, "
        _table += " 	[Quantidade] [decimal](18, 2) NULL, "
        _table += " 	[Valor] [money] NULL, "
        _table += " 	[CodClientes] [int] NULL, "
        _table += " 	[LocalManutencao] [varchar](100) NULL, "
        _table += "  CONSTRAINT [PK_TAB_VeiculosManutencao] PRIMARY KEY CLUSTERED  "
        _table += " ( "
        _table += " 	[Cod] ASC "
        _table += " )WITH (PAD_INDEX = OFF, STATISTICS_NORECOMPUTE = OFF, IGNORE_DUP_KEY = OFF, ALLOW_ROW_LOCKS = ON, ALLOW_PAGE_LOCKS = ON) ON [PRIMARY] "
        _table += " ) ON [PRIMARY] "

        _QueryArray.Add(_table)

        ' Descricao and Situacao start at 30 and 20 characters; later ALTER COLUMN entries widen
        ' both to 100.
        _table = " CREATE TABLE [frota].[TAB_VeiculosPneus]( "
        _table += " 	[Cod] [int] IDENTITY(1,1) NOT NULL, "
        _table += " 	[CodVeiculos] [int] NULL, "
        _table += " 	[Descricao] [varchar](30) NULL, "
        _table += " 	[Marca] [varchar](30) NULL, "
        _table += " 	[Situacao] [varchar](20) NULL, "
        _table += "  CONSTRAINT [PK_TAB_VeiculosPneus] PRIMARY KEY CLUSTERED  "
        _table += " ( "
        _table += " 	[Cod] ASC "
        _table += " )WITH (PAD_INDEX = OFF, STATISTICS_NORECOMPUTE = OFF, IGNORE_DUP_KEY = OFF, ALLOW_ROW_LOCKS = ON, ALLOW_PAGE_LOCKS = ON) ON [PRIMARY] "
        _table += " ) ON [PRIMARY] "

        _QueryArray.Add(_table)

        ' Links a tyre, a vehicle and a trip with a KM figure. Three separate foreign keys added
        ' later tie it to TAB_VeiculosPneus, TAB_Veiculos and TAB_Viagens, so all three tables
        ' must precede those constraints.
        _table = " CREATE TABLE [frota].[TAB_VeiculosPneusKM]( "
        _table += " 	[Cod] [int] IDENTITY(1,1) NOT NULL, "
        _table += " 	[CodViagens] [int] NULL, "
        _table += " 	[KM] [decimal](18, 2) NULL, "
        _table += " 	[CodVeiculos] [int] NULL, "
        _table += " 	[CodVeiculosPneus] [int] NULL, "
        _table += "  CONSTRAINT [PK_TAB_VeiculosPneusKM] PRIMARY KEY CLUSTERED  "
        _table += " ( "
        _table += " 	[Cod] ASC "
        _table += " )WITH (PAD_INDEX = OFF, STATISTICS_NORECOMPUTE = OFF, IGNORE_DUP_KEY = OFF, ALLOW_ROW_LOCKS = ON, ALLOW_PAGE_LOCKS = ON) ON [PRIMARY] "
        _table += " ) ON [PRIMARY] "

        _QueryArray.Add(_table)

        ' Pairs a vehicle with a maintenance type and a KM value. Both references are nullable, so
        ' once the foreign keys are in place a row may carry either, both or neither.
        _table = " CREATE TABLE [frota].[TAB_VeiculosTipoManutencao]( "
        _table += " 	[Cod] [int] IDENTITY(1,1) NOT NULL, "
        _table += " 	[CodVeiculos] [int] NULL, "
        _table += " 	[CodTiposManutencao] [int] NULL, "
        _table += " 	[KM] [decimal](18, 2) NULL, "
        _table += "  CONSTRAINT [PK_TAB_VeiculosTipoManutencao] PRIMARY KEY CLUSTERED  "
        _table += " ( "
        _table += " 	[Cod] ASC "
        _table += " )WITH (PAD_INDEX = OFF, STATISTICS_NORECOMPUTE = OFF, IGNORE_DUP_KEY = OFF, ALLOW_ROW_LOCKS = ON, ALLOW_PAGE_LOCKS = ON) ON [PRIMARY] "
        _table += " ) ON [PRIMARY] "

        _QueryArray.Add(_table)

        ' Trip table, referenced by fueling, tyre-KM, advance, bill, delivery and posting rows.
        ' KMSaida, KMChegada and KMRodados are three independent columns; nothing in the schema
        ' derives KMRodados from the other two.
        _table = " CREATE TABLE [frota].[TAB_Viagens]( "
        _table += " 	[Cod] [int] IDENTITY(1,1) NOT NULL, "
        _table += " 	[CodRota] [int] NULL, "
        _table += " 	[CodVeiculos] [int] NULL, "
        _table += " 	[CodFuncionarios] [int] NULL, "
        _table += " 	[KMSaida] [decimal](18, 2) NULL, "
        _table += " 	[KMChegada] [decimal](18, 2) NULL, "
        _table += " 	[KMRodados] [decimal](18, 2) NULL, "
        _table += " 	[DataSaida] [datetime] NULL, "
        _table += " 	[DataRetorno] [datetime] NULL, "
        _table += "  CONSTRAINT [PK_TAB_Viagens] PRIMARY KEY CLUSTERED  "
        _table += " ( "
        _table += " 	[Cod] ASC "
        _table += " )WITH (PAD_INDEX = OFF, STATISTICS_NORECOMPUTE = OFF, IGNORE_DUP_KEY = OFF, ALLOW_ROW_LOCKS = ON, ALLOW_PAGE_LOCKS = ON) ON [PRIMARY] "
        _table += " ) ON [PRIMARY] "

        _QueryArray.Add(_table)

        ' Its expense-type column is CodTipoDespesa, while TAB_ViagensContas names the same
        ' reference CodTiposDespesas. Each foreign key below uses its own table's spelling.
        _table = " CREATE TABLE [frota].[TAB_ViagensAdiantamentos]( "
        _table += " 	[Cod] [int] IDENTITY(1,1) NOT NULL, "
        _table += " 	[CodViagens] [int] NULL, "
        _table += " 	[CodTipoDespesa] [int] NULL, "
        _table += " 	[Historico] [varchar](50) NULL, "
        _table += " 	[Valor] [money] NULL, "
        _table += "  CONSTRAINT [PK_TAB_ViagensAdiantamentos] PRIMARY KEY CLUSTERED  "
        _table += " ( "
        _table += " 	[Cod] ASC "
        _table += " )WITH (PAD_INDEX = OFF, STATISTICS_NORECOMPUTE = OFF, IGNORE_DUP_KEY = OFF, ALLOW_ROW_LOCKS = ON, ALLOW_PAGE_LOCKS = ON) ON [PRIMARY] "
        _table += " ) ON [PRIMARY] "

        _QueryArray.Add(_table)

        _table = " CREATE TABLE [frota].[TAB_ViagensContas]( "
        _table += " 	[Cod] [int] IDENTITY(1,1) NOT NULL, "
        _table += " 	[CodViagens] [int] NULL, "
        _table += " 	[CodTiposDespesas] [int] NULL, "
        _table += " 	[Data] [datetime] NULL, "
        _table += " 	[Historico] [varchar](30) NULL, "
        _table += " 	[Valor] [money] NULL, "
        _table += "  CONSTRAINT [PK_TAB_ViagensContas] PRIMARY KEY CLUSTERED  "
        _table += " ( "
        _table += " 	[Cod] ASC "
        _table += " )WITH (PAD_INDEX = OFF, STATISTICS_NORECOMPUTE = OFF, IGNORE_DUP_KEY = OFF, ALLOW_ROW_LOCKS = ON, ALLOW_PAGE_LOCKS = ON) ON [PRIMARY] "
        _table += " ) ON [PRIMARY] "

        _QueryArray.Add(_table)


        ' Delivery rows start with CodCidades, Valor, Frete and Quantidade. Later entries rename
        ' the first three, drop Quantidade and add many columns, so code reading this table must
        ' use the final names.
        _table = " CREATE TABLE [frota].[TAB_ViagensEntregas]( "
        _table += " 	[Cod] [int] IDENTITY(1,1) NOT NULL, "
        _table += " 	[CodViagens] [int] NULL, "
        _table += " 	[Cliente] [varchar](50) NULL, "
        _table += " 	[CodCidades] [int] NULL, "
        _table += " 	[Data] [datetime] NULL, "
        _table += " 	[Quantidade] [decimal](18, 2) NULL, "
        _table += " 	[Valor] [money] NULL, "
        _table += " 	[Frete] [money] NULL, "
        _table += "  CONSTRAINT [PK_TAB_ViagensEntregas] PRIMARY KEY CLUSTERED  "
        _table += " ( "
        _table += " 	[Cod] ASC "
        _table += " )WITH (PAD_INDEX = OFF, STATISTICS_NORECOMPUTE = OFF, IGNORE_DUP_KEY = OFF, ALLOW_ROW_LOCKS = ON, ALLOW_PAGE_LOCKS = ON) ON [PRIMARY] "
        _table += " ) ON [PRIMARY] "

        _QueryArray.Add(_table)

        ' Indexes TAB_Veiculos.CodFuncionarios ahead of its foreign key. SQL Server does not index
        ' foreign key columns on its own, so joins, and deletes on the employee side, would
        ' otherwise scan the vehicle table.
        _table = " CREATE NONCLUSTERED INDEX [FK_TAB_Funcionarios] ON [frota].[TAB_Veiculos] "
        _table += " ( "
        _table += " 	[CodFuncionarios] ASC "
        _table += " )WITH (PAD_INDEX = OFF, STATISTICS_NORECOMPUTE = OFF, SORT_IN_TEMPDB = OFF, DROP_EXISTING = OFF, ONLINE = OFF, ALLOW_ROW_LOCKS = ON, ALLOW_PAGE_LOCKS = ON) ON [PRIMARY] "

        _QueryArray.Add(_table)

        ' Adds the default for SolicitaQuantidade. From here on, an insert that leaves the column
        ' out stores 0 (false); rows already present keep their value.
        _QueryArray.Add(" ALTER TABLE [frota].[TAB_TiposManutencao] ADD  CONSTRAINT [DF_TAB_TiposManutencao_SolicitaQuantidade]  DEFAULT ((0)) FOR [SolicitaQuantidade] ")

        ' From here on, each relationship is added in two steps. WITH CHECK validates the rows
        ' already present, so the ALTER fails if any CodRotas has no matching TAB_Rotas.Cod. The
        ' CHECK CONSTRAINT that follows enables the constraint, which leaves it active whatever
        ' its previous state.
        _table = " ALTER TABLE [frota].[TAB_Rotas_Pontos]  WITH CHECK ADD  CONSTRAINT [FK_TAB_Rotas_Pontos_TAB_Rotas_Cod] FOREIGN KEY([CodRotas]) "
        _table += " REFERENCES [frota].[TAB_Rotas] ([Cod]) "

        _QueryArray.Add(_table)

        _QueryArray.Add(" ALTER TABLE [frota].[TAB_Rotas_Pontos] CHECK CONSTRAINT [FK_TAB_Rotas_Pontos_TAB_Rotas_Cod] ")


        ' Cross-schema reference into dbo: the table must exist with a key on Cod before this
        ' runs. A NULL CodFuncionarios is not checked, so vehicles without an employee remain
        ' valid.
        _table = " ALTER TABLE [frota].[TAB_Veiculos]  WITH CHECK ADD  CONSTRAINT [FK_TAB_Veiculos_TAB_Funcionarios_Cod] FOREIGN KEY([CodFuncionarios]) "
        _table += " REFERENCES [dbo].[TAB_Funcionarios] ([Cod]) "
        _QueryArray.Add(_table)

        _QueryArray.Add(" ALTER TABLE [frota].[TAB_Veiculos] CHECK CONSTRAINT [FK_TAB_Veiculos_TAB_Funcionarios_Cod] ")

        _table = " ALTER TABLE [frota].[TAB_VeiculosAbastecimentos]  WITH CHECK ADD  CONSTRAINT [FK_TAB_VeiculosAbastecimentos_TAB_Clientes_Cod] FOREIGN KEY([CodClientes]) "
        _table += " REFERENCES [dbo].[TAB_Clientes] ([Cod]) "
        _QueryArray.Add(_table)

        _QueryArray.Add(" ALTER TABLE [frota].[TAB_VeiculosAbastecimentos] CHECK CONSTRAINT [FK_TAB_VeiculosAbastecimentos_TAB_Clientes_Cod] ")

        ' TAB_VeiculosAbastecimentos gets three independent references in a row (clients,
        ' vehicles, trips). Each needs only its own target table to exist, so they could follow in
        ' any order among themselves.
        _table = " ALTER TABLE [frota].[TAB_VeiculosAbastecimentos]  WITH CHECK ADD  CONSTRAINT [FK_TAB_VeiculosAbastecimentos_TAB_Veiculos_Cod] FOREIGN KEY([CodVeiculos]) "
        _table += " REFERENCES [frota].[TAB_Veiculos] ([Cod]) "
        _QueryArray.Add(_table)

        _QueryArray.Add(" ALTER TABLE [frota].[TAB_VeiculosAbastecimentos] CHECK CONSTRAINT [FK_TAB_VeiculosAbastecimentos_TAB_Veiculos_Cod] ")

        _table = " ALTER TABLE [frota].[TAB_VeiculosAbastecimentos]  WITH CHECK ADD  CONSTRAINT [FK_TAB_VeiculosAbastecimentos_TAB_Viagens_Cod] FOREIGN KEY([CodViagens]) "
        _table += " REFERENCES [frota].[TAB_Viagens] ([Cod]) "
        _QueryArray.Add(_table)

        _QueryArray.Add(" ALTER TABLE [frota].[TAB_VeiculosAbastecimentos] CHECK CONSTRAINT [FK_TAB_VeiculosAbastecimentos_TAB_Viagens_Cod] ")

        _table = " ALTER TABLE [frota].[TAB_VeiculosEquipamentos]  WITH CHECK ADD  CONSTRAINT [FK_TAB_VeiculosEquipamentos_TAB_Veiculos_Cod] FOREIGN KEY([CodVeiculos]) "
        _table += " REFERENCES [frota].[TAB_Veiculos] ([Cod]) "
        _QueryArray.Add(_table)

        _QueryArray.Add(" ALTER TABLE [frota].[TAB_VeiculosEquipamentos] CHECK CONSTRAINT [FK_TAB_VeiculosEquipamentos_TAB_Veiculos_Cod] ")

        _table = " ALTER TABLE [frota].[TAB_VeiculosManutencao]  WITH CHECK ADD  CONSTRAINT [FK_TAB_VeiculosManutencao_TAB_Clientes_Cod] FOREIGN KEY([CodClientes]) "
        _table += " REFERENCES [dbo].[TAB_Clientes] ([Cod]) "
        _QueryArray.Add(_table)

        _QueryArray.Add(" ALTER TABLE [frota].[TAB_VeiculosManutencao] CHECK CONSTRAINT [FK_TAB_VeiculosManutencao_TAB_Clientes_Cod] ")

        _table = " ALTER TABLE [frota].[TAB_VeiculosManutencao]  WITH CHECK ADD  CONSTRAINT [FK_TAB_VeiculosManutencao_TAB_TiposManutencao_Cod] FOREIGN KEY([CodTiposManutencao]) "
        _table += " REFERENCES [frota].[TAB_TiposManutencao] ([Cod]) "
        _QueryArray.Add(_table)

        _QueryArray.Add(" ALTER TABLE [frota].[TAB_VeiculosManutencao] CHECK CONSTRAINT [FK_TAB_VeiculosManutencao_TAB_TiposManutencao_Cod] ")

        ' Uses CodVeiculo, the singular column of TAB_VeiculosManutencao.
        _table = " ALTER TABLE [frota].[TAB_VeiculosManutencao]  WITH CHECK ADD  CONSTRAINT [FK_TAB_VeiculosManutencao_TAB_Veiculos_Cod] FOREIGN KEY([CodVeiculo]) "
        _table += " REFERENCES [frota].[TAB_Veiculos] ([Cod]) "
        _QueryArray.Add(_table)

        _QueryArray.Add(" ALTER TABLE [frota].[TAB_VeiculosManutencao] CHECK CONSTRAINT [FK_TAB_VeiculosManutencao_TAB_Veiculos_Cod] ")

        _table = " ALTER TABLE [frota].[TAB_VeiculosPneus]  WITH CHECK ADD  CONSTRAINT [FK_TAB_VeiculosPneus_TAB_Veiculos_Cod] FOREIGN KEY([CodVeiculos]) "
        _table += " REFERENCES [frota].[TAB_Veiculos] ([Cod]) "
        _QueryArray.Add(_table)

        _QueryArray.Add(" ALTER TABLE [frota].[TAB_VeiculosPneus] CHECK CONSTRAINT [FK_TAB_VeiculosPneus_TAB_Veiculos_Cod] ")

        _table = " ALTER TABLE [frota].[TAB_VeiculosPneusKM]  WITH CHECK ADD  CONSTRAINT [FK_TAB_VeiculosPneusKM_TAB_Veiculos_Cod] FOREIGN KEY([CodVeiculos]) "
        _table += " REFERENCES [frota].[TAB_Veiculos] ([Cod]) "
        _QueryArray.Add(_table)

        _QueryArray.Add(" ALTER TABLE [frota].[TAB_VeiculosPneusKM] CHECK CONSTRAINT [FK_TAB_VeiculosPneusKM_TAB_Veiculos_Cod] ")

        ' References the tyre table rather than the vehicle table. A tyre-KM row's
        ' CodVeiculosPneus must match an existing TAB_VeiculosPneus.Cod, but nothing checks that
        ' the tyre's own CodVeiculos equals the row's CodVeiculos.
        _table = " ALTER TABLE [frota].[TAB_VeiculosPneusKM]  WITH CHECK ADD  CONSTRAINT [FK_TAB_VeiculosPneusKM_TAB_VeiculosPneus_Cod] FOREIGN KEY([CodVeiculosPneus]) "
        _table += " REFERENCES [frota].[TAB_VeiculosPneus] ([Cod]) "
        _QueryArray.Add(_table)

        _QueryArray.Add(" ALTER TABLE [frota].[TAB_VeiculosPneusKM] CHECK CONSTRAINT [FK_TAB_VeiculosPneusKM_TAB_VeiculosPneus_Cod] ")

        _table = " ALTER TABLE [frota].[TAB_VeiculosPneusKM]  WITH CHECK ADD  CONSTRAINT [FK_TAB_VeiculosPneusKM_TAB_Viagens_Cod] FOREIGN KEY([CodViagens]) "
        _table += " REFERENCES [frota].[TAB_Viagens] ([Cod]) "
        _QueryArray.Add(_table)

        _QueryArray.Add(" ALTER TABLE [frota].[TAB_VeiculosPneusKM] CHECK CONSTRAINT [FK_TAB_VeiculosPneusKM_TAB_Viagens_Cod] ")

        _table = " ALTER TABLE [frota].[TAB_VeiculosTipoManutencao]  WITH CHECK ADD  CONSTRAINT [FK_TAB_VeiculosTipoManutencao_TAB_TiposManutencao_Cod] FOREIGN KEY([CodTiposManutencao]) "
        _table += " REFERENCES [frota].[TAB_TiposManutencao] ([Cod]) "
        _QueryArray.Add(_table)

        _QueryArray.Add(" ALTER TABLE [frota].[TAB_VeiculosTipoManutencao] CHECK CONSTRAINT [FK_TAB_VeiculosTipoManutencao_TAB_TiposManutencao_Cod] ")

        _table = " ALTER TABLE [frota].[TAB_VeiculosTipoManutencao]  WITH CHECK ADD  CONSTRAINT [FK_TAB_VeiculosTipoManutencao_TAB_Veiculos_Cod] FOREIGN KEY([CodVeiculos]) "
        _table += " REFERENCES [frota].[TAB_Veiculos] ([Cod]) "
        _QueryArray.Add(_table)

        _QueryArray.Add(" ALTER TABLE [frota].[TAB_VeiculosTipoManutencao] CHECK CONSTRAINT [FK_TAB_VeiculosTipoManutencao_TAB_Veiculos_Cod] ")

        _table = " ALTER TABLE [frota].[TAB_Viagens]  WITH CHECK ADD  CONSTRAINT [FK_TAB_Viagens_TAB_Funcionarios_Cod] FOREIGN KEY([CodFuncionarios]) "
        _table += " REFERENCES [dbo].[TAB_Funcionarios] ([Cod]) "
        _QueryArray.Add(_table)

        _QueryArray.Add(" ALTER TABLE [frota].[TAB_Viagens] CHECK CONSTRAINT [FK_TAB_Viagens_TAB_Funcionarios_Cod] ")

        _table = " ALTER TABLE [frota].[TAB_Viagens]  WITH CHECK ADD  CONSTRAINT [FK_TAB_Viagens_TAB_Rotas_cod] FOREIGN KEY([CodRota]) "
        _table += " REFERENCES [frota].[TAB_Rotas] ([Cod]) "
        _QueryArray.Add(_table)

        _QueryArray.Add(" ALTER TABLE [frota].[TAB_Viagens] CHECK CONSTRAINT [FK_TAB_Viagens_TAB_Rotas_cod] ")

        _table = " ALTER TABLE [frota].[TAB_Viagens]  WITH CHECK ADD  CONSTRAINT [FK_TAB_Viagens_TAB_Veiculos_Cod] FOREIGN KEY([CodVeiculos]) "
        _table += " REFERENCES [frota].[TAB_Veiculos] ([Cod]) "
        _QueryArray.Add(_table)

        _QueryArray.Add(" ALTER TABLE [frota].[TAB_Viagens] CHECK CONSTRAINT [FK_TAB_Viagens_TAB_Veiculos_Cod] ")

        _table = " ALTER TABLE [frota].[TAB_ViagensAdiantamentos]  WITH CHECK ADD  CONSTRAINT [FK_TAB_ViagensAdiantamentos_TAB_TipoDespesas_Cod] FOREIGN KEY([CodTipoDespesa]) "
        _table += " REFERENCES [frota].[TAB_TiposDespesas] ([Cod]) "
        _QueryArray.Add(_table)

        _QueryArray.Add(" ALTER TABLE [frota].[TAB_ViagensAdiantamentos] CHECK CONSTRAINT [FK_TAB_ViagensAdiantamentos_TAB_TipoDespesas_Cod] ")

        ' The CHECK CONSTRAINT in the next entry repeats this constraint name character for
        ' character, so both must change together if the name is ever edited.
        _table = " ALTER TABLE [frota].[TAB_ViagensAdiantamentos]  WITH CHECK ADD  CONSTRAINT [FK_TAB_ViagensAdiatamentos_TAB_Viagens_Cod] FOREIGN KEY([CodViagens]) "
        _table += " REFERENCES [frota].[TAB_Viagens] ([Cod]) "
        _QueryArray.Add(_table)

        _QueryArray.Add(" ALTER TABLE [frota].[TAB_ViagensAdiantamentos] CHECK CONSTRAINT [FK_TAB_ViagensAdiatamentos_TAB_Viagens_Cod] ")

        _table = " ALTER TABLE [frota].[TAB_ViagensContas]  WITH CHECK ADD  CONSTRAINT [FK_TAB_ViagensContas_TAB_TiposDespesas_Cod] FOREIGN KEY([CodTiposDespesas]) "
        _table += " REFERENCES [frota].[TAB_TiposDespesas] ([Cod]) "
        _QueryArray.Add(_table)

        _QueryArray.Add(" ALTER TABLE [frota].[TAB_ViagensContas] CHECK CONSTRAINT [FK_TAB_ViagensContas_TAB_TiposDespesas_Cod] ")

        _table = " ALTER TABLE [frota].[TAB_ViagensContas]  WITH CHECK ADD  CONSTRAINT [FK_TAB_ViagensContas_TAB_Viagens_Cod] FOREIGN KEY([CodViagens]) "
        _table += " REFERENCES [frota].[TAB_Viagens] ([Cod]) "
        _QueryArray.Add(_table)

        _QueryArray.Add(" ALTER TABLE [frota].[TAB_ViagensContas] CHECK CONSTRAINT [FK_TAB_ViagensContas_TAB_Viagens_Cod] ")

        ' This delivery-to-city constraint is dropped again further down, before CodCidades is
        ' renamed. Its successors are recreated under new names near the end.
        _table = " ALTER TABLE [frota].[TAB_ViagensEntregas]  WITH CHECK ADD  CONSTRAINT [FK_TAB_ViagensEntregas_TAB_Cidades_Cod] FOREIGN KEY([CodCidades]) "
        _table += " REFERENCES [dbo].[TAB_Cidades] ([Cod]) "
        _QueryArray.Add(_table)

        _QueryArray.Add(" ALTER TABLE [frota].[TAB_ViagensEntregas] CHECK CONSTRAINT [FK_TAB_ViagensEntregas_TAB_Cidades_Cod] ")

        _table = " ALTER TABLE [frota].[TAB_ViagensEntregas]  WITH CHECK ADD  CONSTRAINT [FK_TAB_ViagensEntregas_TAB_Viagens_Cod] FOREIGN KEY([CodViagens]) "
        _table += " REFERENCES [frota].[TAB_Viagens] ([Cod]) "
        _QueryArray.Add(_table)

        _QueryArray.Add(" ALTER TABLE [frota].[TAB_ViagensEntregas] CHECK CONSTRAINT [FK_TAB_ViagensEntregas_TAB_Viagens_Cod] ")

        ' Like every column addition here, this adds a nullable column, so existing rows simply
        ' get NULL. The foreign key in the next entry accepts those NULLs.
        _QueryArray.Add(" ALTER TABLE [frota].[TAB_ViagensEntregas] ADD CodClientes int ")
        _QueryArray.Add(" ALTER TABLE [frota].[TAB_ViagensEntregas]  WITH CHECK ADD  CONSTRAINT [FK_TAB_ViagensEntregas_TAB_Clientes_Cod] FOREIGN KEY([CodClientes]) REFERENCES [dbo].[TAB_Clientes] ([Cod]) ")
        _QueryArray.Add(" ALTER TABLE [frota].[TAB_ViagensEntregas] CHECK CONSTRAINT [FK_TAB_ViagensEntregas_TAB_Clientes_Cod] ")

        ' NumeroNota starts as int and is later renamed to Documento and converted to varchar(16).
        ' An int needs at most 11 characters (-2147483648), so every value survives that
        ' conversion.
        _QueryArray.Add(" ALTER TABLE [frota].[TAB_ViagensEntregas] ADD NumeroNota int ")

        ' HoraSaida and HoraRetorno are text columns of up to 8 characters, kept beside the
        ' datetime columns DataSaida and DataRetorno.
        _QueryArray.Add(" ALTER TABLE [frota].[TAB_Viagens] ADD HoraSaida varchar(8) ")
        _QueryArray.Add(" ALTER TABLE [frota].[TAB_Viagens] ADD HoraRetorno varchar(8) ")

        ' Three nullable vehicle columns; existing vehicles get NULL in each.
        _QueryArray.Add(" ALTER TABLE [frota].[TAB_Veiculos] ADD DataValidadeTacografo datetime ")
        _QueryArray.Add(" ALTER TABLE [frota].[TAB_Veiculos] ADD DataVencimentoIPVA datetime ")
        _QueryArray.Add(" ALTER TABLE [frota].[TAB_Veiculos] ADD Renavam varchar(11) ")


        ' Adds integer city references to routes, while the text columns CidadeOrigem and
        ' CidadeDestino stay in place. These first constraints are dropped near the end by guarded
        ' entries that match their names exactly, and then recreated under FK_frota_ names.
        _QueryArray.Add(" ALTER TABLE [frota].[TAB_Rotas] ADD CodCidadesOrigem int ")
        _QueryArray.Add(" ALTER TABLE [frota].[TAB_Rotas]  WITH CHECK ADD  CONSTRAINT [FK_TAB_Rotas_TAB_Cidades_Cod_Oritem] FOREIGN KEY([CodCidadesOrigem]) REFERENCES [dbo].[TAB_Cidades] ([Cod]) ")
        _QueryArray.Add(" ALTER TABLE [frota].[TAB_Rotas] CHECK CONSTRAINT [FK_TAB_Rotas_TAB_Cidades_Cod_Oritem] ")
        _QueryArray.Add(" ALTER TABLE [frota].[TAB_Rotas] ADD CodCidadesDestino int ")
        _QueryArray.Add(" ALTER TABLE [frota].[TAB_Rotas]  WITH CHECK ADD  CONSTRAINT [FK_TAB_Rotas_TAB_Cidades_Cod_Destino] FOREIGN KEY([CodCidadesDestino]) REFERENCES [dbo].[TAB_Cidades] ([Cod]) ")
        _QueryArray.Add(" ALTER TABLE [frota].[TAB_Rotas] CHECK CONSTRAINT [FK_TAB_Rotas_TAB_Cidades_Cod_Destino] ")

        ' Route points get the same kind of integer city reference. It too is dropped and
        ' recreated under a new name near the end.
        _QueryArray.Add(" ALTER TABLE [frota].[TAB_Rotas_Pontos] ADD CodCidades int ")
        _QueryArray.Add(" ALTER TABLE [frota].[TAB_Rotas_Pontos]  WITH CHECK ADD  CONSTRAINT [FK_TAB_Rotas_Pontos_TAB_Cidades_Cod] FOREIGN KEY([CodCidades]) REFERENCES [dbo].[TAB_Cidades] ([Cod]) ")
        _QueryArray.Add(" ALTER TABLE [frota].[TAB_Rotas_Pontos] CHECK CONSTRAINT [FK_TAB_Rotas_Pontos_TAB_Cidades_Cod] ")

        ' Widens the two columns from 30 and 20 characters to 100; widening keeps every existing
        ' value.
        _QueryArray.Add("ALTER TABLE [frota].[TAB_VeiculosPneus] ALTER COLUMN Descricao varchar(100)")
        _QueryArray.Add("ALTER TABLE [frota].[TAB_VeiculosPneus] ALTER COLUMN Situacao varchar(100)")

        ' Two more nullable fueling columns, again NULL for rows already stored.
        _QueryArray.Add("ALTER TABLE [frota].[TAB_VeiculosAbastecimentos] ADD QuantidadeArla decimal(18, 2) ")
        _QueryArray.Add("ALTER TABLE [frota].[TAB_VeiculosAbastecimentos] ADD ValorArla money ")

        ' TAB_Contas is created here because the posting, fueling and delivery entries that follow
        ' reference it. Tipo is later renamed to TipoConta, and a new Tipo column takes its name.
        ' The primary key is declared inline without WITH options, so SQL Server's defaults apply
        ' and it goes on the default filegroup.
        _table = "CREATE TABLE [frota].[TAB_Contas]("
        _table += "    [Cod] [int] IDENTITY(1,1) NOT NULL, "
        _table += "    [Descricao] [varchar](100), "
        _table += "    [Tipo] [tinyint], "
        _table += "    [CodPlanoContas] [int] "
        _table += "  CONSTRAINT PK_TAB_Contas PRIMARY KEY CLUSTERED (Cod))"
        _QueryArray.Add(_table)

        ' One entry, two statements: the foreign key to dbo.TAB_ContabilidadePlanoContas and its
        ' CHECK CONSTRAINT, separated by semicolons. This entry and the later ones written the
        ' same way differ from the earlier pairs, which use two entries.
        _table = " ALTER TABLE [frota].[TAB_Contas] "
        _table += "    With CHECK ADD  CONSTRAINT [FK_TAB_ContabilidadePlanoContas_Cod] "
        _table += "    FOREIGN KEY([CodPlanoContas]) "
        _table += "    REFERENCES [dbo].[TAB_ContabilidadePlanoContas]([Cod]); "
        _table += " ALTER TABLE [frota].[TAB_Contas] CHECK CONSTRAINT [FK_TAB_ContabilidadePlanoContas_Cod];"
        _QueryArray.Add(_table)

        ' Indexes the new foreign key column, naming the index after the referenced table, as the
        ' later indexes also do. Index names only need to be unique within a table, which is why
        ' FK_TAB_Contas and FK_TAB_Bancos appear on several tables, whereas constraint names must
        ' be unique across the schema.
        _table = "CREATE NONCLUSTERED INDEX FK_TAB_ContabilidadePlanoContas ON frota.TAB_Contas"
        _table += "  ( "
        _table += " 	CodPlanoContas ASC "
        _table += "  ) ON [PRIMARY] "
        _QueryArray.Add(_table)

        ' Posting table tying an amount to a client, an account, a vehicle and a trip. Its four
        ' foreign keys and four indexes follow, and all four references are nullable.
        _table = "  CREATE TABLE [frota].[TAB_VeiculosLancamentos]( "
        _table += " [Cod] [int] IDENTITY(1,1) NOT NULL, "
        _table += " [Data] [datetime] NULL, "
        _table += " [Documento] [varchar](20) NULL, "
        _table += " [Historico] [varchar](100) NULL, "
        _table += " [Valor] [money] NULL, "
        _table += " [CodClientes] [int] NULL, "
        _table += " [CodContas] [int] NULL, "
        _table += " [CodVeiculos] [int] NULL, "
        _table += " [CodViagens] [int] NULL, "
        _table += " CONSTRAINT [PK_TAB_VeiculosLancamentos] PRIMARY KEY CLUSTERED "
        _table += " ( "
        _table += " [Cod] Asc"
        _table += "  ))"
        _QueryArray.Add(_table)

        ' This table uses short constraint names such as FK_TAB_Clientes_Cod. Constraint names
        ' share one namespace per schema, so no other frota constraint may reuse them.
        _table = " ALTER TABLE [frota].[TAB_VeiculosLancamentos] "
        _table += "    With CHECK ADD  CONSTRAINT [FK_TAB_Clientes_Cod] "
        _table += "    FOREIGN KEY([CodClientes]) "
        _table += "    REFERENCES [dbo].[TAB_Clientes]([Cod]); "
        _table += " ALTER TABLE [frota].[TAB_VeiculosLancamentos] CHECK CONSTRAINT [FK_TAB_Clientes_Cod];"
        _QueryArray.Add(_table)

        _table = " ALTER TABLE [frota].[TAB_VeiculosLancamentos] "
        _table += "    With CHECK ADD  CONSTRAINT [FK_TAB_Contas_Cod] "
        _table += "    FOREIGN KEY([CodContas]) "
        _table += "    REFERENCES [frota].[TAB_Contas]([Cod]); "
        _table += " ALTER TABLE [frota].[TAB_VeiculosLancamentos] CHECK CONSTRAINT [FK_TAB_Contas_Cod];"
        _QueryArray.Add(_table)

        _table = " ALTER TABLE [frota].[TAB_VeiculosLancamentos] "
        _table += "    With CHECK ADD  CONSTRAINT [FK_TAB_Veiculos_Cod] "
        _table += "    FOREIGN KEY([CodVeiculos]) "
        _table += "    REFERENCES [frota].[TAB_Veiculos]([Cod]); "
        _table += " ALTER TABLE [frota].[TAB_VeiculosLancamentos] CHECK CONSTRAINT [FK_TAB_Veiculos_Cod];"
        _QueryArray.Add(_table)

        _table = " ALTER TABLE [frota].[TAB_VeiculosLancamentos] "
        _table += "    With CHECK ADD  CONSTRAINT [FK_TAB_Viagens_Cod] "
        _table += "    FOREIGN KEY([CodViagens]) "
        _table += "    REFERENCES [frota].[TAB_Viagens]([Cod]); "
        _table += " ALTER TABLE [frota].[TAB_VeiculosLancamentos] CHECK CONSTRAINT [FK_TAB_Viagens_Cod];"
        _QueryArray.Add(_table)

        ' One nonclustered index per foreign key column of the posting table, each created after
        ' its constraint; SQL Server does not care which of the two comes first.
        _table = "CREATE NONCLUSTERED INDEX FK_TAB_Clientes ON frota.TAB_VeiculosLancamentos "
        _table += "  ( "
        _table += " 	CodClientes ASC "
        _table += "  ) ON [PRIMARY] "
        _QueryArray.Add(_table)

        _table = "CREATE NONCLUSTERED INDEX FK_TAB_Contas ON frota.TAB_VeiculosLancamentos "
        _table += "  ( "
        _table += " 	CodContas ASC "
        _table += "  ) ON [PRIMARY] "
        _QueryArray.Add(_table)

        _table = "CREATE NONCLUSTERED INDEX FK_TAB_Veiculos ON frota.TAB_VeiculosLancamentos "
        _table += "  ( "
        _table += " 	CodVeiculos ASC "
        _table += "  ) ON [PRIMARY] "
        _QueryArray.Add(_table)

        _table = "CREATE NONCLUSTERED INDEX FK_TAB_Viagens ON frota.TAB_VeiculosLancamentos "
        _table += "  ( "
        _table += " 	CodViagens ASC "
        _table += "  ) ON [PRIMARY] "
        _QueryArray.Add(_table)

        ' Adds CodEmpresas to trips. The foreign key in the next entry refers to it, so the two
        ' cannot swap places, and because they are separate entries the column exists by the time
        ' the constraint is compiled.
        _QueryArray.Add("ALTER TABLE [frota].[TAB_Viagens] ADD CodEmpresas int; ")

        _table = " ALTER TABLE [frota].[TAB_Viagens] "
        _table += "    With CHECK ADD  CONSTRAINT [FK_TAB_Empresas_Cod] "
        _table += "    FOREIGN KEY([CodEmpresas]) "
        _table += "    REFERENCES [dbo].[TAB_Empresas]([Cod]); "
        _table += " ALTER TABLE [frota].[TAB_Viagens] CHECK CONSTRAINT [FK_TAB_Empresas_Cod];"
        _QueryArray.Add(_table)

        _table = "CREATE NONCLUSTERED INDEX FK_TAB_Empresas ON frota.TAB_Viagens "
        _table += "  ( "
        _table += " 	CodEmpresas ASC "
        _table += "  ) ON [PRIMARY] "
        _QueryArray.Add(_table)

        ' The IF EXISTS guard lets the entry succeed even when the constraint is absent. The old
        ' city constraint on CodCidades is removed before that column is renamed to
        ' CodCidadesOrigem, and a new constraint under an Origem name is added after the rename.
        _table = " IF EXISTS(SELECT * FROM sys.foreign_keys WHERE NAME ='FK_TAB_ViagensEntregas_TAB_Cidades_Cod') "
        _table += "    BEGIN "
        _table += "        ALTER TABLE [frota].[TAB_ViagensEntregas] DROP CONSTRAINT FK_TAB_ViagensEntregas_TAB_Cidades_Cod; "
        _table += "    END "
        _QueryArray.Add(_table)

        ' Same guard for an index named FK_TAB_Cidades on the delivery table. The lookup filters
        ' on object_id as well as name because index names repeat across tables.
        _table = " IF EXISTS(SELECT * FROM sys.indexes WHERE name = 'FK_TAB_Cidades' AND object_id = OBJECT_ID('[frota].[TAB_ViagensEntregas]')) "
        _table += " BEGIN "
        _table += "    DROP INDEX frota.TAB_ViagensEntregas.FK_TAB_Cidades "
        _table += " End "
        _QueryArray.Add(_table)

        ' sp_rename with 'COLUMN' renames in place and keeps the data. Every later statement must
        ' use CodCidadesOrigem, and running this entry twice fails because the old name is gone.
        _QueryArray.Add("EXEC sp_rename '[frota].[TAB_ViagensEntregas].[CodCidades]', 'CodCidadesOrigem', 'COLUMN';")

        ' No separate CHECK CONSTRAINT entry follows this constraint; WITH CHECK already leaves it
        ' enabled and validated. It is itself dropped in the guarded block near the end and
        ' replaced.
        _table = " ALTER TABLE [frota].[TAB_ViagensEntregas]  WITH CHECK ADD  CONSTRAINT [FK_TAB_ViagensEntregas_Origem_TAB_Cidades_Cod] FOREIGN KEY([CodCidadesOrigem]) "
        _table += " REFERENCES [dbo].[TAB_Cidades] ([Cod]) "
        _QueryArray.Add(_table)

        _table = "CREATE NONCLUSTERED INDEX FK_TAB_Cidades_Origem ON [frota].[TAB_ViagensEntregas]"
        _table += "( "
        _table += "    CodCidadesOrigem ASC "
        _table += ") ON [PRIMARY] "
        _QueryArray.Add(_table)

        ' Both renames keep the data of Valor and Frete under the names ValorMercadorias and
        ' ValorFrete. No constraint or index in this list refers to either column, so nothing else
        ' has to follow.
        _QueryArray.Add("EXEC sp_rename '[frota].[TAB_ViagensEntregas].[Valor]', 'ValorMercadorias', 'COLUMN';")
        _QueryArray.Add("EXEC sp_rename '[frota].[TAB_ViagensEntregas].[Frete]', 'ValorFrete', 'COLUMN';")

        ' The destination city column is added after the rename so the pair reads Origem/Destino;
        ' like every ADD here, it is nullable.
        _QueryArray.Add(" ALTER TABLE [frota].[TAB_ViagensEntregas] ADD CodCidadesDestino int ")

        _table = " ALTER TABLE [frota].[TAB_ViagensEntregas]  WITH CHECK ADD  CONSTRAINT [FK_TAB_ViagensEntregas_Destino_TAB_Cidades_Cod] FOREIGN KEY([CodCidadesDestino]) "
        _table += " REFERENCES [dbo].[TAB_Cidades] ([Cod]) "
        _QueryArray.Add(_table)

        _table = "CREATE NONCLUSTERED INDEX FK_TAB_Cidades_Destino ON [frota].[TAB_ViagensEntregas]"
        _table += "( "
        _table += "    CodCidadesDestino ASC "
        _table += ") ON [PRIMARY] "
        _QueryArray.Add(_table)

        ' Six nullable columns, added one per entry. Existing deliveries get NULL in each, and any
        ' calculation over them must cope with that.
        _QueryArray.Add(" ALTER TABLE [frota].[TAB_ViagensEntregas] ADD Tipo tinyint ")
        _QueryArray.Add(" ALTER TABLE [frota].[TAB_ViagensEntregas] ADD Distancia int ")
        _QueryArray.Add(" ALTER TABLE [frota].[TAB_ViagensEntregas] ADD Peso money ")
        _QueryArray.Add(" ALTER TABLE [frota].[TAB_ViagensEntregas] ADD ValorAdiantamento money ")
        _QueryArray.Add(" ALTER TABLE [frota].[TAB_ViagensEntregas] ADD PercentualComissao money ")
        _QueryArray.Add(" ALTER TABLE [frota].[TAB_ViagensEntregas] ADD FormaPagamento tinyint ")

        ' Removes Quantidade and its data permanently. SQL Server refuses to drop a column that an
        ' index or constraint still uses; none is placed on Quantidade in this list, so nothing
        ' has to be removed first.
        _QueryArray.Add(" ALTER TABLE [frota].[TAB_ViagensEntregas] DROP COLUMN Quantidade ")

        ' After this rename, the delivery table's Documento is still an int; the ALTER COLUMN to
        ' varchar(16) further down converts it.
        _QueryArray.Add(" EXEC sp_rename '[frota].[TAB_ViagensEntregas].[NumeroNota]', 'Documento', 'COLUMN';")

        ' IF NOT EXISTS turns these two index creations into no-ops when an index of that name is
        ' already on TAB_ViagensEntregas, so the entries do not fail on a database that has one.
        _table = " IF NOT EXISTS(SELECT * FROM sys.indexes WHERE name = 'FK_TAB_Clientes' AND object_id = OBJECT_ID('[frota].[TAB_ViagensEntregas]')) "
        _table += " BEGIN "
        _table += "  CREATE NONCLUSTERED INDEX FK_TAB_Clientes ON [frota].[TAB_ViagensEntregas]"
        _table += "  ( "
        _table += "    CodClientes ASC "
        _table += "  ) ON [PRIMARY] "
        _table += " End "
        _QueryArray.Add(_table)

        _table = " IF NOT EXISTS(SELECT * FROM sys.indexes WHERE name = 'FK_TAB_Viagens' AND object_id = OBJECT_ID('[frota].[TAB_ViagensEntregas]')) "
        _table += " BEGIN "
        _table += "  CREATE NONCLUSTERED INDEX FK_TAB_Viagens ON [frota].[TAB_ViagensEntregas]"
        _table += "  ( "
        _table += "    CodViagens ASC "
        _table += "  ) ON [PRIMARY] "
        _table += " End "
        _QueryArray.Add(_table)

        ' Adds Status and, in a separate entry, sets it to 0 on every existing trip. The split
        ' matters because SQL Server compiles a batch before running it, so an UPDATE naming a
        ' column added in the same batch fails. No default is declared, so trips inserted
        ' afterwards get NULL unless they supply Status.
        _QueryArray.Add(" ALTER TABLE [frota].[TAB_Viagens] ADD Status int ")
        _QueryArray.Add(" UPDATE frota.TAB_Viagens Set Status = 0")

        ' Fueling rows gain an account reference to TAB_Contas, added in three steps: the column,
        ' then the two-statement constraint entry, then its index.
        _QueryArray.Add(" ALTER TABLE [frota].[TAB_VeiculosAbastecimentos] ADD CodContas int ")
        _table = " ALTER TABLE [frota].[TAB_VeiculosAbastecimentos] "
        _table += "    With CHECK ADD  CONSTRAINT [FK_TAB_VeiculosAbastecimentos_TAB_Contas_Cod] "
        _table += "    FOREIGN KEY([CodContas]) "
        _table += "    REFERENCES [frota].[TAB_Contas]([Cod]); "
        _table += " ALTER TABLE [frota].[TAB_VeiculosAbastecimentos] CHECK CONSTRAINT [FK_TAB_VeiculosAbastecimentos_TAB_Contas_Cod];"
        _QueryArray.Add(_table)

        _table = "CREATE NONCLUSTERED INDEX FK_TAB_Contas ON frota.TAB_VeiculosAbastecimentos "
        _table += "  ( "
        _table += " 	CodContas ASC "
        _table += "  ) ON [PRIMARY] "
        _QueryArray.Add(_table)

        ' Starts as varchar(20). A later ALTER COLUMN narrows it to 16 characters, which fails if
        ' any stored value is longer than 16 by then.
        _QueryArray.Add(" ALTER TABLE [frota].[TAB_VeiculosAbastecimentos] ADD Documento varchar(20) ")

        ' Must run before the ADD of Tipo below: the rename frees the name Tipo, and reversing the
        ' two would fail with a duplicate column name. Existing tinyint values move to TipoConta,
        ' and the new Tipo starts as NULL everywhere.
        _QueryArray.Add("EXEC sp_rename 'frota.TAB_Contas.Tipo', 'TipoConta', 'COLUMN'")

        _QueryArray.Add("ALTER TABLE frota.TAB_Contas ADD CodFinanceiroTipoDocumentos int")
        _QueryArray.Add("ALTER TABLE frota.TAB_Contas ADD GerarFinanceiro bit")
        _QueryArray.Add("ALTER TABLE frota.TAB_Contas ADD Tipo tinyint")
        _QueryArray.Add("ALTER TABLE frota.TAB_Contas ADD CodCentrosCusto int")

        ' The reference names TAB_FinanceiroTipoDocumentos without a schema, so SQL Server
        ' resolves it against the default schema of the user running the statement, and the table
        ' must exist there.
        _table = " ALTER TABLE [frota].[TAB_Contas] "
        _table += "    With CHECK ADD  CONSTRAINT [FK_TAB_Contas_TAB_FinanceiroTipoDocumentos_Cod] "
        _table += "    FOREIGN KEY([CodFinanceiroTipoDocumentos]) "
        _table += "    REFERENCES [TAB_FinanceiroTipoDocumentos]([Cod]); "
        _table += " ALTER TABLE [frota].[TAB_Contas] CHECK CONSTRAINT [FK_TAB_Contas_TAB_FinanceiroTipoDocumentos_Cod];"
        _QueryArray.Add(_table)

        _table = "CREATE NONCLUSTERED INDEX FK_TAB_FinanceiroTipoDocumentos ON frota.TAB_Contas "
        _table += "  ( "
        _table += " 	CodFinanceiroTipoDocumentos ASC "
        _table += "  ) ON [PRIMARY] "
        _QueryArray.Add(_table)

        ' TAB_CentrosCusto is named without a schema too and is resolved the same way.
        _table = " ALTER TABLE [frota].[TAB_Contas] "
        _table += "    With CHECK ADD  CONSTRAINT [FK_TAB_Contas_TAB_CentrosCusto_Cod] "
        _table += "    FOREIGN KEY([CodCentrosCusto]) "
        _table += "    REFERENCES [TAB_CentrosCusto]([Cod]); "
        _table += " ALTER TABLE [frota].[TAB_Contas] CHECK CONSTRAINT [FK_TAB_Contas_TAB_CentrosCusto_Cod];"
        _QueryArray.Add(_table)

        _table = "CREATE NONCLUSTERED INDEX FK_TAB_CentrosCusto ON frota.TAB_Contas "
        _table += "  ( "
        _table += " 	CodCentrosCusto ASC "
        _table += "  ) ON [PRIMARY] "
        _QueryArray.Add(_table)

        ' FormaPagamento goes onto two more tables here; TAB_ViagensEntregas received its own
        ' earlier.
        _QueryArray.Add("ALTER TABLE frota.TAB_VeiculosLancamentos ADD FormaPagamento tinyint")
        _QueryArray.Add("ALTER TABLE frota.TAB_VeiculosAbastecimentos ADD FormaPagamento tinyint")

        ' Renames ValorAdiantamento, added a few entries earlier, to ValorRecebido; the stored
        ' money values carry over.
        _QueryArray.Add("EXEC sp_rename 'frota.TAB_ViagensEntregas.ValorAdiantamento', 'ValorRecebido', 'COLUMN'")
        _QueryArray.Add("ALTER TABLE frota.TAB_ViagensEntregas ADD DataVencimento datetime")

        ' Creates the fuel lookup table before the vehicle and fueling columns are bound to it;
        ' its inline primary key gets default options.
        _table = "CREATE TABLE [frota].[TAB_VeiculosCombustivel]("
        _table += "    [Cod] [int] IDENTITY(1,1) NOT NULL, "
        _table += "    [Descricao] [varchar](50), "
        _table += "  CONSTRAINT PK_TAB_VeiculosCombustivel PRIMARY KEY CLUSTERED (Cod))"
        _QueryArray.Add(_table)

        ' Seed rows inserted into a freshly created IDENTITY(1,1) table receive Cod 1, 2 and 3 in
        ' this order. The inserts give only Descricao, which works because the identity column Cod
        ' is filled automatically.
        _QueryArray.Add("INSERT INTO frota.TAB_VeiculosCombustivel VALUES ('Gasolina')")
        _QueryArray.Add("INSERT INTO frota.TAB_VeiculosCombustivel VALUES ('Álcool')")
        _QueryArray.Add("INSERT INTO frota.TAB_VeiculosCombustivel VALUES ('Diesel')")

        ' Renames the old Combustivel int, then indexes it and binds it to the lookup. Because the
        ' foreign key is added WITH CHECK, every existing non-NULL value must be 1, 2 or 3 at that
        ' point. A vehicle storing 4 makes the ALTER fail and leaves the column unconstrained.
        _QueryArray.Add("EXEC sp_rename 'frota.TAB_Veiculos.Combustivel', 'CodVeiculosCombustivel', 'COLUMN'")

        _table = "CREATE NONCLUSTERED INDEX FK_TAB_VeiculosCombustivel ON frota.TAB_Veiculos "
        _table += "  ( "
        _table += " 	CodVeiculosCombustivel ASC "
        _table += "  ) ON [PRIMARY] "
        _QueryArray.Add(_table)

        _table = " ALTER TABLE [frota].[TAB_Veiculos] "
        _table += "    With CHECK ADD  CONSTRAINT [FK_TAB_Veiculos_TAB_VeiculosCombustivel_Cod] "
        _table += "    FOREIGN KEY([CodVeiculosCombustivel]) "
        _table += "    REFERENCES [frota].[TAB_VeiculosCombustivel]([Cod]); "
        _table += " ALTER TABLE [frota].[TAB_Veiculos] CHECK CONSTRAINT [FK_TAB_Veiculos_TAB_VeiculosCombustivel_Cod];"
        _QueryArray.Add(_table)

        ' The fueling table gets the same rename, index and foreign key, under the same rule for
        ' its existing values.
        _QueryArray.Add("EXEC sp_rename 'frota.TAB_VeiculosAbastecimentos.Combustivel', 'CodVeiculosCombustivel', 'COLUMN'")

        _table = "CREATE NONCLUSTERED INDEX FK_TAB_VeiculosCombustivel ON frota.TAB_VeiculosAbastecimentos "
        _table += "  ( "
        _table += " 	CodVeiculosCombustivel ASC "
        _table += "  ) ON [PRIMARY] "
        _QueryArray.Add(_table)

        _table = " ALTER TABLE [frota].[TAB_VeiculosAbastecimentos] "
        _table += "    With CHECK ADD  CONSTRAINT [FK_TAB_VeiculosAbstecimentos_TAB_VeiculosCombustivel_Cod] "
        _table += "    FOREIGN KEY([CodVeiculosCombustivel]) "
        _table += "    REFERENCES [frota].[TAB_VeiculosCombustivel]([Cod]); "
        _table += " ALTER TABLE [frota].[TAB_VeiculosAbastecimentos] CHECK CONSTRAINT [FK_TAB_VeiculosAbstecimentos_TAB_VeiculosCombustivel_Cod];"
        _QueryArray.Add(_table)

        ' Posting rows gain a bank reference. TAB_Bancos is named without a schema, so it resolves
        ' through the executing user's default schema.
        _QueryArray.Add("ALTER TABLE frota.TAB_VeiculosLancamentos ADD CodBancos int")

        _table = " ALTER TABLE [frota].[TAB_VeiculosLancamentos] "
        _table += "    With CHECK ADD  CONSTRAINT [FK_TAB_VeiculosLancamentos_TAB_Bancos_Cod] "
        _table += "    FOREIGN KEY([CodBancos]) "
        _table += "    REFERENCES [TAB_Bancos]([Cod]); "
        _table += " ALTER TABLE [frota].[TAB_VeiculosLancamentos] CHECK CONSTRAINT [FK_TAB_VeiculosLancamentos_TAB_Bancos_Cod];"
        _QueryArray.Add(_table)

        _table = "CREATE NONCLUSTERED INDEX FK_TAB_Bancos ON frota.TAB_VeiculosLancamentos "
        _table += "  ( "
        _table += " 	CodBancos ASC "
        _table += "  ) ON [PRIMARY] "
        _QueryArray.Add(_table)


        _QueryArray.Add("ALTER TABLE frota.TAB_VeiculosAbastecimentos ADD CodBancos int")

        _table = " ALTER TABLE [frota].[TAB_VeiculosAbastecimentos] "
        _table += "    With CHECK ADD  CONSTRAINT [FK_TAB_VeiculosAbastecimentos_TAB_Bancos_Cod] "
        _table += "    FOREIGN KEY([CodBancos]) "
        _table += "    REFERENCES [TAB_Bancos]([Cod]); "
        _table += " ALTER TABLE [frota].[TAB_VeiculosAbastecimentos] CHECK CONSTRAINT [FK_TAB_VeiculosAbastecimentos_TAB_Bancos_Cod];"
        _QueryArray.Add(_table)

        _table = "CREATE NONCLUSTERED INDEX FK_TAB_Bancos ON frota.TAB_VeiculosAbastecimentos "
        _table += "  ( "
        _table += " 	CodBancos ASC "
        _table += "  ) ON [PRIMARY] "
        _QueryArray.Add(_table)

        ' DateTime is written in mixed case, but T-SQL type names are case-insensitive, so this is
        ' the same datetime type used elsewhere.
        _QueryArray.Add("ALTER TABLE frota.TAB_VeiculosLancamentos ADD DataVencimento DateTime")
        _QueryArray.Add("ALTER TABLE frota.TAB_VeiculosAbastecimentos ADD DataVencimento DateTime")
        _QueryArray.Add("ALTER TABLE frota.TAB_ViagensEntregas ADD CodContas int")

        _table = " ALTER TABLE [frota].[TAB_ViagensEntregas] "
        _table += "    With CHECK ADD CONSTRAINT [FK_TAB_ViagensEntregas_TAB_Contas_Cod] "
        _table += "    FOREIGN KEY([CodContas]) "
        _table += "    REFERENCES [frota].[TAB_Contas]([Cod]); "
        _table += " ALTER TABLE [frota].[TAB_ViagensEntregas] CHECK CONSTRAINT [FK_TAB_ViagensEntregas_TAB_Contas_Cod];"
        _QueryArray.Add(_table)

        _table = "CREATE NONCLUSTERED INDEX FK_TAB_Contas ON frota.TAB_ViagensEntregas "
        _table += "  ( "
        _table += " 	CodContas ASC "
        _table += "  ) ON [PRIMARY] "
        _QueryArray.Add(_table)

        ' Converts or narrows Documento on three tables. On TAB_ViagensEntregas it turns the
        ' former int into text; on the other two it cuts varchar(20) to varchar(16). If a stored
        ' value has 17 to 20 characters, SQL Server aborts the statement instead of truncating.
        _QueryArray.Add("ALTER TABLE [frota].TAB_ViagensEntregas ALTER COLUMN Documento varchar(16)")
        _QueryArray.Add("ALTER TABLE [frota].TAB_VeiculosAbastecimentos ALTER COLUMN Documento varchar(16)")
        _QueryArray.Add("ALTER TABLE [frota].TAB_VeiculosLancamentos ALTER COLUMN Documento varchar(16)")

        _QueryArray.Add("ALTER TABLE [frota].TAB_ViagensEntregas ADD ValorDesconto money")
        _QueryArray.Add("ALTER TABLE [frota].TAB_ViagensEntregas ADD BaseCalculoComissao money")

        ' Adds a second plan-of-accounts reference to TAB_Contas. Its index and its foreign key to
        ' TAB_ContabilidadePlanoContas follow a few entries later, after the index and constraint
        ' for the delivery bank column.
        _QueryArray.Add("ALTER TABLE [frota].TAB_Contas ADD GerarFinanceiroValorRecebidoTerceiros bit; ")
        _QueryArray.Add("ALTER TABLE [frota].TAB_Contas ADD CodPlanoContasValorRecebidoTerceiros int; ")
        _QueryArray.Add("ALTER TABLE [frota].TAB_ViagensEntregas ADD DataValorRecebido smalldatetime; ")
        _QueryArray.Add("ALTER TABLE [frota].TAB_ViagensEntregas ADD CodBancosValorRecebido int; ")

        ' Index on CodBancosValorRecebido named FK_TAB_Bancos, the same name used on two other
        ' tables. This is allowed because index names are scoped to their table.
        _table = "CREATE NONCLUSTERED INDEX FK_TAB_Bancos ON [frota].TAB_ViagensEntregas "
        _table += "  ( "
        _table += " 	CodBancosValorRecebido ASC "
        _table += "  ) ON [PRIMARY] "
        _QueryArray.Add(_table)

        _table = "CREATE NONCLUSTERED INDEX FK_TAB_PlanoContas ON [frota].TAB_Contas "
        _table += "  ( "
        _table += " 	CodPlanoContasValorRecebidoTerceiros ASC "
        _table += "  ) ON [PRIMARY] "
        _QueryArray.Add(_table)

        _table = " ALTER TABLE [frota].[TAB_ViagensEntregas] "
        _table += "    With CHECK ADD CONSTRAINT [FK_TAB_ViagensEntregas_TAB_Bancos_Cod] "
        _table += "    FOREIGN KEY([CodBancosValorRecebido]) "
        _table += "    REFERENCES [TAB_Bancos]([Cod]); "
        _table += " ALTER TABLE [frota].[TAB_ViagensEntregas] CHECK CONSTRAINT [FK_TAB_ViagensEntregas_TAB_Bancos_Cod];"
        _QueryArray.Add(_table)


        ' TAB_Contas now has two foreign keys to the plan-of-accounts table, one on CodPlanoContas
        ' and one on CodPlanoContasValorRecebidoTerceiros, with distinct constraint names.
        _table = " ALTER TABLE [frota].[TAB_Contas] "
        _table += "    With CHECK ADD CONSTRAINT [FK_TAB_Contas_TAB_ContabilidadePlanoContas_Cod] "
        _table += "    FOREIGN KEY([CodPlanoContasValorRecebidoTerceiros]) "
        _table += "    REFERENCES [TAB_ContabilidadePlanoContas]([Cod]); "
        _table += " ALTER TABLE [frota].[TAB_Contas] CHECK CONSTRAINT [FK_TAB_Contas_TAB_ContabilidadePlanoContas_Cod];"
        _QueryArray.Add(_table)


        ' The cost-centre columns on vehicles get no foreign keys in this list, so any integer is
        ' accepted there.
        _QueryArray.Add("ALTER TABLE [frota].[TAB_VeiculosAbastecimentos] ADD OutrosValores money ")
        _QueryArray.Add("ALTER TABLE [frota].[TAB_Veiculos] ADD CodCentrosCusto int")
        _QueryArray.Add("ALTER TABLE [frota].[TAB_Veiculos] ADD CodSubCentrosCusto int")
        _QueryArray.Add("ALTER TABLE [frota].[TAB_Contas] ADD UtilizarCentroCustoVeiculo bit")
        ' TAB_Contas gains a product reference, indexed first and then bound to dbo.TAB_Produtos.
        ' Here the ADD CONSTRAINT and the CHECK CONSTRAINT sit in two separate entries.
        _QueryArray.Add("ALTER TABLE [frota].[TAB_Contas] ADD CodProdutos int")
        _table = " CREATE NONCLUSTERED INDEX IDX_CodProdutos ON [frota].[TAB_Contas] "
        _table += " ( "
        _table += " 	CodProdutos ASC "
        _table += " ) "
        _QueryArray.Add(_table)


        _table = " ALTER TABLE [frota].[TAB_Contas] "
        _table += "  	WITH CHECK ADD CONSTRAINT [FK_TAB_Contas_TAB_Produtos_CodProdutos] "
        _table += "  	FOREIGN KEY([CodProdutos]) "
        _table += "  	REFERENCES [dbo].[TAB_Produtos] ([Cod]); "
        _QueryArray.Add(_table)

        _table = " ALTER TABLE [frota].[TAB_Contas] CHECK CONSTRAINT [FK_TAB_Contas_TAB_Produtos_CodProdutos] "
        _QueryArray.Add(_table)

        ' Three steps create a NOT NULL column on a table that may already hold rows: add it
        ' nullable, fill every row, then tighten it. Without the UPDATE, the ALTER COLUMN fails on
        ' the first NULL. No default is declared, so inserts after this must supply
        ' DataUltimaAlteracao.
        _QueryArray.Add(" ALTER TABLE [frota].[TAB_Viagens] ADD DataUltimaAlteracao DateTime ")
        _QueryArray.Add(" UPDATE [frota].[TAB_Viagens] set DataUltimaAlteracao = CONVERT(DATETIME, GETDATE(), 103) ")
        _QueryArray.Add(" ALTER TABLE [frota].[TAB_Viagens] Alter Column DataUltimaAlteracao DateTime NOT NULL; ")

        ' Nullable, so existing trips hold NULL here until something writes a value.
        _QueryArray.Add(" ALTER TABLE [frota].[TAB_Viagens] ADD DataUltimaIntegracaoSofit Datetime; ")

        _QueryArray.Add(" ALTER TABLE [frota].[TAB_Veiculos] ADD IntegraViagemSofit bit ")
        ' Hora is varchar(5), and the fill value '12:00' uses all five characters. Only rows
        ' present when the UPDATE runs get it; later rows are NULL unless they supply a value.
        _QueryArray.Add(" ALTER TABLE [frota].[TAB_VeiculosAbastecimentos] ADD Hora varchar(5) ")
        _QueryArray.Add(" UPDATE [frota].[TAB_VeiculosAbastecimentos] set Hora = '12:00' ")

        ' This group first drops, where present, the six city foreign keys added earlier on
        ' routes, route points and deliveries. It then recreates the relationships on the same
        ' columns under FK_frota_ names. Each block checks sys.foreign_keys by name, so the
        ' entries succeed whichever of the old constraints still exist.
        _table = " IF EXISTS(SELECT 1 FROM sys.foreign_keys WHERE NAME ='FK_TAB_Rotas_Pontos_TAB_Cidades_Cod') "
        _table += " BEGIN "
        _table += "    ALTER TABLE frota.TAB_Rotas_Pontos DROP CONSTRAINT FK_TAB_Rotas_Pontos_TAB_Cidades_Cod; "
        _table += " END; "
        _QueryArray.Add(_table)

        _table = " IF EXISTS(SELECT 1 FROM sys.foreign_keys WHERE NAME ='FK_TAB_ViagensEntregas_Origem_TAB_Cidades_Cod') "
        _table += " BEGIN "
        _table += "    ALTER TABLE frota.TAB_ViagensEntregas DROP CONSTRAINT FK_TAB_ViagensEntregas_Origem_TAB_Cidades_Cod; "
        _table += " END; "
        _QueryArray.Add(_table)

        _table = " IF EXISTS(SELECT 1 FROM sys.foreign_keys WHERE NAME ='FK_TAB_ViagensEntregas_Destino_TAB_Cidades_Cod') "
        _table += " BEGIN "
        _table += "    ALTER TABLE frota.TAB_ViagensEntregas DROP CONSTRAINT FK_TAB_ViagensEntregas_Destino_TAB_Cidades_Cod; "
        _table += " END; "
        _QueryArray.Add(_table)

        _table = " IF EXISTS(SELECT 1 FROM sys.foreign_keys WHERE NAME ='FK_TAB_Rotas_TAB_Cidades_Cod_Destino') "
        _table += " BEGIN "
        _table += " 	ALTER TABLE frota.TAB_Rotas DROP CONSTRAINT FK_TAB_Rotas_TAB_Cidades_Cod_Destino; "
        _table += " END; "
        _QueryArray.Add(_table)

        _table = " IF EXISTS(SELECT 1 FROM sys.foreign_keys WHERE NAME ='FK_TAB_Rotas_TAB_Cidades_Cod_Oritem') "
        _table += " BEGIN "
        _table += " 	ALTER TABLE frota.TAB_Rotas DROP CONSTRAINT FK_TAB_Rotas_TAB_Cidades_Cod_Oritem; "
        _table += " END; "
        _QueryArray.Add(_table)

        ' This constraint was already dropped by a guarded entry before the CodCidades rename, so
        ' here the check normally finds nothing and the block does nothing.
        _table = " IF EXISTS(SELECT 1 FROM sys.foreign_keys WHERE NAME ='FK_TAB_ViagensEntregas_TAB_Cidades_Cod') "
        _table += " BEGIN "
        _table += "    ALTER TABLE frota.TAB_ViagensEntregas DROP CONSTRAINT FK_TAB_ViagensEntregas_TAB_Cidades_Cod; "
        _table += " END; "
        _QueryArray.Add(_table)

        ' IF NOT EXISTS turns each re-creation into a no-op when the constraint is already there,
        ' so the entry does not fail on a second run. Inside, the ADD and the CHECK CONSTRAINT
        ' share one BEGIN ... END block.
        _table = " IF NOT EXISTS (SELECT 1 FROM sys.foreign_keys WHERE NAME ='FK_frota_TAB_Rotas_Pontos_TAB_Cidades_CodCidades') "
        _table += " BEGIN "
        _table += " 	ALTER TABLE [frota].[TAB_Rotas_Pontos] "
        _table += "    	WITH CHECK ADD CONSTRAINT [FK_frota_TAB_Rotas_Pontos_TAB_Cidades_CodCidades] "
        _table += "    	FOREIGN KEY([CodCidades]) "
        _table += "    	REFERENCES [dbo].[TAB_Cidades] ([Cod]); "
        _table += " 	ALTER TABLE [frota].[TAB_Rotas_Pontos] CHECK CONSTRAINT [FK_frota_TAB_Rotas_Pontos_TAB_Cidades_CodCidades]; "
        _table += " END; "
        _QueryArray.Add(_table)

        _table = " IF NOT EXISTS (SELECT 1 FROM sys.foreign_keys WHERE NAME ='FK_frota_TAB_Rotas_TAB_Cidades_CodCidades_Origem') "
        _table += " BEGIN "
        _table += " 	ALTER TABLE [frota].[TAB_Rotas] "
        _table += "    	WITH CHECK ADD CONSTRAINT [FK_frota_TAB_Rotas_TAB_Cidades_CodCidades_Origem] "
        _table += "    	FOREIGN KEY([CodCidadesOrigem]) "
        _table += "    	REFERENCES [dbo].[TAB_Cidades] ([Cod]); "
        _table += " 	ALTER TABLE [frota].[TAB_Rotas] CHECK CONSTRAINT [FK_frota_TAB_Rotas_TAB_Cidades_CodCidades_Origem]; "
        _table += " END; "
        _QueryArray.Add(_table)

        _table = " IF NOT EXISTS (SELECT 1 FROM sys.foreign_keys WHERE NAME ='FK_frota_TAB_Rotas_TAB_Cidades_CodCidades_Destino') "
        _table += " BEGIN "
        _table += " 	ALTER TABLE [frota].[TAB_Rotas] "
        _table += "    	WITH CHECK ADD CONSTRAINT [FK_frota_TAB_Rotas_TAB_Cidades_CodCidades_Destino] "
        _table += "    	FOREIGN KEY([CodCidadesDestino]) "
        _table += "    	REFERENCES [dbo].[TAB_Cidades] ([Cod]); "
        _table += " 	ALTER TABLE [frota].[TAB_Rotas] CHECK CONSTRAINT [FK_frota_TAB_Rotas_TAB_Cidades_CodCidades_Destino]; "
        _table += " END; "
        _QueryArray.Add(_table)

        ' The delivery constraints bind CodCidadesOrigem and CodCidadesDestino, the names left by
        ' the earlier rename and ADD. WITH CHECK again requires every stored code to exist in
        ' dbo.TAB_Cidades.
        _table = " IF NOT EXISTS (SELECT 1 FROM sys.foreign_keys WHERE NAME ='FK_frota_TAB_ViagensEntregas_TAB_Cidades_CodCidades_Origem') "
        _table += " BEGIN "
        _table += " 	ALTER TABLE [frota].[TAB_ViagensEntregas] "
        _table += "    	WITH CHECK ADD CONSTRAINT [FK_frota_TAB_ViagensEntregas_TAB_Cidades_CodCidades_Origem] "
        _table += "    	FOREIGN KEY([CodCidadesOrigem]) "
        _table += "    	REFERENCES [dbo].[TAB_Cidades] ([Cod]); "
        _table += " 	ALTER TABLE [frota].[TAB_ViagensEntregas] CHECK CONSTRAINT [FK_frota_TAB_ViagensEntregas_TAB_Cidades_CodCidades_Origem]; "
        _table += " END; "
        _QueryArray.Add(_table)


        _table = " IF NOT EXISTS (SELECT 1 FROM sys.foreign_keys WHERE NAME ='FK_frota_TAB_ViagensEntregas_TAB_Cidades_CodCidades_Destino') "
        _table += " BEGIN "
        _table += " 	ALTER TABLE [frota].[TAB_ViagensEntregas] "
        _table += "    	WITH CHECK ADD CONSTRAINT [FK_frota_TAB_ViagensEntregas_TAB_Cidades_CodCidades_Destino] "
        _table += "    	FOREIGN KEY([CodCidadesDestino]) "
        _table += "    	REFERENCES [dbo].[TAB_Cidades] ([Cod]); "
        _table += " 	ALTER TABLE [frota].[TAB_ViagensEntregas] CHECK CONSTRAINT [FK_frota_TAB_ViagensEntregas_TAB_Cidades_CodCidades_Destino]; "
        _table += " END; "
        _QueryArray.Add(_table)


        ' Returned untyped; CarregaQuerySQL converts each item with CStr.
        Return _QueryArray

    End Function

    ''' <summary>
    ''' Public entry point: turns the statement list into QuerySQL entities numbered from 1 in list
    ''' order. The CREATE SCHEMA entry gets Cod 1 and the item at index 9 gets Cod 10, so inserting
    ''' a statement anywhere but the end shifts the Cod of every later one.
    ''' </summary>
    Public Function CarregaQuerySQL() As List(Of Entidades.QuerySQL)
        Dim _Query As ArrayList = RetornaQuerySQL()

        Dim _List As List(Of Entidades.QuerySQL) = New List(Of Entidades.QuerySQL)

        ' Walks indexes 0 to Count - 1; with an empty list the loop body never runs and an empty
        ' List is returned.
        For i As Integer = 0 To _Query.Count - 1

            ' i + 1 converts the zero-based index into the one-based Cod.
            _List.Add(AdicionaQuerySQL(i + 1, CStr(_Query(i))))

        Next

        Return _List

    End Function

    ''' <summary>
    ''' Builds one entity from a number and a statement text, copying both into Cod and Query
    ''' without checks.
    ''' </summary>
    Private Function AdicionaQuerySQL(_Cod As Integer, _Query As String) As Entidades.QuerySQL
        Dim _Entidade As New Entidades.QuerySQL
        _Entidade.Cod = _Cod
        _Entidade.Query = _Query

        Return _Entidade

    End Function

#End Region




End Class
End Namespace
