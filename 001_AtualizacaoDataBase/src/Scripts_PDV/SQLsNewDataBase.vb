' Builds the schema for a new PDV database as one SQL Server script and returns it to the caller
' as a single query object. CarregaSQLNewDataBase is the public entry point. It calls
' CarregaSQLNewDataBaseTable, which appends fifteen CREATE TABLE statements and then thirteen
' nonclustered indexes on their Cod lookup columns, and wraps the resulting text in one QuerySQL.
' Nothing is executed here: the caller gets the text and decides which connection runs it. No
' statement checks whether its object already exists, so the script only succeeds on a database
' that has none of these tables yet.
Imports System.Text
Imports AtualizacaoDataBase.Entidades

Namespace Scripts_PDV
''' <summary>
''' Holds no fields, so each call builds the script text anew, and two calls return independent
''' lists.
''' </summary>
Friend Class SQLsNewDataBase

    ''' <summary>
    ''' Returns a list with exactly one element, whatever the script contains, so a caller that
    ''' loops over the list sends every statement in one batch rather than one per table. If the
    ''' script is ever split into several QuerySQL entries, the table statements must come before
    ''' the index statements, because each index names a table created earlier.
    ''' </summary>
    Public Function CarregaSQLNewDataBase() As List(Of QuerySQL)
        Dim QuerysSQL As New List(Of QuerySQL)
        Dim SQLsDadosTerminal As New List(Of QuerySQL)

        Dim NewQueryData As New QuerySQL

        ' ToString produces one string with a line break after every appended fragment. SQL Server
        ' accepts the statements one after another without semicolons or batch separators, so this
        ' text can run as it is.
        NewQueryData.Query = CarregaSQLNewDataBaseTable.ToString
        QuerysSQL.Add(NewQueryData)

        Return QuerysSQL
    End Function

    ''' <summary>
    ''' Appends the statements in a fixed order: all tables first, each followed by a blank line,
    ''' then the indexes. The order matters because a CREATE INDEX that names a table which does not
    ''' exist yet raises an error. If the database already holds a table such as TAB_Bancos, the
    ''' script raises an error at that CREATE TABLE.
    ''' </summary>
    Private Function CarregaSQLNewDataBaseTable() As StringBuilder

        Dim Sql As New StringBuilder

        ' Every table except TAB_ProdutosEstoque is keyed on a single Cod int column with no
        ' IDENTITY property. Any insert therefore has to supply Cod itself: leaving it out breaks
        ' NOT NULL, and reusing a value is rejected with an error because IGNORE_DUP_KEY is OFF.
        Sql.AppendLine(" CREATE TABLE [dbo].[TAB_ConfiguradorGeral]( ")
        Sql.AppendLine("   [Cod] [int] NOT NULL, ")
        Sql.AppendLine("   [CodigoAtualizacaoDB] [int] NULL, ")
        Sql.AppendLine("  CONSTRAINT [PK_TAB_ConfiguradorGeral] PRIMARY KEY CLUSTERED ")
        Sql.AppendLine(" ( ")
        Sql.AppendLine("             [Cod] Asc ")
        ' These WITH options are the SQL Server defaults written out. With row and page locks
        ' allowed, the engine may lock single rows or pages instead of escalating straight to the
        ' whole table.
        Sql.AppendLine(" )WITH (PAD_INDEX = OFF, STATISTICS_NORECOMPUTE = OFF, IGNORE_DUP_KEY = OFF, ALLOW_ROW_LOCKS = ON, ALLOW_PAGE_LOCKS = ON) ON [PRIMARY] ")
        Sql.AppendLine(" ) ON [PRIMARY] ")

        ' The blank line only separates statements in the generated text; the parser would find
        ' the next CREATE without it.
        Sql.AppendLine("  ")

        ' TAB_ConfiguradorGeral is created empty, like every other table here, so any row it needs
        ' has to be inserted after this script runs.
        Sql.AppendLine(" CREATE TABLE [dbo].[TAB_Bancos]( ")
        Sql.AppendLine(" 	[Cod] [int] NOT NULL, ")
        Sql.AppendLine(" 	[Descricao] [varchar](100) NULL, ")
        Sql.AppendLine("  CONSTRAINT [PK_TAB_Bancos] PRIMARY KEY CLUSTERED  ")
        Sql.AppendLine(" ( ")
        Sql.AppendLine(" 	[Cod] ASC ")
        Sql.AppendLine(" )WITH (PAD_INDEX = OFF, STATISTICS_NORECOMPUTE = OFF, IGNORE_DUP_KEY = OFF, ALLOW_ROW_LOCKS = ON, ALLOW_PAGE_LOCKS = ON) ON [PRIMARY] ")
        Sql.AppendLine(" ) ON [PRIMARY] ")

        Sql.AppendLine("  ")

        Sql.AppendLine(" CREATE TABLE [dbo].[TAB_BandeirasCartao]( ")
        Sql.AppendLine(" 	[Cod] [int] NOT NULL, ")
        Sql.AppendLine(" 	[Descricao] [varchar](30) NULL, ")
        Sql.AppendLine("  CONSTRAINT [PK_TAB_BandeirasCartao] PRIMARY KEY CLUSTERED  ")
        Sql.AppendLine(" ( ")
        Sql.AppendLine(" 	[Cod] ASC ")
        Sql.AppendLine(" )WITH (PAD_INDEX = OFF, STATISTICS_NORECOMPUTE = OFF, IGNORE_DUP_KEY = OFF, ALLOW_ROW_LOCKS = ON, ALLOW_PAGE_LOCKS = ON) ON [PRIMARY] ")
        Sql.AppendLine(" ) ON [PRIMARY] ")

        Sql.AppendLine("  ")

        Sql.AppendLine(" CREATE TABLE [dbo].[TAB_Cidades]( ")
        Sql.AppendLine(" 	[Cod] [int] NOT NULL, ")
        Sql.AppendLine(" 	[Descricao] [varchar](100) NULL, ")
        Sql.AppendLine(" 	[Estado] [varchar](2) NULL, ")
        ' CEP at varchar(9) holds a formatted postal code such as 00000-000, which is nine
        ' characters including the hyphen. Estado accepts at most two characters.
        Sql.AppendLine(" 	[CEP] [varchar](9) NULL, ")
        Sql.AppendLine("  CONSTRAINT [PK_TAB_Cidades] PRIMARY KEY CLUSTERED  ")
        Sql.AppendLine(" ( ")
        Sql.AppendLine(" 	[Cod] ASC ")
        Sql.AppendLine(" )WITH (PAD_INDEX = OFF, STATISTICS_NORECOMPUTE = OFF, IGNORE_DUP_KEY = OFF, ALLOW_ROW_LOCKS = ON, ALLOW_PAGE_LOCKS = ON) ON [PRIMARY] ")
        Sql.AppendLine(" ) ON [PRIMARY] ")

        Sql.AppendLine("  ")

        ' TAB_Clientes points to other tables only through plain int columns (CodCidades,
        ' CodCidadesPagamento, CodNaturezaOperacao, CodProdutosPrecosTipos, CodClientesSituacao),
        ' all nullable. A client row can therefore exist without a city or operation type.
        Sql.AppendLine(" CREATE TABLE [dbo].[TAB_Clientes]( ")
        Sql.AppendLine(" 	[Cod] [int] NOT NULL, ")
        Sql.AppendLine(" 	[Descricao] [varchar](100) NULL, ")
        Sql.AppendLine(" 	[CodCidades] [int] NULL, ")
        Sql.AppendLine(" 	[CodClientesSituacao] [int] NULL, ")
        Sql.AppendLine(" 	[CodCidadesPagamento] [int] NULL, ")
        Sql.AppendLine(" 	[Endereco] [varchar](100) NULL, ")
        Sql.AppendLine(" 	[Bairro] [varchar](100) NULL, ")
        Sql.AppendLine(" 	[PontoReferencia] [varchar](30) NULL, ")
        Sql.AppendLine(" 	[CEP] [varchar](9) NULL, ")
        Sql.AppendLine(" 	[Telefone] [varchar](20) NULL, ")
        Sql.AppendLine(" 	[EnderecoPagamento] [varchar](100) NULL, ")
        Sql.AppendLine(" 	[CEPPagamento] [varchar](9) NULL, ")
        Sql.AppendLine(" 	[BairroPagamento] [varchar](100) NULL, ")
        ' CPF at varchar(11) and CNPJ at varchar(14) fit only the bare digits. A punctuated form
        ' such as 000.000.000-00 is fourteen characters and does not fit in the CPF column.
        Sql.AppendLine(" 	[CPF] [varchar](11) NULL, ")
        Sql.AppendLine(" 	[RG] [varchar](12) NULL, ")
        Sql.AppendLine(" 	[InscricaoEstadual] [varchar](18) NULL, ")
        Sql.AppendLine(" 	[CNPJ] [varchar](14) NULL, ")
        Sql.AppendLine(" 	[Observacao] [text] NULL, ")
        ' Money columns keep four decimal places, so a credit limit of 1500.25 is stored as
        ' 1500.2500, and digits beyond the fourth decimal are not kept.
        Sql.AppendLine(" 	[LimiteCredito] [money] NULL, ")
        Sql.AppendLine(" 	[DataNascimento] [datetime] NULL, ")
        Sql.AppendLine(" 	[TipoPessoa] [bit] NULL, ")
        Sql.AppendLine(" 	[CodProdutosPrecosTipos] [int] NULL, ")
        Sql.AppendLine(" 	[CodNaturezaOperacao] [int] NULL, ")
        Sql.AppendLine("  CONSTRAINT [PK_TAB_Clientes] PRIMARY KEY CLUSTERED  ")
        Sql.AppendLine(" ( ")
        Sql.AppendLine(" 	[Cod] ASC ")
        Sql.AppendLine(" )WITH (PAD_INDEX = OFF, STATISTICS_NORECOMPUTE = OFF, IGNORE_DUP_KEY = OFF, ALLOW_ROW_LOCKS = ON, ALLOW_PAGE_LOCKS = ON) ON [PRIMARY] ")
        ' TEXTIMAGE_ON appears only on TAB_Clientes and TAB_Produtos, the two tables with a text
        ' column (Observacao and Texto). SQL Server rejects TEXTIMAGE_ON on a table without such a
        ' column, so the clause has to be added or removed together with text columns.
        Sql.AppendLine(" ) ON [PRIMARY] TEXTIMAGE_ON [PRIMARY] ")

        Sql.AppendLine("  ")

        Sql.AppendLine(" CREATE TABLE [dbo].[TAB_Funcionarios]( ")
        Sql.AppendLine(" 	[Cod] [int] NOT NULL, ")
        Sql.AppendLine(" 	[CodSetores] [int] NULL, ")
        Sql.AppendLine(" 	[Descricao] [varchar](100) NULL, ")
        Sql.AppendLine(" 	[Ativo] [bit] NULL, ")
        Sql.AppendLine(" 	[Senha] [varchar](20) NULL, ")
        Sql.AppendLine(" 	[CodEmpresas] [int] NULL, ")
        Sql.AppendLine("  CONSTRAINT [PK_TAB_Funcionarios] PRIMARY KEY CLUSTERED  ")
        Sql.AppendLine(" ( ")
        Sql.AppendLine(" 	[Cod] ASC ")
        Sql.AppendLine(" )WITH (PAD_INDEX = OFF, STATISTICS_NORECOMPUTE = OFF, IGNORE_DUP_KEY = OFF, ALLOW_ROW_LOCKS = ON, ALLOW_PAGE_LOCKS = ON) ON [PRIMARY] ")
        Sql.AppendLine(" ) ON [PRIMARY] ")

        Sql.AppendLine("  ")

        Sql.AppendLine(" CREATE TABLE [dbo].[TAB_NaturezaOperacao]( ")
        Sql.AppendLine(" 	[Cod] [int] NOT NULL, ")
        Sql.AppendLine(" 	[Tipo] [bit] NULL, ")
        Sql.AppendLine(" 	[Descricao] [varchar](100) NULL, ")
        Sql.AppendLine(" 	[FormaPagamento] [varchar](15) NULL, ")
        Sql.AppendLine(" 	[ContasReceber] [tinyint] NULL, ")
        Sql.AppendLine(" 	[FormaPagamentoDinheiro] [tinyint] NULL, ")
        Sql.AppendLine(" 	[FormaPagamentoCheque] [tinyint] NULL, ")
        Sql.AppendLine(" 	[FormaPagamentoCartao] [tinyint] NULL, ")
        Sql.AppendLine(" 	[FormaPagamentoBoleto] [tinyint] NULL, ")
        Sql.AppendLine(" 	[FormaPagamentoAprazo] [tinyint] NULL, ")
        Sql.AppendLine("  CONSTRAINT [PK_TAB_NaturezaOperacao] PRIMARY KEY CLUSTERED  ")
        Sql.AppendLine(" ( ")
        Sql.AppendLine(" 	[Cod] ASC ")
        Sql.AppendLine(" )WITH (PAD_INDEX = OFF, STATISTICS_NORECOMPUTE = OFF, IGNORE_DUP_KEY = OFF, ALLOW_ROW_LOCKS = ON, ALLOW_PAGE_LOCKS = ON) ON [PRIMARY] ")
        Sql.AppendLine(" ) ON [PRIMARY] ")

        Sql.AppendLine("  ")

        ' TAB_PreVenda is the header that TAB_PreVendaItens and TAB_PreVendaTitulos refer to
        ' through their CodPreVenda columns. The schema links them only by matching column values
        ' and the indexes created further down.
        Sql.AppendLine(" CREATE TABLE [dbo].[TAB_PreVenda]( ")
        Sql.AppendLine(" 	[Cod] [int] NOT NULL, ")
        Sql.AppendLine(" 	[CodNaturezaOperacao] [int] NULL, ")
        Sql.AppendLine(" 	[CodClientes] [int] NULL, ")
        Sql.AppendLine(" 	[TotalVenda] [money] NULL, ")
        Sql.AppendLine(" 	[Emitido] [tinyint] NULL, ")
        Sql.AppendLine(" 	[CodFuncionarios] [int] NULL, ")
        Sql.AppendLine(" 	[CodFuncionariosAuxiliar] [int] NULL, ")
        Sql.AppendLine(" 	[NumeroControle] [int] NULL, ")
        Sql.AppendLine(" 	[TeleEntrega] [varchar](10) NULL, ")
        Sql.AppendLine(" 	[Atualizado] [int] NULL, ")
        Sql.AppendLine(" 	[Serie] [varchar](50) NULL, ")
        Sql.AppendLine(" 	[NumeroCupom] [varchar](50) NULL, ")
        Sql.AppendLine(" 	[Data] [datetime] NULL, ")
        Sql.AppendLine(" 	[CodEmpresas] [int] NULL, ")
        Sql.AppendLine(" 	[Observacoes] [varchar](100) NULL, ")
        Sql.AppendLine(" 	[status] [int] NULL, ")
        Sql.AppendLine(" 	[Entregue] [varchar](1) NULL, ")
        Sql.AppendLine(" 	[CodTerminal] [int] NULL, ")
        Sql.AppendLine(" 	[DataHoraVenda] [datetime] NULL, ")
        Sql.AppendLine(" 	[IDVenda] [varchar](50) NULL, ")
        Sql.AppendLine(" 	[DataHoraFaturamento] [datetime] NULL, ")
        Sql.AppendLine(" 	[DataHoraEntrega] [datetime] NULL, ")
        Sql.AppendLine(" 	[DescontoValor] [money] NULL, ")
        ' The percentage columns also use money, so a value entered as 12.5 is stored as 12.5000.
        ' The schema itself does not decide whether a percentage is kept as 12.5 or 0.125.
        Sql.AppendLine(" 	[DescontoPercentual] [money] NULL, ")
        Sql.AppendLine(" 	[AcrescimoValor] [money] NULL, ")
        Sql.AppendLine(" 	[AcrescimoPercentual] [money] NULL, ")
        Sql.AppendLine("  CONSTRAINT [PK_TAB_PreVenda] PRIMARY KEY CLUSTERED  ")
        Sql.AppendLine(" ( ")
        Sql.AppendLine(" 	[Cod] ASC ")
        Sql.AppendLine(" )WITH (PAD_INDEX = OFF, STATISTICS_NORECOMPUTE = OFF, IGNORE_DUP_KEY = OFF, ALLOW_ROW_LOCKS = ON, ALLOW_PAGE_LOCKS = ON) ON [PRIMARY] ")
        Sql.AppendLine(" ) ON [PRIMARY] ")

        Sql.AppendLine("  ")

        Sql.AppendLine(" CREATE TABLE [dbo].[TAB_PreVendaItens]( ")
        Sql.AppendLine(" 	[Cod] [int] NOT NULL, ")
        Sql.AppendLine(" 	[CodProdutos] [int] NULL, ")
        ' Quantidade is money rather than int, so an item line can hold a fractional amount such
        ' as 1.2500. Total is its own column and is not computed from Quantidade, Preco,
        ' DescontoValor and AcrescimoValor by the database.
        Sql.AppendLine(" 	[Quantidade] [money] NULL, ")
        Sql.AppendLine(" 	[Preco] [money] NULL, ")
        Sql.AppendLine(" 	[CodPreVenda] [int] NULL, ")
        Sql.AppendLine(" 	[DescontoValor] [money] NULL, ")
        Sql.AppendLine(" 	[AcrescimoValor] [money] NULL, ")
        Sql.AppendLine(" 	[Total] [money] NULL, ")
        Sql.AppendLine(" 	[DescricaoProduto] [varchar](100) NULL, ")
        Sql.AppendLine("  CONSTRAINT [PK_TAB_PreVendaItens] PRIMARY KEY CLUSTERED  ")
        Sql.AppendLine(" ( ")
        Sql.AppendLine(" 	[Cod] ASC ")
        Sql.AppendLine(" )WITH (PAD_INDEX = OFF, STATISTICS_NORECOMPUTE = OFF, IGNORE_DUP_KEY = OFF, ALLOW_ROW_LOCKS = ON, ALLOW_PAGE_LOCKS = ON) ON [PRIMARY] ")
        Sql.AppendLine(" ) ON [PRIMARY] ")

        Sql.AppendLine("  ")

        Sql.AppendLine(" CREATE TABLE [dbo].[TAB_PreVendaTitulos]( ")
        Sql.AppendLine(" 	[Cod] [int] NOT NULL, ")
        Sql.AppendLine(" 	[Data] [datetime] NULL, ")
        Sql.AppendLine(" 	[Valor] [money] NULL, ")
        Sql.AppendLine(" 	[CodPreVenda] [int] NULL, ")
        Sql.AppendLine(" 	[CodBandeirasCartao] [int] NULL, ")
        ' CodFormasPagamento is tinyint, unlike the other Cod columns, so it only accepts values
        ' from 0 to 255.
        Sql.AppendLine(" 	[CodFormasPagamento] [tinyint] NULL, ")
        Sql.AppendLine(" 	[CodBancos] [int] NULL, ")
        Sql.AppendLine("  CONSTRAINT [PK_TAB_PreVendaTitulos] PRIMARY KEY CLUSTERED  ")
        Sql.AppendLine(" ( ")
        Sql.AppendLine(" 	[Cod] ASC ")
        Sql.AppendLine(" )WITH (PAD_INDEX = OFF, STATISTICS_NORECOMPUTE = OFF, IGNORE_DUP_KEY = OFF, ALLOW_ROW_LOCKS = ON, ALLOW_PAGE_LOCKS = ON) ON [PRIMARY] ")
        Sql.AppendLine(" ) ON [PRIMARY] ")

        Sql.AppendLine("  ")

        Sql.AppendLine(" CREATE TABLE [dbo].[TAB_Produtos]( ")
        Sql.AppendLine(" 	[Cod] [int] NOT NULL, ")
        Sql.AppendLine(" 	[Descricao] [varchar](100) NULL, ")
        Sql.AppendLine(" 	[CodCategorias] [int] NULL, ")
        Sql.AppendLine(" 	[CodProdutosGrupos] [int] NULL, ")
        Sql.AppendLine(" 	[UnidadeVenda] [varchar](2) NULL, ")
        Sql.AppendLine(" 	[Texto] [text] NULL, ")
        Sql.AppendLine(" 	[Ativo] [bit] NULL, ")
        Sql.AppendLine(" 	[Marca] [varchar](50) NULL, ")
        Sql.AppendLine(" 	[Referencia] [varchar](50) NULL, ")
        ' PermiteVendaFracionada and ExportaBalanca are tinyint rather than bit, so the column
        ' accepts any value up to 255, not just 0 and 1.
        Sql.AppendLine(" 	[PermiteVendaFracionada] [tinyint] NULL, ")
        Sql.AppendLine(" 	[ExportaBalanca] [tinyint] NULL, ")
        Sql.AppendLine(" 	[AliquotaTotalTributos] [money] NULL, ")
        Sql.AppendLine("  CONSTRAINT [PK_TAB_Produtos] PRIMARY KEY CLUSTERED  ")
        Sql.AppendLine(" ( ")
        Sql.AppendLine(" 	[Cod] ASC ")
        Sql.AppendLine(" )WITH (PAD_INDEX = OFF, STATISTICS_NORECOMPUTE = OFF, IGNORE_DUP_KEY = OFF, ALLOW_ROW_LOCKS = ON, ALLOW_PAGE_LOCKS = ON) ON [PRIMARY] ")
        Sql.AppendLine(" ) ON [PRIMARY] TEXTIMAGE_ON [PRIMARY] ")

        Sql.AppendLine("  ")

        Sql.AppendLine(" CREATE TABLE [dbo].[TAB_ProdutosCodigoBarra]( ")
        Sql.AppendLine(" 	[Cod] [int] NOT NULL, ")
        Sql.AppendLine(" 	[CodProdutos] [int] NULL, ")
        ' CodigoBarra is numeric(18,0), an integer of up to eighteen digits. Storing a code as a
        ' number drops leading zeros: a code read as 0012345 is kept as 12345, and comparisons
        ' with scanned text have to account for that.
        Sql.AppendLine(" 	[CodigoBarra] [numeric](18, 0) NULL, ")
        Sql.AppendLine("  CONSTRAINT [PK_TAB_ProdutosCodigoBarra] PRIMARY KEY CLUSTERED  ")
        Sql.AppendLine(" ( ")
        Sql.AppendLine(" 	[Cod] ASC ")
        Sql.AppendLine(" )WITH (PAD_INDEX = OFF, STATISTICS_NORECOMPUTE = OFF, IGNORE_DUP_KEY = OFF, ALLOW_ROW_LOCKS = ON, ALLOW_PAGE_LOCKS = ON) ON [PRIMARY] ")
        Sql.AppendLine(" ) ON [PRIMARY] ")

        Sql.AppendLine("  ")

        ' TAB_ProdutosEstoque is the only table with a composite key. It holds one row per pair of
        ' CodEmpresas and CodProdutos, so a product can have separate stock figures per company
        ' but only one row for each company. Both key columns are NOT NULL.
        Sql.AppendLine(" CREATE TABLE [dbo].[TAB_ProdutosEstoque]( ")
        Sql.AppendLine(" 	[CodEmpresas] [int] NOT NULL, ")
        Sql.AppendLine(" 	[CodProdutos] [int] NOT NULL, ")
        Sql.AppendLine(" 	[EstoqueAtual] [money] NULL, ")
        Sql.AppendLine(" 	[Custo] [money] NULL, ")
        Sql.AppendLine(" 	[CustoMedio] [money] NULL, ")
        Sql.AppendLine("  CONSTRAINT [PK_TAB_ProdutosEstoque_1] PRIMARY KEY CLUSTERED  ")
        Sql.AppendLine(" ( ")
        Sql.AppendLine(" 	[CodEmpresas] ASC, ")
        Sql.AppendLine(" 	[CodProdutos] ASC ")
        Sql.AppendLine(" )WITH (PAD_INDEX = OFF, STATISTICS_NORECOMPUTE = OFF, IGNORE_DUP_KEY = OFF, ALLOW_ROW_LOCKS = ON, ALLOW_PAGE_LOCKS = ON) ON [PRIMARY] ")
        Sql.AppendLine(" ) ON [PRIMARY] ")

        Sql.AppendLine("  ")

        ' Price rows are keyed by their own Cod, not by product, price type and company. The
        ' schema therefore allows two rows with the same CodProdutos, CodProdutosPrecosTipos and
        ' CodEmpresas.
        Sql.AppendLine(" CREATE TABLE [dbo].[TAB_ProdutosPrecos]( ")
        Sql.AppendLine(" 	[Cod] [int] NOT NULL, ")
        Sql.AppendLine(" 	[CodProdutosPrecosTipos] [int] NULL, ")
        Sql.AppendLine(" 	[CodProdutos] [int] NULL, ")
        Sql.AppendLine(" 	[CodEmpresas] [int] NULL, ")
        Sql.AppendLine(" 	[Preco] [money] NULL, ")
        Sql.AppendLine("  CONSTRAINT [PK_TAB_ProdutosPrecos] PRIMARY KEY CLUSTERED  ")
        Sql.AppendLine(" ( ")
        Sql.AppendLine(" 	[Cod] ASC ")
        Sql.AppendLine(" )WITH (PAD_INDEX = OFF, STATISTICS_NORECOMPUTE = OFF, IGNORE_DUP_KEY = OFF, ALLOW_ROW_LOCKS = ON, ALLOW_PAGE_LOCKS = ON) ON [PRIMARY] ")
        Sql.AppendLine(" ) ON [PRIMARY] ")

        Sql.AppendLine("  ")

        Sql.AppendLine(" CREATE TABLE [dbo].[TAB_Usuarios]( ")
        Sql.AppendLine(" 	[Cod] [int] NOT NULL, ")
        Sql.AppendLine(" 	[Login] [varchar](100) NULL, ")
        Sql.AppendLine(" 	[SenhaLiberacao] [varchar](200) NULL, ")
        Sql.AppendLine("  CONSTRAINT [PK_TAB_Usuarios] PRIMARY KEY CLUSTERED  ")
        Sql.AppendLine(" ( ")
        Sql.AppendLine(" 	[Cod] ASC ")
        Sql.AppendLine(" )WITH (PAD_INDEX = OFF, STATISTICS_NORECOMPUTE = OFF, IGNORE_DUP_KEY = OFF, ALLOW_ROW_LOCKS = ON, ALLOW_PAGE_LOCKS = ON) ON [PRIMARY] ")
        Sql.AppendLine(" ) ON [PRIMARY] ")

        Sql.AppendLine("  ")

        ' From here on only indexes are created. Despite the FK_ prefix, each one is a plain
        ' nonclustered index, not a FOREIGN KEY constraint. It speeds up lookups and joins on that
        ' column, but the database still accepts values with no matching row in the referenced
        ' table.
        Sql.AppendLine(" CREATE NONCLUSTERED INDEX [FK_TAB_Cidades] ON [dbo].[TAB_Clientes] ")
        Sql.AppendLine(" ( ")
        Sql.AppendLine(" 	[CodCidades] ASC ")
        ' DROP_EXISTING = OFF means that an index with this name already on the same table makes
        ' the statement fail instead of replacing it.
        Sql.AppendLine(" )WITH (PAD_INDEX = OFF, STATISTICS_NORECOMPUTE = OFF, SORT_IN_TEMPDB = OFF, DROP_EXISTING = OFF, ONLINE = OFF, ALLOW_ROW_LOCKS = ON, ALLOW_PAGE_LOCKS = ON) ON [PRIMARY] ")

        Sql.AppendLine("  ")

        Sql.AppendLine(" CREATE NONCLUSTERED INDEX [FK_TAB_Cidades_Pagamento] ON [dbo].[TAB_Clientes] ")
        Sql.AppendLine(" ( ")
        Sql.AppendLine(" 	[CodCidadesPagamento] ASC ")
        Sql.AppendLine(" )WITH (PAD_INDEX = OFF, STATISTICS_NORECOMPUTE = OFF, SORT_IN_TEMPDB = OFF, DROP_EXISTING = OFF, ONLINE = OFF, ALLOW_ROW_LOCKS = ON, ALLOW_PAGE_LOCKS = ON) ON [PRIMARY] ")

        Sql.AppendLine("  ")

        ' SQL Server only requires index names to be unique within one table, which is why
        ' FK_TAB_NaturezaOperacao appears here and again on TAB_PreVenda. Reusing a name on the
        ' same table would make the script fail.
        Sql.AppendLine(" CREATE NONCLUSTERED INDEX [FK_TAB_NaturezaOperacao] ON [dbo].[TAB_Clientes] ")
        Sql.AppendLine(" ( ")
        Sql.AppendLine(" 	[CodNaturezaOperacao] ASC ")
        Sql.AppendLine(" )WITH (PAD_INDEX = OFF, STATISTICS_NORECOMPUTE = OFF, SORT_IN_TEMPDB = OFF, DROP_EXISTING = OFF, ONLINE = OFF, ALLOW_ROW_LOCKS = ON, ALLOW_PAGE_LOCKS = ON) ON [PRIMARY] ")

        Sql.AppendLine("  ")

        Sql.AppendLine(" CREATE NONCLUSTERED INDEX [FK_TAB_Clientes] ON [dbo].[TAB_PreVenda] ")
        Sql.AppendLine(" ( ")
        Sql.AppendLine(" 	[CodClientes] ASC ")
        Sql.AppendLine(" )WITH (PAD_INDEX = OFF, STATISTICS_NORECOMPUTE = OFF, SORT_IN_TEMPDB = OFF, DROP_EXISTING = OFF, ONLINE = OFF, ALLOW_ROW_LOCKS = ON, ALLOW_PAGE_LOCKS = ON) ON [PRIMARY] ")

        Sql.AppendLine("  ")

        Sql.AppendLine(" CREATE NONCLUSTERED INDEX [FK_TAB_Funcionarios] ON [dbo].[TAB_PreVenda] ")
        Sql.AppendLine(" ( ")
        Sql.AppendLine(" 	[CodFuncionarios] ASC ")
        Sql.AppendLine(" )WITH (PAD_INDEX = OFF, STATISTICS_NORECOMPUTE = OFF, SORT_IN_TEMPDB = OFF, DROP_EXISTING = OFF, ONLINE = OFF, ALLOW_ROW_LOCKS = ON, ALLOW_PAGE_LOCKS = ON) ON [PRIMARY] ")

        Sql.AppendLine("  ")

        Sql.AppendLine(" CREATE NONCLUSTERED INDEX [FK_TAB_NaturezaOperacao] ON [dbo].[TAB_PreVenda] ")
        Sql.AppendLine(" ( ")
        Sql.AppendLine(" 	[CodNaturezaOperacao] ASC ")
        Sql.AppendLine(" )WITH (PAD_INDEX = OFF, STATISTICS_NORECOMPUTE = OFF, SORT_IN_TEMPDB = OFF, DROP_EXISTING = OFF, ONLINE = OFF, ALLOW_ROW_LOCKS = ON, ALLOW_PAGE_LOCKS = ON) ON [PRIMARY] ")

        Sql.AppendLine("  ")

        ' FK_TAB_PreVenda is reused on TAB_PreVendaTitulos in the same way, and FK_TAB_Produtos is
        ' reused on TAB_ProdutosCodigoBarra and TAB_ProdutosPrecos.
        Sql.AppendLine(" CREATE NONCLUSTERED INDEX [FK_TAB_PreVenda] ON [dbo].[TAB_PreVendaItens] ")
        Sql.AppendLine(" ( ")
        Sql.AppendLine(" 	[CodPreVenda] ASC ")
        Sql.AppendLine(" )WITH (PAD_INDEX = OFF, STATISTICS_NORECOMPUTE = OFF, SORT_IN_TEMPDB = OFF, DROP_EXISTING = OFF, ONLINE = OFF, ALLOW_ROW_LOCKS = ON, ALLOW_PAGE_LOCKS = ON) ON [PRIMARY] ")

        Sql.AppendLine("  ")

        Sql.AppendLine(" CREATE NONCLUSTERED INDEX [FK_TAB_Produtos] ON [dbo].[TAB_PreVendaItens] ")
        Sql.AppendLine(" ( ")
        Sql.AppendLine(" 	[CodProdutos] ASC ")
        Sql.AppendLine(" )WITH (PAD_INDEX = OFF, STATISTICS_NORECOMPUTE = OFF, SORT_IN_TEMPDB = OFF, DROP_EXISTING = OFF, ONLINE = OFF, ALLOW_ROW_LOCKS = ON, ALLOW_PAGE_LOCKS = ON) ON [PRIMARY] ")

        Sql.AppendLine("  ")

        Sql.AppendLine(" CREATE NONCLUSTERED INDEX [FK_TAB_Bancos] ON [dbo].[TAB_PreVendaTitulos] ")
        Sql.AppendLine(" ( ")
        Sql.AppendLine(" 	[CodBancos] ASC ")
        Sql.AppendLine(" )WITH (PAD_INDEX = OFF, STATISTICS_NORECOMPUTE = OFF, SORT_IN_TEMPDB = OFF, DROP_EXISTING = OFF, ONLINE = OFF, ALLOW_ROW_LOCKS = ON, ALLOW_PAGE_LOCKS = ON) ON [PRIMARY] ")

        Sql.AppendLine("  ")

        Sql.AppendLine(" CREATE NONCLUSTERED INDEX [FK_TAB_BandeitasCartao] ON [dbo].[TAB_PreVendaTitulos] ")
        Sql.AppendLine(" ( ")
        Sql.AppendLine(" 	[CodBandeirasCartao] ASC ")
        Sql.AppendLine(" )WITH (PAD_INDEX = OFF, STATISTICS_NORECOMPUTE = OFF, SORT_IN_TEMPDB = OFF, DROP_EXISTING = OFF, ONLINE = OFF, ALLOW_ROW_LOCKS = ON, ALLOW_PAGE_LOCKS = ON) ON [PRIMARY] ")

        Sql.AppendLine("  ")

        Sql.AppendLine(" CREATE NONCLUSTERED INDEX [FK_TAB_PreVenda] ON [dbo].[TAB_PreVendaTitulos] ")
        Sql.AppendLine(" ( ")
        Sql.AppendLine(" 	[CodPreVenda] ASC ")
        Sql.AppendLine(" )WITH (PAD_INDEX = OFF, STATISTICS_NORECOMPUTE = OFF, SORT_IN_TEMPDB = OFF, DROP_EXISTING = OFF, ONLINE = OFF, ALLOW_ROW_LOCKS = ON, ALLOW_PAGE_LOCKS = ON) ON [PRIMARY] ")

        Sql.AppendLine("  ")

        ' This index finds the barcodes belonging to a given product. No index is created on
        ' CodigoBarra itself, so a search by barcode value has to scan TAB_ProdutosCodigoBarra.
        Sql.AppendLine(" CREATE NONCLUSTERED INDEX [FK_TAB_Produtos] ON [dbo].[TAB_ProdutosCodigoBarra] ")
        Sql.AppendLine(" ( ")
        Sql.AppendLine(" 	[CodProdutos] ASC ")
        Sql.AppendLine(" )WITH (PAD_INDEX = OFF, STATISTICS_NORECOMPUTE = OFF, SORT_IN_TEMPDB = OFF, DROP_EXISTING = OFF, ONLINE = OFF, ALLOW_ROW_LOCKS = ON, ALLOW_PAGE_LOCKS = ON) ON [PRIMARY] ")

        Sql.AppendLine("  ")

        Sql.AppendLine(" CREATE NONCLUSTERED INDEX [FK_TAB_Produtos] ON [dbo].[TAB_ProdutosPrecos] ")
        Sql.AppendLine(" ( ")
        Sql.AppendLine(" 	[CodProdutos] ASC ")
        Sql.AppendLine(" )WITH (PAD_INDEX = OFF, STATISTICS_NORECOMPUTE = OFF, SORT_IN_TEMPDB = OFF, DROP_EXISTING = OFF, ONLINE = OFF, ALLOW_ROW_LOCKS = ON, ALLOW_PAGE_LOCKS = ON) ON [PRIMARY] ")

        ' Returns the builder holding the whole script; CarregaSQLNewDataBase converts it to text
        ' once. The last index statement has no blank line after it.
        Return Sql

    End Function

End Class
End Namespace
