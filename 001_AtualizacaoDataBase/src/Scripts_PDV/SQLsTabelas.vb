' Builds the ordered list of SQL Server statements that bring a PDV database's schema up to date,
' and hands them out as numbered QuerySQL entities. RetornaQuerySQL appends each statement, or
' each small batch that must travel together, as one string to an ArrayList. CarregaQuerySQL walks
' that list and, through AdicionaQuerySQL, pairs each string with its 1-based position as Cod.
' Order is part of the contract: tables are created before columns and indexes are added to them,
' and columns are added before they are filled, renamed or dropped. Because Cod is the position,
' inserting or removing an entry renumbers every entry after it, while appending at the end leaves
' earlier numbers as they were.
Namespace Scripts_PDV
    Friend Class SQLsTabelas

#Region "Métodos"

        ''' <summary>
        ''' Returns every statement as a String inside an ArrayList, in the order it is meant to
        ''' run, and touches no database itself. Each Add call becomes exactly one QuerySQL later.
        ''' Statements placed in one string, such as the IF EXISTS batches or the INSERT followed by
        ''' DROP COLUMN, are therefore handed out together as a single entry. Most ALTER TABLE ADD
        ''' and CREATE entries carry no existence check of their own, and SQL Server raises an error
        ''' for them when the column, table or index already exists.
        ''' </summary>
        Private Function RetornaQuerySQL() As ArrayList

            ' ListaQuery is the only accumulator. Its entries keep the order of the Add calls, and
            ' CarregaQuerySQL turns that order into the Cod numbering.
            Dim ListaQuery As New ArrayList
            ' QuaryNew is reused for every multi-line statement. Each block assigns a fresh
            ' string, sometimes extends it with & or +=, and must reach its Add before the next
            ' block overwrites it; a block left without its Add would simply vanish from the list.
            Dim QuaryNew As String = String.Empty

            ' The FK_TAB_Bancos index, built far below, is on this CodBancos column. That index
            ' can only be created once the column exists, so this entry has to stay ahead of it.
            ListaQuery.Add("ALTER TABLE TAB_NaturezaOperacao ADD CodBancos int")

            ' Tabela is the clustered primary key and is NOT NULL varchar(50), so the table holds
            ' at most one row per table name. A second insert with the same Tabela fails with a
            ' key violation. CodTerminal and Data may be left NULL.
            QuaryNew = " CREATE TABLE [dbo].[TAB_TabelasEmUso](" & _
                               " 	[CodTerminal] [int] NULL," & _
                               " 	[Tabela] [varchar](50) NOT NULL," & _
                               " 	[Data] [datetime] NULL," & _
                               " CONSTRAINT [PK_TAB_TabelasEmUso] PRIMARY KEY CLUSTERED" & _
                               " (" & _
                               " 	[Tabela] ASC" & _
                               " )WITH (PAD_INDEX = OFF, STATISTICS_NORECOMPUTE = OFF, IGNORE_DUP_KEY = OFF, ALLOW_ROW_LOCKS = ON, ALLOW_PAGE_LOCKS = ON) ON [PRIMARY]" & _
                               ") ON [PRIMARY]"


            ListaQuery.Add(QuaryNew)

            ' Serie starts here as varchar(2). A later entry widens it to varchar(3), together
            ' with the Serie columns of TAB_PreVenda and TAB_ConfiguradorNumeracoes, so a finished
            ' database ends with width 3 on all three.
            ListaQuery.Add("ALTER TABLE TAB_NaturezaOperacao ADD Serie Varchar(2);")

            ' TAB_Empresas is created here, before every ALTER TABLE TAB_Empresas entry below. Its
            ' Cod is NOT NULL without IDENTITY, so whatever inserts companies must supply the key
            ' itself; every table here follows that rule unless its Cod is declared IDENTITY(1,1).
            ' EnderecoNr starts as int and CEP as varchar(100), and later entries turn both into
            ' varchar(10).
            QuaryNew = " CREATE TABLE [dbo].[TAB_Empresas](" & _
                                " 	[Cod] [int] NOT NULL," & _
                                " 	[Descricao] [varchar](100) NULL," & _
                                " 	[CodCidades] [int] NULL," & _
                                " 	[RazaoSocial] [varchar](100) NULL," & _
                                " 	[Email] [varchar](100) NULL," & _
                                " 	[Telefone] [varchar](20) NULL," & _
                                " 	[EnderecoNr] [int] NULL," & _
                                " 	[Endereco] [varchar](100) NULL," & _
                                " 	[CEP] [varchar](100) NULL," & _
                                " 	[Bairro] [varchar](100) NULL," & _
                                " 	[CNPJ] [varchar](18) NULL," & _
                                " 	[InscricaoEstadual] [varchar](18) NULL," & _
                                " 	[InscricaoMunicipal] [varchar](18) NULL," & _
                                " CONSTRAINT [PK_TAB_Empresas] PRIMARY KEY CLUSTERED" & _
                                " (" & _
                                " 	[Cod] ASC" & _
                                " )WITH (PAD_INDEX = OFF, STATISTICS_NORECOMPUTE = OFF, IGNORE_DUP_KEY = OFF, ALLOW_ROW_LOCKS = ON, ALLOW_PAGE_LOCKS = ON) ON [PRIMARY]" & _
                                ") ON [PRIMARY]"

            ListaQuery.Add(QuaryNew)

            ' Despite the FK_ prefix, this builds only a nonclustered index on CodCidades; no
            ' foreign key constraint is created, so SQL Server never checks that the code exists
            ' in TAB_Cidades. Index names only have to be unique within their own table, which is
            ' why names such as FK_TAB_Empresas recur on several tables below.
            QuaryNew = " CREATE NONCLUSTERED INDEX [FK_TAB_Cidades] ON [dbo].[TAB_Empresas]" & _
                            " (" & _
                            " 	[CodCidades] ASC" & _
                            " )WITH (PAD_INDEX = OFF, STATISTICS_NORECOMPUTE = OFF, SORT_IN_TEMPDB = OFF, DROP_EXISTING = OFF, ONLINE = OFF, ALLOW_ROW_LOCKS = ON, ALLOW_PAGE_LOCKS = ON) ON [PRIMARY]"

            ListaQuery.Add(QuaryNew)


            ' Serie starts as varchar(2) and Numero as int. Later entries widen Serie to
            ' varchar(3) and Numero to BIGINT, raising its ceiling from 2,147,483,647 to
            ' 9,223,372,036,854,775,807.
            QuaryNew = " CREATE TABLE [dbo].[TAB_ConfiguradorNumeracoes](" & _
                                    " 	[Cod] [int] NOT NULL," & _
                                    " 	[CodEmpresas] [int] NULL," & _
                                    " 	[Serie] [varchar](2) NULL," & _
                                    " 	[Numero] [int] NULL," & _
                                    " 	[Modelo] [varchar](3) NULL," & _
                                    " CONSTRAINT [PK_TAB_ConfiguradorNumeracoes] PRIMARY KEY CLUSTERED" & _
                                    " (" & _
                                    " 	[Cod] ASC" & _
                                    " )WITH (PAD_INDEX = OFF, STATISTICS_NORECOMPUTE = OFF, IGNORE_DUP_KEY = OFF, ALLOW_ROW_LOCKS = ON, ALLOW_PAGE_LOCKS = ON) ON [PRIMARY]" & _
                                    ") ON [PRIMARY]"

            ListaQuery.Add(QuaryNew)


            ' CodEmpresas on TAB_ConfiguradorNumeracoes gets only this index, with no foreign key,
            ' so a numbering row may name a company code that TAB_Empresas does not hold.
            QuaryNew = " CREATE NONCLUSTERED INDEX [FK_TAB_Empresas] ON [dbo].[TAB_ConfiguradorNumeracoes]" & _
                                    " (" & _
                                    " 	[CodEmpresas] ASC" & _
                                    " )WITH (PAD_INDEX = OFF, STATISTICS_NORECOMPUTE = OFF, SORT_IN_TEMPDB = OFF, DROP_EXISTING = OFF, ONLINE = OFF, ALLOW_ROW_LOCKS = ON, ALLOW_PAGE_LOCKS = ON) ON [PRIMARY]"
            ListaQuery.Add(QuaryNew)



            ' Every column added to TAB_PreVenda and TAB_PreVendaItens in this run is nullable and
            ' has no default. Rows already in those tables therefore hold NULL in each new column
            ' until a later entry or the application writes a value.
            ListaQuery.Add("ALTER TABLE TAB_PreVenda ADD ValorBaseICM money;")
            ListaQuery.Add("ALTER TABLE TAB_PreVenda ADD ValorICM money;")
            ListaQuery.Add("ALTER TABLE TAB_PreVenda ADD ValorICMIsento money;")
            ListaQuery.Add("ALTER TABLE TAB_PreVenda ADD ValorICMOutras money;")
            ListaQuery.Add("ALTER TABLE TAB_PreVenda ADD ValorISSQN money;")
            ListaQuery.Add("ALTER TABLE TAB_PreVenda ADD MotivoCancelamento varchar(200);")
            ListaQuery.Add("ALTER TABLE TAB_PreVenda ADD NFeID varchar(50);")
            ListaQuery.Add("ALTER TABLE TAB_PreVenda ADD NFeProtocoloEnvio varchar(50);")
            ListaQuery.Add("ALTER TABLE TAB_PreVenda ADD NFeProtocoloCancelamento varchar(50);")
            ListaQuery.Add("ALTER TABLE TAB_PreVenda ADD NFeLote varchar(50);")
            ListaQuery.Add("ALTER TABLE TAB_PreVenda ADD NFeContingencia tinyint;")
            ListaQuery.Add("ALTER TABLE TAB_PreVenda ADD NFeTipoAmbiente varchar(50);")
            ' Denegada is added here as varchar(1), dropped again further down and added back as
            ' bit near the end. The DROP succeeds only if this ADD ran first, and the bit ADD
            ' succeeds only after the DROP, so the three entries must keep this relative order.
            ListaQuery.Add("ALTER TABLE TAB_PreVenda ADD Denegada varchar(1);")
            ' sp_rename changes only the name and keeps the data. From here on, anything that
            ' names TAB_PreVenda.TotalVenda fails and must use ValorTotalProdutos. The third
            ' argument 'COLUMN' makes sp_rename read the first name as table.column.
            ListaQuery.Add("EXEC sp_rename 'TAB_PreVenda.TotalVenda', 'ValorTotalProdutos', 'COLUMN';")
            ListaQuery.Add("ALTER TABLE TAB_PreVenda ADD ValorContabil money;")
            ListaQuery.Add("ALTER TABLE TAB_PreVenda ADD Modelo Varchar(3);")
            ListaQuery.Add("ALTER TABLE TAB_PreVendaItens ADD ST Varchar(3);")
            ListaQuery.Add("ALTER TABLE TAB_PreVendaItens ADD CSOSN Varchar(3);")
            ' money keeps four decimal places, so a rate such as 17.5 is stored as 17.5000. The
            ' same type is used for most value and rate columns added in this group.
            ListaQuery.Add("ALTER TABLE TAB_PreVendaItens ADD PercentualAliquotaICM money;")
            ListaQuery.Add("ALTER TABLE TAB_PreVendaItens ADD ValorBase money;")
            ListaQuery.Add("ALTER TABLE TAB_PreVendaItens ADD ValorICM money;")
            ListaQuery.Add("ALTER TABLE TAB_PreVendaItens ADD ValorIsentoICM money;")
            ListaQuery.Add("ALTER TABLE TAB_PreVendaItens ADD ValorOutrasICM money;")
            ListaQuery.Add("ALTER TABLE TAB_PreVendaItens ADD ValorISSQN money;")
            ListaQuery.Add("ALTER TABLE TAB_PreVendaItens ADD AliqISSQN money;")
            ' CFOP is varchar(5), the same width as the CFOP columns added to TAB_NaturezaOperacao
            ' just below and to TAB_RegrasICMS later. CST and CSOSN are varchar(3) on each table
            ' that carries them.
            ListaQuery.Add("ALTER TABLE TAB_PreVendaItens ADD CFOP Varchar(5);")
            ListaQuery.Add("ALTER TABLE TAB_PreVendaItens ADD AliquotaTotalTributos money;")

            ListaQuery.Add("ALTER TABLE TAB_NaturezaOperacao ADD CFOPDentro Varchar(5);")
            ListaQuery.Add("ALTER TABLE TAB_NaturezaOperacao ADD CFOPDentroServicos Varchar(5);")
            ListaQuery.Add("ALTER TABLE TAB_NaturezaOperacao ADD CFOPDentroST Varchar(5);")
            ListaQuery.Add("ALTER TABLE TAB_NaturezaOperacao ADD CSTDentro Varchar(3);")
            ListaQuery.Add("ALTER TABLE TAB_NaturezaOperacao ADD CsosnDentro Varchar(3);")
            ' These ALTER TABLE TAB_Empresas entries depend on the CREATE TABLE TAB_Empresas entry
            ' above. Moving them ahead of it makes them fail because the table would not exist
            ' yet.
            ListaQuery.Add("ALTER TABLE TAB_Empresas ADD CRT tinyint;")
            ListaQuery.Add("ALTER TABLE TAB_Empresas ADD ISSQN money;")
            ListaQuery.Add("ALTER TABLE TAB_Empresas ADD ListServLC116 varchar(10);")

            ListaQuery.Add("ALTER TABLE TAB_Produtos ADD ListServLC116 varchar(10);")
            ListaQuery.Add("ALTER TABLE TAB_Produtos ADD CalcularISSQN bit;")
            ListaQuery.Add("ALTER TABLE TAB_Produtos ADD CST varchar(3);")
            ListaQuery.Add("ALTER TABLE TAB_Produtos ADD CSOSN varchar(3);")
            ListaQuery.Add("ALTER TABLE TAB_Produtos ADD BaseICM money;")
            ListaQuery.Add("ALTER TABLE TAB_Produtos ADD AliquotaICM money;")
            ListaQuery.Add("ALTER TABLE TAB_Produtos ADD NCM varchar(50);")
            ListaQuery.Add("ALTER TABLE TAB_Produtos ADD Familia varchar(2);")
            ListaQuery.Add("ALTER TABLE TAB_Produtos ADD Origem tinyint;")
            ' ValorTotalTributos joins AliquotaTotalTributos, added earlier on the same items
            ' table. The federal, state and municipal splits of both come in a later group.
            ListaQuery.Add("ALTER TABLE TAB_PreVendaItens ADD ValorTotalTributos money;")
            ListaQuery.Add("ALTER TABLE TAB_PreVenda ADD NFeDataRecebimento datetime")

            ListaQuery.Add("ALTER TABLE TAB_Empresas ADD FusoHorario varchar(10)")
            ListaQuery.Add("ALTER TABLE TAB_Cidades ADD CodCidadeIBGE int")
            ListaQuery.Add("ALTER TABLE TAB_Cidades ADD CodEstadoIBGE int")
            ListaQuery.Add("ALTER TABLE TAB_Cidades ADD CodPaisIBGE int")
            ListaQuery.Add("ALTER TABLE TAB_Empresas ADD TipoAmbienteNFE tinyint")
            ListaQuery.Add("ALTER TABLE TAB_Empresas ADD CNAE varchar(50)")
            ListaQuery.Add("ALTER TABLE TAB_PreVenda ADD ValorTotalServicos money;")
            ListaQuery.Add("ALTER TABLE TAB_PreVenda ADD NFeXMLDistribuicao varchar(max);")
            ListaQuery.Add("ALTER TABLE TAB_PreVenda ADD Especie varchar(2);")
            ListaQuery.Add("ALTER TABLE TAB_PreVenda ADD CNPJCPFCliente varchar(14);")
            ListaQuery.Add("ALTER TABLE TAB_PreVenda ADD DescricaoCliente varchar(60);")
            ListaQuery.Add("ALTER TABLE TAB_PreVendaItens ADD ObservacoesNF varchar(500);")
            ListaQuery.Add("ALTER TABLE TAB_Empresas ADD SenhaCertificadoDigital varchar(20);")
            ' Dropping Denegada discards whatever the varchar(1) column held. Its bit replacement
            ' near the end starts as NULL in every existing row, so no earlier value carries over.
            ListaQuery.Add("ALTER TABLE TAB_PreVenda DROP COLUMN Denegada;")

            ListaQuery.Add("ALTER TABLE TAB_ConfiguradorGeral ADD DataIndice DateTime;")

            ListaQuery.Add("ALTER TABLE TAB_Empresas ADD IdTokenNFCe Int;")
            ListaQuery.Add("ALTER TABLE TAB_Empresas ADD CSCNFCe Varchar(36);")

            ListaQuery.Add("ALTER TABLE TAB_PreVendaTitulos ADD ChequeNumero Varchar(15); ")

            ListaQuery.Add("ALTER TABLE TAB_Funcionarios ADD NaoRealizaVendas tinyint;")

            ListaQuery.Add("ALTER TABLE TAB_Produtos ADD CEST varchar(10);")

            ListaQuery.Add("ALTER TABLE TAB_PreVendaTitulos ADD IDCartao Varchar(20); ")
            ListaQuery.Add("ALTER TABLE TAB_BandeirasCartao ADD IdentificacaoTef varchar(10)")

            ' ALTER COLUMN converts each existing NumeroControle value to varchar(50). SQL Server
            ' rejects the whole statement if any current value cannot be converted or does not
            ' fit.
            ListaQuery.Add("ALTER TABLE TAB_PreVenda ALTER COLUMN NumeroControle varchar(50)")

            ListaQuery.Add("ALTER TABLE TAB_Clientes ADD Ativo bit ")

            ' CodigoBarra becomes VARCHAR(20) here and VARCHAR(30) in a later entry. Both run in
            ' order, so a finished database ends with width 30.
            ListaQuery.Add(" ALTER TABLE TAB_ProdutosCodigoBarra ALTER COLUMN CodigoBarra VARCHAR(20) ")
            ' Lote is added nullable with no default, and the UPDATE that follows writes an empty
            ' string into every row present at that moment. Rows inserted afterwards get NULL
            ' unless the insert supplies a value.
            ListaQuery.Add(" ALTER TABLE TAB_ProdutosEstoque ADD Lote varchar(50); ")
            ListaQuery.Add(" UPDATE TAB_ProdutosEstoque set Lote = ''; ")
            ListaQuery.Add(" ALTER TABLE TAB_Produtos ADD ControlarGrade tinyint; ")

            ListaQuery.Add(" ALTER TABLE TAB_PreVendaItens ADD CodProdutosGradeTipo int; ")

            ' TAB_ProdutosGradeTipo takes its Cod from whatever inserts rows. OrdemLinha and
            ' OrdemColuna are added much later and set to 0 for rows that exist by then.
            QuaryNew = "  CREATE TABLE [dbo].[TAB_ProdutosGradeTipo](" &
                       "    [Cod] [int] NOT NULL," &
                       "    [CodProdutosGrade] [Int] NULL," &
                       "    [Linha] [varchar](100) NULL," &
                       "    [Coluna] [varchar](100) NULL," &
                       " CONSTRAINT [PK_ProdutosGradeTipo] PRIMARY KEY CLUSTERED " &
                       " ( " &
                       "    [Cod] ASC " &
                       " ) ON [PRIMARY] " &
                       " ) ON [PRIMARY] "
            ListaQuery.Add(QuaryNew)


            ' Quantidade is money, so fractional quantities such as 1.5 are kept to four decimals.
            ' The CodPreVendaItens index for this table is created further down, behind an
            ' existence check.
            QuaryNew = " CREATE TABLE [dbo].[TAB_PreVendaItensLote](" &
                       "    [Cod] [int] NOT NULL," &
                       "    [CodPreVendaItens] [int] NULL," &
                       "    [Lote] [varchar](50) NULL," &
                       "    [Quantidade] [money] NULL," &
                       " CONSTRAINT [PK_PreVendaItensLote] PRIMARY KEY CLUSTERED " &
                       " ( " &
                       "    [Cod] ASC " &
                       " ) ON [PRIMARY] " &
                       " ) ON [PRIMARY] "
            ListaQuery.Add(QuaryNew)

            ' A table can hold only one primary key, so PK_TAB_ProdutosEstoque_1 has to be dropped
            ' before the new key on Cod can be added two entries later.
            ListaQuery.Add(" ALTER TABLE TAB_ProdutosEstoque DROP CONSTRAINT PK_TAB_ProdutosEstoque_1; ")
            ' When an IDENTITY column is added to a table that already has rows, SQL Server
            ' numbers those rows itself, starting at 1 and stepping by 1. Every existing stock row
            ' thus has a distinct Cod before the key is built on it.
            ListaQuery.Add(" ALTER TABLE TAB_ProdutosEstoque ADD Cod INT IDENTITY(1,1);")

            ' A clustered primary key needs Cod to be free of NULLs and duplicates, which the
            ' identity numbering above provides. If the old key were still in place, this
            ' statement would fail because a primary key already exists.
            ListaQuery.Add(" ALTER TABLE TAB_ProdutosEstoque ADD CONSTRAINT PK_ProdutosEstoque PRIMARY KEY CLUSTERED (Cod); ")

            ' Changes EnderecoNR from int to varchar(10). Existing numbers are converted to text,
            ' so 123 becomes '123'.
            ListaQuery.Add(" ALTER TABLE TAB_Empresas ALTER column EnderecoNR varchar(10); ")
            ListaQuery.Add(" ALTER TABLE TAB_Produtos ADD ProdutoControlado bit; ")

            ' decimal(5,2) holds three digits before the point and two after. A rate of 12.5 is
            ' stored as 12.50, and the largest value is 999.99.
            ListaQuery.Add("ALTER TABLE TAB_Produtos ADD AliquotaFederalImportacao decimal(5,2); ")
            ListaQuery.Add("ALTER TABLE TAB_Produtos ADD AliquotaFederal decimal(5,2); ")
            ListaQuery.Add("ALTER TABLE TAB_Produtos ADD AliquotaEstadual decimal(5,2); ")
            ListaQuery.Add("ALTER TABLE TAB_Produtos ADD AliquotaMunicipal decimal(5,2); ")

            ListaQuery.Add("ALTER TABLE TAB_PreVendaItens ADD ValorTotalTributosFederal money; ")
            ListaQuery.Add("ALTER TABLE TAB_PreVendaItens ADD AliquotaTotalTributosFederal decimal(5,2); ")
            ListaQuery.Add("ALTER TABLE TAB_PreVendaItens ADD ValorTotalTributosEstadual money; ")
            ' The state rate column is added under the name AliquotaTotalTributosEstatual and
            ' renamed by the sp_rename entry just below. The rename must follow this ADD and
            ' precede anything that refers to AliquotaTotalTributosEstadual.
            ListaQuery.Add("ALTER TABLE TAB_PreVendaItens ADD AliquotaTotalTributosEstatual decimal(5,2); ")
            ListaQuery.Add("ALTER TABLE TAB_PreVendaItens ADD ValorTotalTributosMunicipal money; ")
            ListaQuery.Add("ALTER TABLE TAB_PreVendaItens ADD AliquotaTotalTributosMunicipal decimal(5,2); ")

            ' The first argument gives schema, table and column, so sp_rename changes only the
            ' column's name. Its decimal(5,2) type and data stay as they were.
            ListaQuery.Add("EXEC sp_rename 'dbo.TAB_PreVendaItens.AliquotaTotalTributosEstatual', 'AliquotaTotalTributosEstadual', 'COLUMN'; ")

            ' PercentualDescontoUnitario is numeric(9,6): three digits before the point and six
            ' after, for example 12.345678, up to 999.999999. Cod is supplied by the inserter
            ' here; later entries move these values to CodRegrasPromocoes and replace Cod with an
            ' identity.
            QuaryNew = " CREATE TABLE [dbo].[TAB_RegrasPromocoes](" &
                        " 	[Cod] [int] NOT NULL," &
                        " 	[CodEmpresas] [int] NULL," &
                        " 	[CodProdutosGrupos] [int] NULL," &
                        " 	[CodProdutos] [int] NULL," &
                        " 	[DataInicial] [datetime] NULL," &
                        " 	[DataFinal] [datetime] NULL," &
                        " 	[QuantidadeMinima] [money] NULL," &
                        " 	[PrazoMaximo] [int] NULL," &
                        " 	[PercentualDescontoUnitario] [numeric](9,6) NULL," &
                        "    [Ativo] [bit] NULL," &
                        " CONSTRAINT [PK_TAB_RegrasPromocoes] PRIMARY KEY CLUSTERED " &
                        " ( " &
                        " 	[Cod] ASC " &
                        " )) ON [PRIMARY] "

            ListaQuery.Add(QuaryNew)

            QuaryNew = "CREATE NONCLUSTERED INDEX FK_TAB_Empresas ON TAB_RegrasPromocoes " &
                       " ( " &
                       "	CodEmpresas ASC " &
                       " ) ON [PRIMARY] "

            ListaQuery.Add(QuaryNew)

            QuaryNew = "CREATE NONCLUSTERED INDEX FK_TAB_Produtos ON TAB_RegrasPromocoes " &
                        " ( " &
                        "	CodProdutos ASC " &
                        " ) ON [PRIMARY] "

            ListaQuery.Add(QuaryNew)

            ListaQuery.Add("ALTER TABLE TAB_PreVendaItens ADD CodRegrasPromocoes int; ")
            ListaQuery.Add("ALTER TABLE TAB_PreVendaItens ADD PercentualDesconto decimal(9,6); ")
            ListaQuery.Add("ALTER TABLE TAB_PreVenda ADD ValorDescontoPromocoes money; ")
            ListaQuery.Add("ALTER TABLE TAB_Produtos ALTER column Descricao varchar(120); ")
            ' EmiteNota is NOT NULL with a named default of 1. When a NOT NULL column with a
            ' default is added, SQL Server writes the default into every existing row, so each
            ' nature present at that point starts with EmiteNota = 1. Any later removal of that
            ' default must use the name DF_TAB_NaturezaOperacao_EmiteNota.
            ListaQuery.Add("ALTER TABLE TAB_NaturezaOperacao ADD EmiteNota bit NOT NULL CONSTRAINT [DF_TAB_NaturezaOperacao_EmiteNota] DEFAULT 1; ")
            ListaQuery.Add("ALTER TABLE TAB_NaturezaOperacao ADD Inativo bit; ")

            ' The check looks in sys.key_constraints for any primary key on TAB_RegrasPromocoes,
            ' then drops the one named PK_TAB_RegrasPromocoes. A table with no primary key skips
            ' the drop instead of raising an error. The drop must precede the new identity key
            ' below, because a table holds only one primary key.
            QuaryNew = " IF EXISTS (SELECT Name FROM sys.key_constraints WHERE type = 'PK' AND parent_object_id = OBJECT_ID('TAB_RegrasPromocoes')) " &
                       "        ALTER TABLE TAB_RegrasPromocoes DROP CONSTRAINT PK_TAB_RegrasPromocoes; "
            ListaQuery.Add(QuaryNew)

            ' The old user-supplied keys stay in the table under the name CodRegrasPromocoes. This
            ' frees the name Cod for the identity column added in the next entry.
            ListaQuery.Add("sp_rename 'TAB_RegrasPromocoes.Cod', 'CodRegrasPromocoes', 'COLUMN'; ")
            ' The new identity Cod numbers existing promotion rules 1, 2, 3 and so on as it is
            ' added, independent of the values now in CodRegrasPromocoes. A rule that had Cod 10
            ' may therefore end up with Cod 1 and CodRegrasPromocoes 10.
            ListaQuery.Add("ALTER TABLE TAB_RegrasPromocoes ADD Cod INT IDENTITY (1, 1); ")


            ' This reuses the name dropped above, which is free again only because the conditional
            ' drop removed it. The key sits on the identity Cod, so every rule already has a
            ' distinct non-null value.
            ListaQuery.Add("ALTER TABLE TAB_RegrasPromocoes ADD CONSTRAINT PK_TAB_RegrasPromocoes PRIMARY KEY CLUSTERED (Cod);")

            ListaQuery.Add("ALTER TABLE TAB_PreVenda ADD UsuarioLiberacaoLimiteCredito VARCHAR(100); ")

            ListaQuery.Add("ALTER TABLE TAB_ConfiguradorGeral ADD NaoImprimirEspacoDataPagamentoIdentificacaoCarne tinyint;")
            ListaQuery.Add("ALTER TABLE TAB_ConfiguradorGeral ADD ImprimirVendedorDanfe tinyint;")

            ListaQuery.Add("ALTER TABLE TAB_PreVenda ADD VendaReservada bit; ")
            ListaQuery.Add("ALTER TABLE TAB_PreVenda ADD CodTerminalVendaReservada int; ")

            ListaQuery.Add("ALTER TABLE TAB_Usuarios ADD Senha varchar(200); ")

            ListaQuery.Add("ALTER TABLE TAB_PreVenda ADD CodUsuariosCriacao int; ")

            ' TAB_Condicoes and TAB_ProdutosGrupos below take Cod from the inserter. Their other
            ' columns are nullable, so a row needs only its key.
            QuaryNew = " CREATE TABLE [dbo].[TAB_Condicoes](" &
                        " [Cod] [int] NOT NULL," &
                        " [Descricao] [varchar](35) NULL," &
                        " [Parcelas] [int] NULL," &
                        " [TaxaJuros] [money] NULL," &
                        " [IntervaloDias] [varchar](50) NULL," &
                        " [Geral] [tinyint] NULL," &
                        " CONSTRAINT [PK_TAB_Condicoes] PRIMARY KEY CLUSTERED " &
                        " ( " &
                        " [Cod] ASC" &
                        " )) ON [PRIMARY]"

            ListaQuery.Add(QuaryNew)

            ' CodGrupoPai points at another row of this same table and is indexed later as
            ' FK_TAB_ProdutosGrupos_Pai. No foreign key is declared, so SQL Server never checks
            ' that the parent group exists.
            QuaryNew = " CREATE TABLE [dbo].[TAB_ProdutosGrupos](" &
                        " [Cod] [int] NOT NULL," &
                        " [Descricao] [varchar](100) NULL," &
                        " [CodGrupoPai] [int] NULL," &
                        " [PossuiFilhos] [bit] NULL," &
                        " [Nivel] [varchar](50) NULL," &
                        " [Familia] [varchar](2) NULL," &
                        " CONSTRAINT [PK_TAB_ProdutosGrupos] PRIMARY KEY CLUSTERED " &
                        " ( " &
                        " [Cod] ASC" &
                        " )) ON [PRIMARY]"

            ListaQuery.Add(QuaryNew)


            ListaQuery.Add("ALTER TABLE TAB_BandeirasCartao ADD DiasRecebimentoCredito int; ")
            ListaQuery.Add("ALTER TABLE TAB_BandeirasCartao ADD DiasRecebimentoDebito int; ")


            ' Rows are found by card brand and by company through the two indexes that follow.
            ' DiasRecebimentoCreditoFaixaParcela is added to this table in a later entry.
            QuaryNew = " CREATE TABLE [dbo].[TAB_BandeirasCartaoTaxasCredito](" &
                       " [Cod] [int] NOT NULL," &
                       " [CodBandeirasCartao] [int] NULL," &
                       " [Parcela] [int] NULL," &
                       " [CodEmpresas] [int] NULL," &
                       " CONSTRAINT [PK_TAB_BandeirasCartaoTaxasCredito] PRIMARY KEY CLUSTERED " &
                       " ( " &
                       "    [Cod] ASC " &
                       " )) ON [PRIMARY]"
            ListaQuery.Add(QuaryNew)


            QuaryNew = "CREATE NONCLUSTERED INDEX FK_TAB_BandeirasCartao ON TAB_BandeirasCartaoTaxasCredito " &
                              " ( " &
                              "	CodBandeirasCartao ASC " &
                              " ) ON [PRIMARY] "
            ListaQuery.Add(QuaryNew)


            QuaryNew = "CREATE NONCLUSTERED INDEX FK_TAB_Empresas ON TAB_BandeirasCartaoTaxasCredito " &
                       " ( " &
                       "	CodEmpresas ASC " &
                       " ) ON [PRIMARY] "
            ListaQuery.Add(QuaryNew)

            ListaQuery.Add("ALTER TABLE TAB_PreVendaTitulos ADD TipoCartao tinyint; ")
            ListaQuery.Add("ALTER TABLE TAB_PreVendaTitulos ADD ParcelaCartao tinyint;")
            ListaQuery.Add("ALTER TABLE TAB_PreVendaTitulos ADD TotalParcelasCartao tinyint;")

            ListaQuery.Add("ALTER TABLE TAB_PreVendaItens ADD ValorFrete money; ")
            ListaQuery.Add("ALTER TABLE TAB_PreVenda ADD ValorFrete money; ")
            ListaQuery.Add("ALTER TABLE TAB_PreVenda ADD DescricaoTransportador varchar(100); ")

            ListaQuery.Add("ALTER TABLE TAB_ConfiguradorGeral ADD BloquearVendaClienteDevedor tinyint; ")
            ListaQuery.Add("ALTER TABLE TAB_ConfiguradorGeral ADD ToleranciaAtrazoTitulos int; ")
            ListaQuery.Add("ALTER TABLE TAB_Clientes ADD ToleranciaAtrazoTitulos int; ")
            ListaQuery.Add("ALTER TABLE TAB_PreVenda ADD UsuarioLiberacaoSaldoDevedor VARCHAR(100); ")

            ListaQuery.Add("ALTER TABLE TAB_RegrasPromocoes ADD ValorDescontoUnitario money;")
            ListaQuery.Add("ALTER TABLE TAB_PreVendaItens ADD ValorDescontoUnitario money;")

            ListaQuery.Add("ALTER TABLE TAB_Usuarios ADD CodFuncionarios int; ")

            ListaQuery.Add("ALTER TABLE TAB_BandeirasCartao ADD Ativo bit ")

            ' Cod here is IDENTITY(1,1), so inserts leave Cod out and SQL Server assigns the next
            ' number. An insert that names Cod fails unless IDENTITY_INSERT is switched on for the
            ' table.
            QuaryNew = "CREATE TABLE [dbo].[TAB_EmpresasNaturezaOperacao](" &
                       " [Cod] [int] IDENTITY(1,1) NOT NULL," &
                       " [CodEmpresas] [int] NULL," &
                       " [CodNaturezaOperacao] [int] NULL," &
                       " CONSTRAINT [PK_TAB_EmpresasNaturezaOperacao] PRIMARY KEY CLUSTERED " &
                       "    ( " &
                       "      [Cod] ASC " &
                       "    ) " &
                       " ) ON [PRIMARY] "

            ListaQuery.Add(QuaryNew)


            QuaryNew = "  CREATE NONCLUSTERED INDEX [FK_TAB_Empresas] ON [dbo].[TAB_EmpresasNaturezaOperacao] " &
                       " ( " &
                       "	CodEmpresas ASC " &
                       " ) ON [PRIMARY] "

            ListaQuery.Add(QuaryNew)


            QuaryNew = "  CREATE NONCLUSTERED INDEX [FK_TAB_NaturezaOperacao] ON [dbo].[TAB_EmpresasNaturezaOperacao] " &
                       " ( " &
                       "	CodNaturezaOperacao ASC " &
                       " ) ON [PRIMARY] "
            ListaQuery.Add(QuaryNew)

            QuaryNew = "CREATE TABLE [dbo].[TAB_UsuariosNaturezaOperacao]( " &
                       " [Cod] [int] IDENTITY(1,1) NOT NULL, " &
                       " [CodNaturezaOperacao] [int] NULL, " &
                       " [CodUsuarios] [int] NULL, " &
                       " CONSTRAINT [PK_TAB_UsuariosNaturezas] PRIMARY KEY CLUSTERED " &
                       "    ( " &
                       "        [Cod] ASC " &
                       "    ) " &
                       " ) ON [PRIMARY] "

            ListaQuery.Add(QuaryNew)


            QuaryNew = "  CREATE NONCLUSTERED INDEX [FK_TAB_NaturezaOperacao] ON [dbo].[TAB_UsuariosNaturezaOperacao] " &
                       " ( " &
                       "	CodNaturezaOperacao ASC " &
                       " ) ON [PRIMARY] "
            ListaQuery.Add(QuaryNew)


            QuaryNew = "  CREATE NONCLUSTERED INDEX [FK_TAB_Usuarios] ON [dbo].[TAB_UsuariosNaturezaOperacao] " &
                      " ( " &
                      "	CodUsuarios ASC " &
                      " ) ON [PRIMARY] "
            ListaQuery.Add(QuaryNew)

            ListaQuery.Add(" ALTER TABLE TAB_Produtos ADD UsarPesoBalanca BIT; ")
            ListaQuery.Add(" ALTER TABLE TAB_Produtos ADD ProdutoSemGTIN BIT; ")

            ' Tipo is added and then set to 0 in every existing barcode row. Rows inserted later
            ' get NULL unless the insert gives a value.
            ListaQuery.Add(" ALTER TABLE TAB_ProdutosCodigoBarra ADD Tipo tinyint")
            ListaQuery.Add(" UPDATE TAB_ProdutosCodigoBarra Set Tipo = 0")

            ListaQuery.Add(" ALTER TABLE TAB_Empresas ADD TipoEmissaoContingenciaNFCe tinyint ")

            ListaQuery.Add(" ALTER TABLE TAB_BandeirasCartao ADD UtilizaTEF bit ")

            ' decimal(15,2) keeps thirteen digits before the point and two after, so the largest
            ' base or value these columns hold is 9,999,999,999,999.99.
            ListaQuery.Add("ALTER TABLE TAB_PreVendaItens ADD PercentualAliquotaICMEfetivo decimal(5,2); ")
            ListaQuery.Add("ALTER TABLE TAB_PreVendaItens ADD ValorBaseICMEfetivo decimal(15,2); ")
            ListaQuery.Add("ALTER TABLE TAB_PreVendaItens ADD ValorICMEfetivo decimal(15,2); ")
            ListaQuery.Add("ALTER TABLE TAB_PreVendaItens ADD NaoValidarRegraPromocao bit; ")
            ListaQuery.Add("ALTER TABLE TAB_Produtos ADD CodigoProdutoBalanca int;")

            ' Widens Serie to varchar(3) on the three tables that carry it, so the same series
            ' value fits each of them. Widening never truncates existing data.
            ListaQuery.Add("ALTER TABLE TAB_NaturezaOperacao ALTER COLUMN Serie varchar(3)")
            ListaQuery.Add("ALTER TABLE TAB_PreVenda ALTER COLUMN Serie varchar(3)")
            ListaQuery.Add("ALTER TABLE TAB_ConfiguradorNumeracoes ALTER COLUMN Serie varchar(3)")
            ListaQuery.Add(" ALTER TABLE TAB_Clientes ALTER COLUMN [Descricao] Varchar(120);")

            ListaQuery.Add(" ALTER TABLE TAB_ConfiguradorGeral ADD SomarCentavosPrimeiraParcelaFormaAPrazo bit")

            ' Each of these ALTER COLUMN statements narrows or restates a CEP column to
            ' varchar(10) NULL. SQL Server rejects the statement if any existing value is longer
            ' than ten characters, while a value such as '12345-678', nine characters, fits.
            ListaQuery.Add(" ALTER TABLE TAB_Cidades ALTER COLUMN Cep Varchar(10) NULL; ")
            ListaQuery.Add(" ALTER TABLE TAB_Clientes ALTER COLUMN Cep Varchar(10) NULL; ")
            ListaQuery.Add(" ALTER TABLE TAB_Clientes ALTER COLUMN CEPPagamento Varchar(10) NULL; ")
            ListaQuery.Add(" ALTER TABLE TAB_Empresas ALTER COLUMN CEP Varchar(10) NULL; ")

            ' The two order columns are added nullable and then set to 0 in every grid row, so
            ' existing rows all share order 0 until the application stores real positions.
            ListaQuery.Add("ALTER TABLE TAB_ProdutosGradeTipo ADD OrdemLinha Int null;")
            ListaQuery.Add("ALTER TABLE TAB_ProdutosGradeTipo ADD OrdemColuna Int null;")
            ListaQuery.Add("UPDATE TAB_ProdutosGradeTipo SET OrdemLinha = 0 ;")
            ListaQuery.Add("UPDATE TAB_ProdutosGradeTipo SET OrdemColuna = 0 ;")

            ' Validade is datetime, and Fabricacao is added to this table later. Rows are tied to
            ' a product only through CodProdutos, which the index below covers.
            QuaryNew = "CREATE TABLE [dbo].[TAB_ProdutosLotesDetalhes ](" &
                      " [Cod] [int] NOT NULL," &
                      " [CodProdutos] [int] NULL," &
                      " [Lote] [varchar](50) NULL," &
                      " [Validade] [datetime] NULL," &
                      " CONSTRAINT [PK_TAB_ProdutosLotesDetalhes] PRIMARY KEY CLUSTERED " &
                      "    ( " &
                      "        [Cod] ASC " &
                      "    ) " &
                      " ) ON [PRIMARY] "
            ListaQuery.Add(QuaryNew)


            QuaryNew = "  CREATE NONCLUSTERED INDEX [FK_TAB_Produtos] ON [dbo].[TAB_ProdutosLotesDetalhes] " &
                          " ( " &
                          "	CodProdutos ASC " &
                          " ) ON [PRIMARY] "
            ListaQuery.Add(QuaryNew)


            ListaQuery.Add("ALTER TABLE TAB_Produtos ADD ControlarLote TinyInt null;")
            ListaQuery.Add("ALTER TABLE TAB_BandeirasCartao ALTER COLUMN IdentificacaoTef Varchar(100) null;")
            ListaQuery.Add("ALTER TABLE TAB_Clientes ALTER COLUMN Descricao Varchar(120) null;")
            ListaQuery.Add("ALTER TABLE TAB_Clientes ALTER COLUMN PontoReferencia Varchar(100) null;")
            ListaQuery.Add("ALTER TABLE TAB_Clientes ALTER COLUMN Endereco Varchar(200) null;")
            ListaQuery.Add("ALTER TABLE TAB_Clientes ALTER COLUMN EnderecoPagamento Varchar(200) null;")
            ListaQuery.Add("ALTER TABLE TAB_Produtos ALTER COLUMN UnidadeVenda Varchar(6) null;")
            ListaQuery.Add("ALTER TABLE TAB_PreVendaTitulos ADD DataTransacaoTef DateTime null;")
            ListaQuery.Add("ALTER TABLE TAB_PreVendaTitulos ADD HoraTransacaoTef Varchar(8) null;")
            ListaQuery.Add("ALTER TABLE TAB_PreVendaTitulos ADD RedeAdquirenteTef Varchar(30) null;")


            ListaQuery.Add("ALTER TABLE TAB_PreVendaTitulos ADD CodigoTransacaoCartao Varchar(30) null;")


            ' The existence test looks up the index name in sys.indexes with no table filter. It
            ' therefore skips the CREATE when an index of that name exists on any table in the
            ' database, not only on TAB_PreVendaItensLote, and the entry can run again without an
            ' error.
            QuaryNew = " IF NOT EXISTS (Select 1 From sys.indexes " &
                               "              Where name = 'IDX_CodPreVendaItens') " &
                               " BEGIN " &
                               "    CREATE NONCLUSTERED INDEX IDX_CodPreVendaItens ON dbo.TAB_PreVendaItensLote( " &
                               "        CodPreVendaItens asc) " &
                               " END; "
            ListaQuery.Add(QuaryNew)

            ' The same name-only test applies here. IDX_CodProdutos and IDX_CodEmpresas are used
            ' again, with no guard, on TAB_ProdutosOrigemEmpresa further down; that is allowed
            ' because index names only need to be unique per table.
            QuaryNew = " IF NOT EXISTS (Select 1 From sys.indexes " &
                       "              Where name = 'IDX_CodProdutos') " &
                       " BEGIN " &
                       "    CREATE NONCLUSTERED INDEX IDX_CodProdutos ON dbo.TAB_ProdutosEstoque( " &
                       "        CodProdutos asc) " &
                       " END; "

            ListaQuery.Add(QuaryNew)


            QuaryNew = " IF NOT EXISTS (Select 1 From sys.indexes " &
                 "              Where name = 'IDX_CodEmpresas') " &
                 " BEGIN " &
                 "    CREATE NONCLUSTERED INDEX IDX_CodEmpresas ON dbo.TAB_ProdutosEstoque( " &
                 "        CodEmpresas asc) " &
                 " END; "

            ListaQuery.Add(QuaryNew)

            ListaQuery.Add("ALTER TABLE TAB_ConfiguradorGeral ADD NaoConcederDescontoGeralItensPromocao tinyint; ")
            ListaQuery.Add("ALTER TABLE TAB_Clientes ADD Email varchar(200) ;")
            ListaQuery.Add("ALTER TABLE TAB_PreVenda ADD EmailEnviado tinyint ;")

            ListaQuery.Add("ALTER TABLE TAB_Empresas ADD EmailNFe VARCHAR(100)")
            ListaQuery.Add("ALTER TABLE TAB_Empresas ADD UsuarioEmail VARCHAR(100)")
            ListaQuery.Add("ALTER TABLE TAB_Empresas ADD SenhaEmail VARCHAR(50)")
            ListaQuery.Add("ALTER TABLE TAB_Empresas ADD SMTPEmail varchar(100)")
            ListaQuery.Add("ALTER TABLE TAB_Empresas ADD ServidorRequerAutenticacaoEmail bit;")

            ListaQuery.Add("ALTER TABLE TAB_BandeirasCartao ADD TipoIntegrador int")

            ListaQuery.Add(" ALTER TABLE TAB_PreVendaTitulos ADD ValorTotalParcelamento decimal(13,2)")

            ' OptanteROTST is added as a nullable bit and set to 0 in every company row that
            ' exists when the UPDATE runs.
            ListaQuery.Add(" ALTER TABLE TAB_Empresas ADD OptanteROTST Bit null;")
            ListaQuery.Add(" Update TAB_Empresas set OptanteROTST = 0;")

            ListaQuery.Add(" ALTER TABLE TAB_Produtos ADD ObservacoesNF varchar(1000); ")
            ListaQuery.Add(" ALTER TABLE TAB_ProdutosCodigoBarra ALTER COLUMN CodigoBarra VARCHAR(30) ")
            ListaQuery.Add(" ALTER TABLE TAB_Produtos ADD DescricaoReduzida varchar(100); ")

            ListaQuery.Add(" ALTER TABLE TAB_ConfiguradorGeral ADD TipoDiasToleranciaAtrasoTitulos tinyint ")
            ListaQuery.Add(" ALTER TABLE TAB_Clientes ADD TipoDiasToleranciaAtrasoTitulos tinyint ")

            ListaQuery.Add(" ALTER TABLE TAB_ConfiguradorGeral ADD FormasParcelamento tinyint; ")
            ListaQuery.Add(" UPDATE TAB_ConfiguradorGeral set FormasParcelamento = 0; ")

            ListaQuery.Add(" ALTER TABLE TAB_ProdutosCodigoBarra ADD CodProdutosGradeTipo int")
            ListaQuery.Add(" ALTER TABLE TAB_ConfiguradorGeral ADD EnviarSemGtinEmProdutosSemCodigoBarras bit")

            ' CertificadoDigitalBytes stores raw bytes as varbinary(max). The flag added next is
            ' set to 0 for every existing configuration row.
            ListaQuery.Add(" ALTER TABLE TAB_Empresas ADD CertificadoDigitalBytes varbinary(max) NULL; ")
            ListaQuery.Add(" ALTER TABLE TAB_ConfiguradorGeral ADD CertificadosDigitaisEmpresasConvertidos bit; ")
            ListaQuery.Add(" UPDATE TAB_ConfiguradorGeral SET CertificadosDigitaisEmpresasConvertidos = 0; ")


            ListaQuery.Add(" ALTER TABLE TAB_PreVenda ADD NaoEnviaCpfCnpjSefaz bit; ")
            ListaQuery.Add(" UPDATE TAB_PreVenda SET NaoEnviaCpfCnpjSefaz = 0; ")

            ListaQuery.Add(" ALTER TABLE TAB_PreVenda ADD CodNumericoChaveAcesso int")

            ' Of these CF-e columns, CfeXml and CFeXmlCancelamento are varchar(max), so their
            ' contents are not limited to 8,000 characters.
            ListaQuery.Add("ALTER TABLE TAB_PreVenda ADD CFeNumero int NULL;")
            ListaQuery.Add("ALTER TABLE TAB_PreVenda ADD SerieEquipamentoSat varchar(15) NULL;")
            ListaQuery.Add("ALTER TABLE TAB_PreVenda ADD CfeAssinaturaQrCode varchar(400) NULL;")
            ListaQuery.Add("ALTER TABLE TAB_PreVenda ADD CfeXml varchar(max) NULL")
            ListaQuery.Add("ALTER TABLE TAB_PreVenda ADD CFeXmlCancelamento varchar(max) NULL")

            ' Each index in this run needs its column to exist when it runs. The ones on
            ' TAB_PreVenda.CodUsuariosCriacao, TAB_PreVendaItens.CodProdutosGradeTipo and
            ' CodRegrasPromocoes, and TAB_ProdutosCodigoBarra.CodProdutosGradeTipo rely on ADD
            ' entries above and must stay after them.
            QuaryNew = "  CREATE NONCLUSTERED INDEX [FK_TAB_Empresas] ON [dbo].[TAB_Funcionarios] " &
                          " ( " &
                          "	CodEmpresas ASC " &
                          " ) ON [PRIMARY] "
            ListaQuery.Add(QuaryNew)

            ' This is the index on the CodBancos column added by the very first entry in the list.
            QuaryNew = " CREATE NONCLUSTERED INDEX [FK_TAB_Bancos] ON [dbo].[TAB_NaturezaOperacao] " &
                             " ( " &
                             "	CodBancos ASC " &
                             " ) ON [PRIMARY] "
            ListaQuery.Add(QuaryNew)

            QuaryNew = " CREATE NONCLUSTERED INDEX [FK_TAB_Empresas] ON [dbo].[TAB_PreVenda] " &
                             " ( " &
                             "	CodEmpresas ASC " &
                             " ) ON [PRIMARY] "
            ListaQuery.Add(QuaryNew)


            QuaryNew = " CREATE NONCLUSTERED INDEX [FK_TAB_Usuarios_Criacao] ON [dbo].[TAB_PreVenda] " &
                           " ( " &
                           "	CodUsuariosCriacao ASC " &
                           " ) ON [PRIMARY] "
            ListaQuery.Add(QuaryNew)

            QuaryNew = " CREATE NONCLUSTERED INDEX [FK_TAB_ProdutosGradeTipo] ON [dbo].[TAB_PreVendaItens] " &
                            " ( " &
                            "	CodProdutosGradeTipo ASC " &
                            " ) ON [PRIMARY] "
            ListaQuery.Add(QuaryNew)

            QuaryNew = " CREATE NONCLUSTERED INDEX [FK_TAB_RegrasPromocoes] ON [dbo].[TAB_PreVendaItens] " &
                          " ( " &
                          "	CodRegrasPromocoes ASC " &
                          " ) ON [PRIMARY] "
            ListaQuery.Add(QuaryNew)

            QuaryNew = " CREATE NONCLUSTERED INDEX [FK_TAB_ProdutosGrupos] ON [dbo].[TAB_Produtos] " &
                          " ( " &
                          "	CodProdutosGrupos ASC " &
                          " ) ON [PRIMARY] "
            ListaQuery.Add(QuaryNew)

            QuaryNew = " CREATE NONCLUSTERED INDEX [FK_TAB_ProdutosGradeTipo] ON [dbo].[TAB_ProdutosCodigoBarra] " &
                        " ( " &
                        "	CodProdutosGradeTipo ASC " &
                        " ) ON [PRIMARY] "
            ListaQuery.Add(QuaryNew)


            QuaryNew = " CREATE NONCLUSTERED INDEX [FK_TAB_ProdutosGrade] ON [dbo].[TAB_ProdutosGradeTipo] " &
                       " ( " &
                       "	CodProdutosGrade ASC " &
                       " ) ON [PRIMARY] "
            ListaQuery.Add(QuaryNew)

            QuaryNew = " CREATE NONCLUSTERED INDEX [FK_TAB_ProdutosGrupos_Pai] ON [dbo].[TAB_ProdutosGrupos] " &
                        " ( " &
                        "	CodGrupoPai ASC " &
                        " ) ON [PRIMARY] "
            ListaQuery.Add(QuaryNew)

            QuaryNew = " CREATE NONCLUSTERED INDEX [IDX_ProdutosPrecosTipos] ON [dbo].[TAB_ProdutosPrecos] " &
                        " ( " &
                        "	CodProdutosPrecosTipos ASC " &
                        " ) ON [PRIMARY] "
            ListaQuery.Add(QuaryNew)

            QuaryNew = " CREATE NONCLUSTERED INDEX [FK_TAB_Empresas] ON [dbo].[TAB_ProdutosPrecos] " &
                       " ( " &
                       "	CodEmpresas ASC " &
                       " ) ON [PRIMARY] "
            ListaQuery.Add(QuaryNew)

            ListaQuery.Add(" ALTER TABLE TAB_Produtos ADD CSTPisSaida varchar(2); ")
            ListaQuery.Add(" ALTER TABLE TAB_Produtos ADD CSTCofinsSaida varchar(2); ")

            ListaQuery.Add("ALTER TABLE TAB_Empresas ADD UtilizarCSTPISCOFINS99EmissaoNFENFCE bit; ")
            ListaQuery.Add("ALTER TABLE TAB_Empresas ADD AliquotaPIS money; ")
            ListaQuery.Add("ALTER TABLE TAB_Empresas ADD AliquotaCOFINS money; ")

            ListaQuery.Add("ALTER TABLE TAB_Produtos ADD AliquotaPIS money; ")
            ListaQuery.Add("ALTER TABLE TAB_Produtos ADD AliquotaCOFINS money; ")
            ListaQuery.Add("ALTER TABLE TAB_Produtos ADD PisCofins tinyint; ")

            ListaQuery.Add("ALTER TABLE TAB_NaturezaOperacao ADD Pis bit; ")
            ListaQuery.Add("ALTER TABLE TAB_NaturezaOperacao ADD Cofins bit; ")
            ListaQuery.Add("ALTER TABLE TAB_NaturezaOperacao ADD CSTPis varchar(2); ")
            ListaQuery.Add("ALTER TABLE TAB_NaturezaOperacao ADD CSTCofins varchar(2); ")

            ListaQuery.Add(" ALTER TABLE TAB_Empresas ADD DiminuirValorICMSBaseCalculoPisCofinsSaida bit null;")

            ' The NOT NULL column with DEFAULT '' is filled with that default in every existing
            ' configuration row. Because the default has no explicit name, SQL Server generates
            ' one, so dropping it later requires looking that name up first.
            ListaQuery.Add(" ALTER TABLE TAB_ConfiguradorGeral ADD PlanoContratado varchar(1000) NOT NULL DEFAULT '';")

            ' PrecoAbaixoPauta is NOT NULL with no default, so every insert into TAB_RegrasICMS
            ' must supply it. AliquotaFCPICMS is decimal(6,4), for example 2.0000, up to 99.9999.
            ' CodClientes and CodICMMensagem are created here but dropped by later entries once
            ' their data has been moved.
            QuaryNew = " CREATE TABLE [dbo].[TAB_RegrasICMS](" &
                        " 	[Cod] [int] NOT NULL," &
                        " 	[CodClientes] [int] NULL," &
                        " 	[CodProdutos] [int] NULL," &
                        " 	[CodICMMensagem] [int] NULL," &
                        " 	[CodClientesAtividadeFiscal] [int] NULL," &
                        " 	[Regiao] [varchar](2) NULL," &
                        " 	[CodRegime] [int] NULL," &
                        " 	[TipoPessoa] [int] NULL," &
                        " 	[MVA] [money] NULL," &
                        " 	[Aliquota] [money] NULL," &
                        " 	[AliquotaST] [money] NULL," &
                        " 	[Base] [money] NULL," &
                        " 	[CST] [varchar](3) NULL," &
                        " 	[NCM] [varchar](8) NULL," &
                        " 	[CFOP] [varchar](5) NULL," &
                        " 	[Origem] [int] NULL," &
                        " 	[ContribuinteICMS] [tinyint] NULL," &
                        " 	[NaoCalcularIPI] [tinyint] NULL," &
                        " 	[IncluirIPIBaseICMS] [tinyint] NULL," &
                        " 	[NaoSubtrairICMSProprioDaST] [tinyint] NULL," &
                        " 	[Mensagem] [text] NULL," &
                        " 	[Descricao] [varchar](50) NULL," &
                        " 	[CodProdutosCategoriaFiscal] [int] NULL," &
                        " 	[CFOPDestino] [varchar](5) NULL," &
                        " 	[CSOSN] [varchar](3) NULL," &
                        " 	[AliquotaICMDiferido] [money] NULL," &
                        " 	[NaoConsiderarMVaST] [tinyint] NULL," &
                        " 	[InscricaoEstadual] [tinyint] NULL," &
                        " 	[BaseST] [money] NULL," &
                        " 	[SubtrairICMdaSTreduzindoBaseST] [tinyint] NULL," &
                        " 	[Ativo] [bit] NULL," &
                        " 	[PercentualCargaTributariaMedia] [money] NULL," &
                        " 	[CodigoBeneficioFiscal] [varchar](10) NULL," &
                        " 	[CodigoMotivoDesoneracaoICMS] [tinyint] NULL," &
                        " 	[DesconsiderarIcmsDesoneradoTotalNF] [bit] NULL," &
                        " 	[AliquotaFCPICMS] [decimal](6, 4) NULL," &
                        " 	[CodigoDestinoOperacao] [tinyint] NULL," &
                        " 	[CalcularValorFCPBaseCheia] [bit] NULL," &
                        " 	[PrecoAbaixoPauta] [bit] NOT NULL," &
                        " 	[AliquotaBeneficioFiscal] [decimal](7, 4) NULL," &
                        " 	[TipoCalculoDIFAL] [int] NULL," &
                        " 	[NaoCalcularDIFAL] [bit] NULL," &
                        " 	[FormatoCalculoBaseICMSIPI] [int] NULL," &
                        " 	[BaseCalculoDIFAL] [decimal](19, 4) NULL," &
                        " CONSTRAINT [PK_TAB_RegrasICMS] PRIMARY KEY CLUSTERED " &
                        " ( " &
                        " 	[Cod] ASC " &
                        " )) ON [PRIMARY] "
            ListaQuery.Add(QuaryNew)


            ' FK_TAB_Clientes and the FK_TAB_ICMMensagem index below are dropped by later entries
            ' before their columns are removed, so both index names must stay exactly as written
            ' here.
            QuaryNew = " CREATE NONCLUSTERED INDEX [FK_TAB_Clientes] ON [dbo].[TAB_RegrasICMS] " &
                       " ( " &
                       " 	[CodClientes] ASC " &
                       " ) ON [PRIMARY] "
            ListaQuery.Add(QuaryNew)

            QuaryNew = " CREATE NONCLUSTERED INDEX [FK_TAB_ClientesAtividadeFiscal] ON [dbo].[TAB_RegrasICMS] " &
                       " ( " &
                       " 	[CodClientesAtividadeFiscal] ASC " &
                       " ) ON [PRIMARY] "
            ListaQuery.Add(QuaryNew)

            QuaryNew = " CREATE NONCLUSTERED INDEX [FK_TAB_ICMMensagem] ON [dbo].[TAB_RegrasICMS] " &
                       " ( " &
                       " 	[CodICMMensagem] ASC " &
                       " ) ON [PRIMARY] "
            ListaQuery.Add(QuaryNew)

            QuaryNew = " CREATE NONCLUSTERED INDEX [FK_TAB_Produtos] ON [dbo].[TAB_RegrasICMS] " &
                       " ( " &
                       " 	[CodProdutos] ASC " &
                       " ) ON [PRIMARY] "
            ListaQuery.Add(QuaryNew)

            QuaryNew = " CREATE NONCLUSTERED INDEX [FK_TAB_ProdutosCategoriaFiscal] ON [dbo].[TAB_RegrasICMS] " &
                       " ( " &
                       " 	[CodProdutosCategoriaFiscal] ASC " &
                       " ) ON [PRIMARY] "
            ListaQuery.Add(QuaryNew)

            ' TAB_RegrasICMSEmpresas and TAB_RegrasICMSNaturezaOperacao link one ICMS rule to many
            ' companies or natures by CodRegrasICMS. Each link has its own Cod supplied by the
            ' inserter, and each side is indexed for lookups.
            QuaryNew = " CREATE TABLE [dbo].[TAB_RegrasICMSEmpresas](" &
                        " 	[Cod] [int] NOT NULL," &
                        " 	[CodRegrasICMS] [int] NULL," &
                        " 	[CodEmpresas] [int] NULL," &
                        " CONSTRAINT [PK_TAB_RegrasICMSEmpresas] PRIMARY KEY CLUSTERED " &
                        " ( " &
                        " 	[Cod] ASC " &
                        " )) ON [PRIMARY] "
            ListaQuery.Add(QuaryNew)

            QuaryNew = " CREATE NONCLUSTERED INDEX [FK_TAB_CodEmpresas] ON [dbo].[TAB_RegrasICMSEmpresas] " &
                       " ( " &
                       " 	[CodEmpresas] ASC " &
                       " ) ON [PRIMARY] "
            ListaQuery.Add(QuaryNew)

            QuaryNew = " CREATE NONCLUSTERED INDEX [FK_TAB_CodRegrasICMS] ON [dbo].[TAB_RegrasICMSEmpresas] " &
                       " ( " &
                       " 	[CodRegrasICMS] ASC " &
                       " ) ON [PRIMARY] "
            ListaQuery.Add(QuaryNew)

            QuaryNew = " CREATE TABLE [dbo].[TAB_RegrasICMSNaturezaOperacao](" &
                       " 	[Cod] [int] NOT NULL," &
                       " 	[CodRegrasICMS] [int] NOT NULL," &
                       " 	[CodNaturezaOperacao] [int] NOT NULL," &
                       " CONSTRAINT [PK_TAB_RegrasICMSNaturezaOperacao] PRIMARY KEY CLUSTERED " &
                       " ( " &
                       " 	[Cod] ASC " &
                       " )) ON [PRIMARY] "
            ListaQuery.Add(QuaryNew)

            QuaryNew = " CREATE NONCLUSTERED INDEX [FK_TAB_NaturezaOperacao] ON [dbo].[TAB_RegrasICMSNaturezaOperacao] " &
                       " ( " &
                       " 	[CodNaturezaOperacao] ASC " &
                       " ) ON [PRIMARY] "
            ListaQuery.Add(QuaryNew)

            QuaryNew = " CREATE NONCLUSTERED INDEX [FK_TAB_RegrasICMS] ON [dbo].[TAB_RegrasICMSNaturezaOperacao] " &
                       " ( " &
                       " 	[CodRegrasICMS] ASC " &
                       " ) ON [PRIMARY] "
            ListaQuery.Add(QuaryNew)


            ' Every column is NOT NULL, so a row must name a product, a company and an origin. The
            ' two indexes below serve lookups by company and by product.
            QuaryNew = " CREATE TABLE [dbo].[TAB_ProdutosOrigemEmpresa](" &
                        " 	[Cod] [int] NOT NULL," &
                        " 	[CodProdutos] [int] NOT NULL," &
                        " 	[CodEmpresas] [int] NOT NULL," &
                        " 	[Origem] [tinyint] NOT NULL," &
                        " CONSTRAINT [PK_TAB_ProdutosOrigemEmpresa] PRIMARY KEY CLUSTERED " &
                        " ( " &
                        " 	[Cod] ASC " &
                        " )) ON [PRIMARY] "
            ListaQuery.Add(QuaryNew)

            QuaryNew = " CREATE NONCLUSTERED INDEX [IDX_CodEmpresas] ON [dbo].[TAB_ProdutosOrigemEmpresa] " &
                       " ( " &
                       " 	[CodEmpresas] ASC " &
                       " ) ON [PRIMARY] "
            ListaQuery.Add(QuaryNew)


            QuaryNew = " CREATE NONCLUSTERED INDEX [IDX_CodProdutos] ON [dbo].[TAB_ProdutosOrigemEmpresa] " &
                      " ( " &
                      " 	[CodProdutos] ASC " &
                      " ) ON [PRIMARY] "
            ListaQuery.Add(QuaryNew)


            ListaQuery.Add("ALTER TABLE TAB_Clientes ADD CodClientesAtividadeFiscal int; ")
            ListaQuery.Add("ALTER TABLE TAB_Clientes ADD OptantePeloSimples int; ")
            ListaQuery.Add("ALTER TABLE TAB_Clientes ADD ContribuinteICMS tinyint; ")
            ListaQuery.Add("ALTER TABLE TAB_Produtos ADD CodProdutosCategoriaFiscal int; ")
            ListaQuery.Add("ALTER TABLE TAB_Empresas ADD AliquotaInterna money; ")
            ListaQuery.Add("ALTER TABLE TAB_PreVendaItens ADD PercentualDescontoRegraPromocao money; ")
            ListaQuery.Add("ALTER TABLE TAB_PreVendaItens ADD ValorDescontoUnitarioRegraPromocao money; ")
            ListaQuery.Add(" ALTER TABLE TAB_NaturezaOperacao ADD HabilitarImpressaoTicketTroca bit; ")
            ListaQuery.Add(" UPDATE TAB_NaturezaOperacao SET HabilitarImpressaoTicketTroca = 0; ")
            ' CodMensagensDocumentos replaces CodICMMensagem in four steps. It is added, filled
            ' with a copy of each rule's CodICMMensagem by the UPDATE that follows, indexed, and
            ' only then is the old column removed, so no value is lost while this order is kept.
            ListaQuery.Add(" ALTER TABLE TAB_RegrasICMS ADD CodMensagensDocumentos int; ")
            ListaQuery.Add(" UPDATE TAB_RegrasICMS SET CodMensagensDocumentos = CodICMMensagem; ")

            QuaryNew = " CREATE NONCLUSTERED INDEX [IDX_TAB_MensagensDocumentos] ON [dbo].[TAB_RegrasICMS] " &
                      " ( " &
                      " 	[CodMensagensDocumentos] ASC " &
                      " ) ON [PRIMARY] "
            ListaQuery.Add(QuaryNew)

            ' SQL Server refuses to drop a column that an index still uses. FK_TAB_ICMMensagem
            ' therefore has to be dropped before CodICMMensagem is dropped in the next entry.
            ListaQuery.Add(" DROP INDEX FK_TAB_ICMMensagem ON TAB_RegrasICMS; ")
            ListaQuery.Add(" ALTER TABLE TAB_RegrasICMS DROP COLUMN CodICMMensagem; ")

            ' DescontoValorGeral is added and then set to 0 in every existing sale rather than
            ' left NULL. Sales inserted later get NULL unless the insert supplies a value.
            ListaQuery.Add(" ALTER TABLE TAB_Prevenda ADD DescontoValorGeral money; ")
            ListaQuery.Add(" UPDATE TAB_PreVenda Set DescontoValorGeral = 0; ")

            ListaQuery.Add(" ALTER TABLE TAB_ConfiguradorGeral ADD ImprimirMarcacaoProdutoValorMenorTabelaPreco bit; ")
            ListaQuery.Add(" UPDATE TAB_ConfiguradorGeral SET ImprimirMarcacaoProdutoValorMenorTabelaPreco = 0; ")
            ListaQuery.Add(" ALTER TABLE TAB_PreVendaItens ADD PrecoTabela decimal(19,4); ")

            ListaQuery.Add("ALTER TABLE TAB_BandeirasCartao ADD [CodClientes] [int] NULL; ")

            QuaryNew = " CREATE NONCLUSTERED INDEX [FK_TAB_Clientes] ON [dbo].[TAB_BandeirasCartao] " &
                      " ( " &
                      "	[CodClientes] ASC " &
                      " ) ON [PRIMARY] "
            ListaQuery.Add(QuaryNew)

            ' The user, configuration and later flag columns in this stretch follow the same
            ' pattern: a nullable ADD, then an UPDATE that gives rows present at that moment a
            ' fixed starting value of 0 or 1.
            ListaQuery.Add(" ALTER TABLE TAB_Usuarios ADD CodFuncionariosAuxiliar int; ")
            ListaQuery.Add(" UPDATE TAB_Usuarios set CodFuncionariosAuxiliar = 0; ")
            ListaQuery.Add(" ALTER TABLE TAB_ConfiguradorGeral ADD SolicitarVendedorAuxiliar bit; ")
            ListaQuery.Add(" UPDATE TAB_ConfiguradorGeral set SolicitarVendedorAuxiliar = 0; ")

            ListaQuery.Add(" ALTER TABLE TAB_Clientes ADD ValorFrete money NULL; ")

            ' Checks sys.columns for CodFuncionariosAuxiliar on dbo.TAB_PreVenda first. If the
            ' column is already there the ALTER is skipped instead of failing with a
            ' duplicate-column error.
            QuaryNew = " IF NOT EXISTS(SELECT * FROM sys.columns WHERE object_id = object_id('dbo.TAB_PreVenda') AND NAME ='CodFuncionariosAuxiliar') " &
                       " BEGIN " &
                       " ALTER TABLE TAB_PreVenda ADD CodFuncionariosAuxiliar int;  " &
                       " END "
            ListaQuery.Add(QuaryNew)

            ListaQuery.Add(" ALTER TABLE TAB_ConfiguradorGeral ADD HabilitarControleFechamentoCaixaCego bit; ")

            ' The string is built in two steps. The first part ends with a comma after the last
            ' column, which lets the appended CONSTRAINT clause act as a table-level primary key.
            ' BloquearCancelamentoNotas and
            ' PermiteExcluirFormasPagamentoPendentesTefAutorizadaSemCancelarTransacao are added to
            ' this table in later entries.
            QuaryNew = " CREATE TABLE [dbo].[TAB_UsuariosPermissoes](" &
                        " 	[Cod] [int] NOT NULL," &
                        " 	[CodUsuarios] [int] NULL," &
                        " 	[CodUsuariosGrupos] [int] NULL," &
                        " 	[UsarControleFechamentoCaixa] [tinyint]," &
                        " 	[UsarControleFechamentoCaixaPDVOffline] [bit]," &
                        " 	[PermiteRealizarConferenciaCaixaCego] [bit]," &
                        " 	[PermiteRealizarImpressaoAposLancamentoCaixaCego] [bit]," &
                        " 	[BloquearIndicadoresCadastroClientes] [tinyint]," &
                        " 	[PermiteVisualizarRegistrosFuncionarios] [tinyint],"

            QuaryNew = QuaryNew & " CONSTRAINT [PK_TAB_UsuariosPermissoes] PRIMARY KEY CLUSTERED " &
                       " ( " &
                       " 	[Cod] ASC " &
                       " )) ON [PRIMARY] "
            ListaQuery.Add(QuaryNew)

            QuaryNew = " CREATE NONCLUSTERED INDEX [IDX_CodUsuarios] ON [dbo].[TAB_UsuariosPermissoes] " &
                       " ( " &
                       " 	[CodUsuarios] ASC " &
                       " ) ON [PRIMARY] "
            ListaQuery.Add(QuaryNew)

            QuaryNew = " CREATE NONCLUSTERED INDEX [IDX_CodUsuariosGrupos] ON [dbo].[TAB_UsuariosPermissoes] " &
                       " ( " &
                       " 	[CodUsuariosGrupos] ASC " &
                       " ) ON [PRIMARY] "
            ListaQuery.Add(QuaryNew)

            QuaryNew = " CREATE TABLE [dbo].[TAB_UsuariosGruposUsuarios](" &
                       " 	[Cod] [int] NOT NULL," &
                       " 	[CodUsuariosGrupos] [int] NOT NULL," &
                       " 	[CodUsuarios] [int] NOT NULL," &
                       " CONSTRAINT [PK_TAB_UsuariosGruposUsuarios] PRIMARY KEY CLUSTERED " &
                       " ( " &
                       " 	[Cod] ASC " &
                       " )) ON [PRIMARY] "
            ListaQuery.Add(QuaryNew)

            QuaryNew = " CREATE NONCLUSTERED INDEX [IDX_CodUsuariosGrupos] ON [dbo].[TAB_UsuariosGruposUsuarios] " &
                       " ( " &
                       " 	[CodUsuariosGrupos] ASC " &
                       " ) ON [PRIMARY] "
            ListaQuery.Add(QuaryNew)

            QuaryNew = " CREATE NONCLUSTERED INDEX [IDX_CodUsuarios] ON [dbo].[TAB_UsuariosGruposUsuarios] " &
                       " ( " &
                       " 	[CodUsuarios] ASC " &
                       " ) ON [PRIMARY] "
            ListaQuery.Add(QuaryNew)

            ' Ativo is added and set to 1 for every user present at that moment.
            ListaQuery.Add(" ALTER TABLE TAB_Usuarios ADD Ativo bit; ")
            ListaQuery.Add(" UPDATE TAB_Usuarios Set Ativo = 1; ")
            ' IDGuid defaults to NEWID(), so each inserted row gets a fresh GUID when the insert
            ' leaves it out. IntegradoAbertura and IntegradoFechamento are NOT NULL with no
            ' default, so every insert must supply them. The += lines extend this same string,
            ' each piece ending in a comma so the column list stays valid.
            QuaryNew = " CREATE TABLE [dbo].[TAB_FinanceiroBancosCaixaFechamento](" &
                       " 	[Cod] [int] IDENTITY(1,1) NOT NULL," &
                       "    [IDGuid] [uniqueidentifier] NOT NULL DEFAULT NEWID()," &
                       " 	[CodEmpresas] [int] NOT NULL," &
                       " 	[CodBancos] [int] NOT NULL," &
                       " 	[DataAbertura] [date] NOT NULL," &
                       " 	[HoraAbertura] [varchar](5) NOT NULL," &
                       " 	[DataFechamento] [date] NULL," &
                       " 	[HoraFechamento] [varchar](5) NULL," &
                       " 	[CodUsuariosCriacao] [int] NOT NULL," &
                       " 	[DataCriacao] [datetime] NOT NULL," &
                       " 	[Status] [int] NOT NULL,"
            QuaryNew += "    [IntegradoAbertura] [bit] NOT NULL, "
            QuaryNew += "    [IntegradoFechamento] [bit] NOT NULL, "
            QuaryNew += "    [CodSincCaixaFechamentoERP] [int] NULL, "
            QuaryNew += "  CONSTRAINT [PK_TAB_FinanceiroBancosCaixaFechamento] PRIMARY KEY CLUSTERED" &
                        " (" &
                        " 	[Cod] ASC" &
                        " )) ON [PRIMARY]"
            ListaQuery.Add(QuaryNew)

            QuaryNew = " CREATE NONCLUSTERED INDEX [IDX_CodEmpresas] ON [dbo].[TAB_FinanceiroBancosCaixaFechamento] " &
                       " ( " &
                       "	CodEmpresas ASC " &
                       " ) ON [PRIMARY] "
            ListaQuery.Add(QuaryNew)

            QuaryNew = " CREATE NONCLUSTERED INDEX [IDX_CodBancos] ON [dbo].[TAB_FinanceiroBancosCaixaFechamento] " &
                       " ( " &
                       "	CodBancos ASC " &
                       " ) ON [PRIMARY] "
            ListaQuery.Add(QuaryNew)

            QuaryNew = " CREATE NONCLUSTERED INDEX [IDX_CodUsuariosCriacao] ON [dbo].[TAB_FinanceiroBancosCaixaFechamento] " &
                       " ( " &
                       "	CodUsuariosCriacao ASC " &
                       " ) ON [PRIMARY] "

            ListaQuery.Add(QuaryNew)
            QuaryNew = " CREATE NONCLUSTERED INDEX [IDX_CodSincCaixaFechamentoERP] ON [dbo].[TAB_FinanceiroBancosCaixaFechamento] " &
                       " ( " &
                       "	CodSincCaixaFechamentoERP ASC " &
                       " ) ON [PRIMARY] "

            ListaQuery.Add(QuaryNew)

            ' Valor is decimal(15,2), up to 9,999,999,999,999.99. Observacao is NOT NULL, so an
            ' insert must pass some text even when there is no remark. Rows reach their closing
            ' record through CodFinanceiroBancosCaixaFechamento, indexed below.
            QuaryNew = " CREATE TABLE [dbo].[TAB_FinanceiroBancosCaixaFechamentoLancamento](" &
                       " 	[Cod] [int] IDENTITY(1,1) NOT NULL," &
                       " 	[CodFinanceiroBancosCaixaFechamento] [int] NOT NULL," &
                       "    [IDGuid] [uniqueidentifier] NOT NULL DEFAULT NEWID()," &
                       " 	[Data] [date] NOT NULL," &
                       " 	[Hora] [varchar](5) NOT NULL," &
                       " 	[Valor] [decimal](15, 2) NOT NULL," &
                       " 	[Observacao] [varchar](100) NOT NULL," &
                       " 	[TipoSangriaSuprimento] [bit] NULL," &
                       " 	[TipoLancamento] [tinyint] NULL,"
            QuaryNew += "    [Integrado] [bit] NOT NULL, "
            QuaryNew += "  CONSTRAINT [PK_TAB_FinanceiroBancosCaixaFechamentoLancamento] PRIMARY KEY CLUSTERED" &
                        " (" &
                        " 	[Cod] ASC" &
                        " )) ON [PRIMARY]"
            ListaQuery.Add(QuaryNew)

            QuaryNew = " CREATE NONCLUSTERED INDEX [IDX_CodFinanceiroBancosCaixaFechamento] ON [dbo].[TAB_FinanceiroBancosCaixaFechamentoLancamento] " &
                       " ( " &
                       "	CodFinanceiroBancosCaixaFechamento ASC " &
                       " ) ON [PRIMARY] "
            ListaQuery.Add(QuaryNew)

            ListaQuery.Add(" ALTER TABLE TAB_Bancos ADD ControlarFechamentoCaixa bit; ")
            ListaQuery.Add(" ALTER TABLE TAB_Bancos ADD CodEmpresas int; ")

            QuaryNew = " CREATE TABLE [dbo].[TAB_BancosEmpresas](" &
                       " 	[Cod] [int] NOT NULL," &
                       " 	[CodBancos] [int] NULL," &
                       " 	[CodEmpresas] [int] NULL," &
                       " CONSTRAINT [PK_TAB_BancosEmpresas] PRIMARY KEY CLUSTERED " &
                       " ( " &
                       " 	[Cod] ASC " &
                       " )) ON [PRIMARY] "
            ListaQuery.Add(QuaryNew)


            QuaryNew = " CREATE NONCLUSTERED INDEX [IDX_CodBancos] ON [dbo].[TAB_BancosEmpresas] " &
                       " ( " &
                       " 	[CodBancos] ASC " &
                       " ) ON [PRIMARY] "
            ListaQuery.Add(QuaryNew)

            QuaryNew = " CREATE NONCLUSTERED INDEX [IDX_CodEmpresas] ON [dbo].[TAB_BancosEmpresas] " &
                      " ( " &
                      " 	[CodEmpresas] ASC " &
                      " ) ON [PRIMARY] "
            ListaQuery.Add(QuaryNew)

            ' Each payment-type amount is NOT NULL decimal(15,2) with no default, so an insert
            ' must supply all six values, zeros included.
            QuaryNew = " CREATE TABLE [dbo].[TAB_FinanceiroBancosCaixaCego](" &
                       " 	[Cod] [int] IDENTITY(1,1) NOT NULL," &
                       " 	[CodFinanceiroBancosCaixaFechamento] [int] NOT NULL," &
                       "    [IDGuid] [uniqueidentifier] NOT NULL DEFAULT NEWID()," &
                       " 	[CodUsuarios] [int] NOT NULL," &
                       " 	[CodBancos] [int] NOT NULL," &
                       " 	[CodEmpresas] [int] NOT NULL," &
                       " 	[ValorDinheiro] [decimal](15, 2) NOT NULL," &
                       " 	[ValorCheque] [decimal](15, 2) NOT NULL," &
                       " 	[ValorCartaoCredito] [decimal](15, 2) NOT NULL," &
                       " 	[ValorCartaoDebito] [decimal](15, 2) NOT NULL," &
                       " 	[ValorAPrazo] [decimal](15, 2) NOT NULL," &
                       " 	[ValorPix] [decimal](15, 2) NOT NULL,"
            QuaryNew += "    [Integrado] [bit] NOT NULL, "
            QuaryNew += "  CONSTRAINT [PK_TAB_FinanceiroBancosCaixaCego] PRIMARY KEY CLUSTERED " &
                        " ( " &
                        " 	[Cod] ASC " &
                        " )) ON [PRIMARY] "
            ListaQuery.Add(QuaryNew)


            QuaryNew = " CREATE NONCLUSTERED INDEX [IDX_CodUsuarios] ON [dbo].[TAB_FinanceiroBancosCaixaCego] " &
                       " ( " &
                       " 	[CodUsuarios] ASC " &
                       " ) ON [PRIMARY] "
            ListaQuery.Add(QuaryNew)

            QuaryNew = " CREATE NONCLUSTERED INDEX [IDX_CodFinanceiroBancosCaixaFechamento] ON [dbo].[TAB_FinanceiroBancosCaixaCego] " &
                       " ( " &
                       " 	[CodFinanceiroBancosCaixaFechamento] ASC " &
                       " ) ON [PRIMARY] "
            ListaQuery.Add(QuaryNew)

            QuaryNew = " CREATE NONCLUSTERED INDEX [IDX_CodBancos] ON [dbo].[TAB_FinanceiroBancosCaixaCego] " &
                       " ( " &
                       " 	[CodBancos] ASC " &
                       " ) ON [PRIMARY] "
            ListaQuery.Add(QuaryNew)

            QuaryNew = " CREATE NONCLUSTERED INDEX [IDX_CodEmpresas] ON [dbo].[TAB_FinanceiroBancosCaixaCego] " &
                      " ( " &
                      " 	[CodEmpresas] ASC " &
                      " ) ON [PRIMARY] "
            ListaQuery.Add(QuaryNew)


            ListaQuery.Add(" ALTER TABLE TAB_Usuarios ADD Descricao varchar(100); ")
            ListaQuery.Add(" ALTER TABLE TAB_ConfiguradorGeral Add NumeroViasSangria int; ")
            ' CodFinanceiroBancosCaixaFechamento is added to TAB_PreVenda here and indexed in the
            ' next entry, which would fail if placed before this ADD.
            ListaQuery.Add(" ALTER TABLE TAB_PreVenda Add CodFinanceiroBancosCaixaFechamento int; ")

            QuaryNew = " CREATE NONCLUSTERED INDEX [IDX_CodFinanceiroBancosCaixaFechamento] ON [dbo].[TAB_PreVenda] " &
                       " ( " &
                       "	CodFinanceiroBancosCaixaFechamento ASC " &
                       " ) ON [PRIMARY] "
            ListaQuery.Add(QuaryNew)

            QuaryNew = " CREATE TABLE [dbo].[TAB_UsuariosBancos](" &
                       " 	[Cod] [int] IDENTITY(1,1) NOT NULL," &
                       " 	[CodUsuarios] [int] NOT NULL," &
                       " 	[CodBancos] [int] NOT NULL," &
                       " CONSTRAINT [PK_TAB_UsuariosBancos] PRIMARY KEY CLUSTERED " &
                       " ( " &
                       " 	[Cod] ASC " &
                       " )) ON [PRIMARY] "
            ListaQuery.Add(QuaryNew)

            QuaryNew = " CREATE NONCLUSTERED INDEX [IDX_CodUsuarios] ON [dbo].[TAB_UsuariosBancos] " &
                       " ( " &
                       " 	[CodUsuarios] ASC " &
                       " ) ON [PRIMARY] "
            ListaQuery.Add(QuaryNew)

            QuaryNew = " CREATE NONCLUSTERED INDEX [IDX_CodBancos] ON [dbo].[TAB_UsuariosBancos] " &
                       " ( " &
                       " 	[CodBancos] ASC " &
                       " ) ON [PRIMARY] "
            ListaQuery.Add(QuaryNew)

            ' After this rename, any query or entry that names TAB_PreVenda.Atualizado fails; the
            ' data now lives under Integrado.
            ListaQuery.Add("sp_rename 'TAB_PreVenda.Atualizado', 'Integrado', 'COLUMN'; ")

            ' These two link tables carry no ON [PRIMARY] clause, so SQL Server places them on the
            ' database's default filegroup. Their Cod is supplied by the inserter.
            QuaryNew = "CREATE TABLE [dbo].[TAB_UsuariosFuncionarios]( " &
                        "    [Cod] [int] NOT NULL," &
                        " 	[CodUsuarios] [int] NOT NULL," &
                        " 	[CodFuncionarios] [int] NOT NULL," &
                        "  CONSTRAINT [PK_TAB_UsuariosFuncionarios] PRIMARY KEY CLUSTERED" &
                        "(" &
                        "	[Cod] ASC" &
                        "))"
            ListaQuery.Add(QuaryNew)

            QuaryNew = "CREATE TABLE [dbo].[TAB_ClientesFuncionarios]( " &
                        "    [Cod] [int] NOT NULL," &
                        " 	[CodClientes] [int]," &
                        " 	[CodFuncionarios] [int]," &
                        "  CONSTRAINT [PK_TAB_ClientesFuncionarios] PRIMARY KEY CLUSTERED" &
                        "(" &
                        "	[Cod] ASC" &
                        "))"
            ListaQuery.Add(QuaryNew)

            QuaryNew = " ALTER TABLE TAB_ConfiguradorGeral ADD MostrarSomenteClientesVendedor tinyint NULL; "
            ListaQuery.Add(QuaryNew)

            QuaryNew = " ALTER TABLE TAB_Clientes ADD CodVendedores int NULL; "
            ListaQuery.Add(QuaryNew)

            ListaQuery.Add(" ALTER TABLE TAB_RegrasPromocoes ADD ConsiderarRegraPorProduto bit; ")

            ' TipoTransacaoPermitida and StatusTransacaoTef below are added and then set to fixed
            ' starting values (1 and 0) for every existing row.
            ListaQuery.Add(" ALTER TABLE TAB_BandeirasCartao ADD TipoTransacaoPermitida [tinyint]; ")
            ListaQuery.Add(" UPDATE TAB_BandeirasCartao SET TipoTransacaoPermitida = 1; ")

            ListaQuery.Add(" ALTER TABLE TAB_PreVendaTitulos ADD StatusTransacaoTef [tinyint]; ")
            ListaQuery.Add(" UPDATE TAB_PreVendaTitulos SET StatusTransacaoTef = 0; ")

            ListaQuery.Add(" ALTER TABLE TAB_UsuariosPermissoes ADD BloquearCancelamentoNotas [bit]; ")
            ListaQuery.Add(" UPDATE TAB_UsuariosPermissoes SET BloquearCancelamentoNotas = 0; ")

            QuaryNew = " CREATE TABLE [dbo].[TAB_NotasCanceladas](" &
                         " 	[Cod] [int] IDENTITY(1,1) NOT NULL," &
                         " 	[CodPreVenda] [int] NOT NULL," &
                         " 	[CodUsuariosCriacao] [int] NOT NULL," &
                         " 	[Motivo] [varchar](200) NOT NULL," &
                         " 	[Integrado] [bit] NOT NULL "
            QuaryNew += "  CONSTRAINT [PK_TAB_NotasCanceladas] PRIMARY KEY CLUSTERED " &
                        " ( " &
                        " 	[Cod] ASC " &
                        " )) ON [PRIMARY] "
            ListaQuery.Add(QuaryNew)

            QuaryNew = " CREATE NONCLUSTERED INDEX [IDX_CodPreVenda] ON [dbo].[TAB_NotasCanceladas] " &
                       " ( " &
                       " 	[CodPreVenda] ASC " &
                       " ) ON [PRIMARY] "
            ListaQuery.Add(QuaryNew)

            QuaryNew = " CREATE NONCLUSTERED INDEX [IDX_CodUsuariosCriacao] ON [dbo].[TAB_NotasCanceladas] " &
                       " ( " &
                       " 	[CodUsuariosCriacao] ASC " &
                       " ) ON [PRIMARY] "
            ListaQuery.Add(QuaryNew)

            ListaQuery.Add(" ALTER TABLE TAB_PreVenda ADD Denegada [bit]; ")

            ' isnull turns a NULL protocol into an empty string, so only sales with a non-empty
            ' NFeProtocoloCancelamento are given status 2. A sale whose protocol is NULL or '' is
            ' left unchanged.
            ListaQuery.Add(" UPDATE TAB_PreVenda SET status = 2 WHERE isnull(NFeProtocoloCancelamento, '') != ''; ")
            ListaQuery.Add(" ALTER TABLE TAB_PreVenda ADD NFeXmlCancelamento [varchar](max); ")

            ListaQuery.Add(" ALTER TABLE TAB_ConfiguradorGeral ADD NaoImprimirDescontosProdutosDanfeNfce bit null; ")
            ListaQuery.Add(" UPDATE TAB_ConfiguradorGeral set NaoImprimirDescontosProdutosDanfeNfce = 0; ")


            QuaryNew = " CREATE TABLE [dbo].[TAB_RegrasICMSNCM]( " &
                       " [Cod] [int] NOT NULL, " &
                       " [CodRegrasICMS] [int] NULL, " &
                       " [NCM] [varchar](8) NULL, " &
                       " CONSTRAINT [PK_TAB_RegrasICMSNCM] PRIMARY KEY CLUSTERED " &
                       " ( " &
                       " [Cod] ASC " &
                       " )) ON [PRIMARY] " &
                       " "
            ListaQuery.Add(QuaryNew)

            QuaryNew = " CREATE NONCLUSTERED INDEX [IDX_CodRegrasICMS] ON [dbo].[TAB_RegrasICMSNCM] " &
                       " ( " &
                       " [CodRegrasICMS] ASC " &
                       " ) ON [PRIMARY] "
            ListaQuery.Add(QuaryNew)

            ListaQuery.Add(" ALTER TABLE TAB_BandeirasCartaoTaxasCredito ADD DiasRecebimentoCreditoFaixaParcela int null; ")
            ListaQuery.Add(" ALTER TABLE TAB_BandeirasCartao ADD CodEmpresas int null; ")
            ListaQuery.Add(" ALTER TABLE TAB_Produtos ADD CodProdutosMarcas int null; ")
            ListaQuery.Add(" ALTER TABLE TAB_RegrasPromocoes ADD CodProdutosMarcas int NULL; ")
            ListaQuery.Add(" ALTER TABLE TAB_RegrasPromocoes ADD CodProdutosPrecosTipos int NULL; ")

            ListaQuery.Add(" ALTER TABLE TAB_NaturezaOperacao ADD NaoEnviarEmail bit; ")
            ListaQuery.Add(" UPDATE TAB_NaturezaOperacao SET NaoEnviarEmail = 0; ")
            ListaQuery.Add(" ALTER TABLE TAB_NaturezaOperacao ADD Mensagem Varchar(800); ")


            ' The primary key is named PK_TAB_DispositivosPOSGerenciador, not after the table.
            ' Primary key names must be unique in the schema, and any later drop of this key must
            ' use that name.
            QuaryNew = " CREATE TABLE [dbo].[TAB_GerenciadoresComunicacaoWebImpressoras] ( " &
                       " [Cod] [int] NOT NULL, " &
                       " [CodImpressoras] [int] NOT NULL, " &
                       " [CodUsuarios] [int] NOT NULL, " &
                       " [DescricaoDispositivo] varchar(50) NOT NULL, " &
                       " [NomeGrupo] varchar(50) NOT NULL, " &
                       " [NumeroSerial] varchar(20) NOT NULL, " &
                       " [SecretKey] varchar(50) NOT NULL, " &
                       " [Tipo] TINYINT NOT NULL, " &
                       " [TipoPOS] TINYINT NOT NULL, " &
                       " CONSTRAINT [PK_TAB_DispositivosPOSGerenciador] PRIMARY KEY CLUSTERED " &
                       " ( " &
                       " [Cod] ASC " &
                       " )) ON [PRIMARY] " &
                       " "
            ListaQuery.Add(QuaryNew)

            ListaQuery.Add(" ALTER TABLE TAB_BandeirasCartao ADD UtilizaPos bit ")


            ListaQuery.Add(" ALTER TABLE TAB_ConfiguradorGeral ADD TrocarCodigoProdutoPelaReferencia bit; ")
            ListaQuery.Add(" UPDATE TAB_ConfiguradorGeral SET TrocarCodigoProdutoPelaReferencia = 0; ")

            ListaQuery.Add(" ALTER TABLE TAB_RegrasICMS ALTER COLUMN Regiao Varchar(max); ")
            ListaQuery.Add("ALTER TABLE TAB_UsuariosFuncionarios ADD CodUsuariosGrupos int;")
            ' Making CodUsuarios nullable lets a row be stored without a user code, such as one
            ' that fills only the CodUsuariosGrupos column added just above. The same two steps
            ' are repeated for TAB_UsuariosBancos below.
            ListaQuery.Add("ALTER TABLE TAB_UsuariosFuncionarios ALTER COLUMN CodUsuarios int NULL;")
            QuaryNew = " CREATE NONCLUSTERED INDEX [IDX_CodCodUsuariosGrupos] ON [dbo].[TAB_UsuariosFuncionarios] " &
                      " ( " &
                      " [CodUsuariosGrupos] " &
                      " ) "

            ListaQuery.Add(QuaryNew)

            ListaQuery.Add("ALTER TABLE TAB_UsuariosBancos ADD CodUsuariosGrupos int;")
            ListaQuery.Add("ALTER TABLE TAB_UsuariosBancos ALTER COLUMN CodUsuarios int NULL;")
            QuaryNew = " CREATE NONCLUSTERED INDEX [IDX_CodCodUsuariosGrupos] ON [dbo].[TAB_UsuariosBancos] " &
                      " ( " &
                      " [CodUsuariosGrupos] " &
                      " ) "

            ListaQuery.Add(QuaryNew)

            ListaQuery.Add(" ALTER TABLE TAB_RegrasICMSNCM ADD CEST VARCHAR(7) NULL; ")
            ListaQuery.Add(" ALTER TABLE TAB_BandeirasCartao ADD NaoConsiderarDiasUteisGerarParcelas bit NULL; ")
            ' Turns a stored PrazoMaximo of 0 into NULL. A rule with PrazoMaximo 30 keeps it, and
            ' one with 0 ends up with no value.
            ListaQuery.Add(" UPDATE TAB_RegrasPromocoes SET PrazoMaximo = NULL WHERE PrazoMaximo = 0; ")
            ListaQuery.Add(" ALTER TABLE TAB_BandeirasCartao ADD TipoPos int ")
            ListaQuery.Add(" ALTER TABLE TAB_GerenciadoresComunicacaoWebImpressoras ADD PDVTokenVeroBanrisul VARCHAR(20) ")
            ListaQuery.Add(" ALTER TABLE TAB_GerenciadoresComunicacaoWebImpressoras ADD DeviceTokenVeroBanrisul VARCHAR(20) ")
            ListaQuery.Add(" ALTER TABLE TAB_GerenciadoresComunicacaoWebImpressoras ADD MerchantDocumentNumber VARCHAR(14) ")
            ' The order is required because SQL Server cannot make a column NOT NULL while any row
            ' holds NULL. A new nullable column starts as NULL in every row, so the UPDATE to 1
            ' must come between the ADD and the ALTER.
            ListaQuery.Add(" ALTER TABLE TAB_GerenciadoresComunicacaoWebImpressoras ADD TipoParcelamento INT NULL ")
            ListaQuery.Add(" UPDATE TAB_GerenciadoresComunicacaoWebImpressoras SET TipoParcelamento = 1 ")
            ListaQuery.Add(" ALTER TABLE TAB_GerenciadoresComunicacaoWebImpressoras ALTER COLUMN TipoParcelamento INT NOT NULL ")


            ListaQuery.Add(" ALTER TABLE TAB_PreVendaTitulos ADD IDTransacaoPix VARCHAR(100) ")
            ListaQuery.Add(" ALTER TABLE TAB_PreVendaTitulos ADD TransacaoPOS BIT NULL ")

            ListaQuery.Add(" ALTER TABLE TAB_ConfiguradorGeral ADD BloquearNotasFormasPagamentoDiferente bit; ")
            ListaQuery.Add(" ALTER TABLE TAB_PreVendaTitulos ADD IDTransacaoCartao varchar(20); ")
            ' The card-data columns move in a set order. IDTransacaoCartao copies IDCartao before
            ' IDCartao is dropped, and NSUCartao is then copied from IDTransacaoCartao, the only
            ' place those values still live. CodigoFinalizacaoTransacaoCartao receives
            ' CodigoTransacaoCartao before that column is dropped. Source and target widths match
            ' (20 and 30), so nothing is truncated.
            ListaQuery.Add(" UPDATE TAB_PreVendaTitulos SET IDTransacaoCartao = IDCartao; ")
            ListaQuery.Add(" ALTER TABLE TAB_PreVendaTitulos DROP COLUMN IDCartao; ")
            ListaQuery.Add(" ALTER TABLE TAB_PreVendaTitulos ADD NSUCartao varchar(20); ")
            ListaQuery.Add(" UPDATE TAB_PreVendaTitulos SET NSUCartao = IDTransacaoCartao; ")
            ListaQuery.Add(" ALTER TABLE TAB_PreVendaTitulos ADD CodigoFinalizacaoTransacaoCartao varchar(30); ")
            ListaQuery.Add(" UPDATE TAB_PreVendaTitulos SET CodigoFinalizacaoTransacaoCartao = CodigoTransacaoCartao; ")
            ListaQuery.Add(" ALTER TABLE TAB_PreVendaTitulos DROP COLUMN CodigoTransacaoCartao; ")
            ListaQuery.Add(" ALTER TABLE TAB_ConfiguradorGeral ADD SomentePermitirTabelaPrecosPadraoCliente bit null ")


            ' Cod is IDENTITY(1,1), so inserts leave it out. CodCondicoes is required while
            ' CodUsuarios may be NULL.
            QuaryNew = " CREATE TABLE [dbo].[TAB_UsuariosCondicoes]( " &
                       " 	[Cod] [int] IDENTITY(1,1) NOT NULL, " &
                       " 	[CodCondicoes] [int] NOT NULL, " &
                       " 	[CodUsuarios] [int] NULL " &
                       " CONSTRAINT [PK_TAB_UsuariosCondicoes] PRIMARY KEY CLUSTERED " &
                       " ( " &
                       "	[Cod] ASC " &
                       " )) "
            ListaQuery.Add(QuaryNew)

            QuaryNew = " CREATE NONCLUSTERED INDEX [IDX_CodCondicoes] ON [dbo].[TAB_UsuariosCondicoes] " &
                       " ( " &
                       " [CodCondicoes] " &
                       " ) "
            ListaQuery.Add(QuaryNew)

            QuaryNew = " CREATE NONCLUSTERED INDEX [IDX_CodUsuarios] ON [dbo].[TAB_UsuariosCondicoes] " &
                       " ( " &
                       " [CodUsuarios] " &
                       " ) "

            ListaQuery.Add(QuaryNew)
            ' BIT NOT NULL DEFAULT 0 writes 0 into every permission row that already exists, so no
            ' row is left NULL.
            ListaQuery.Add(" ALTER TABLE TAB_UsuariosPermissoes ADD PermiteExcluirFormasPagamentoPendentesTefAutorizadaSemCancelarTransacao BIT NOT NULL DEFAULT 0; ")


            ' These three columns are added with identical types to TAB_RegrasICMS here and to
            ' TAB_PreVendaItens below. PercentualCreditoPresumido is decimal(5,2), up to 999.99.
            ListaQuery.Add("ALTER TABLE TAB_RegrasICMS ADD CodigoCreditoPresumido varchar(8); ")
            ListaQuery.Add("ALTER TABLE TAB_RegrasICMS ADD PercentualCreditoPresumido Decimal (5,2); ")
            ListaQuery.Add("ALTER TABLE TAB_RegrasICMS ADD CodigoBeneficioFiscalReducaoBaseCalculo varchar(8); ")


            ListaQuery.Add(" ALTER TABLE TAB_PreVendaItens ADD CodigoCreditoPresumido varchar(8); ")
            ListaQuery.Add(" ALTER TABLE TAB_PreVendaItens ADD PercentualCreditoPresumido Decimal (5,2); ")
            ListaQuery.Add(" ALTER TABLE TAB_PreVendaItens ADD CodigoBeneficioFiscalReducaoBaseCalculo varchar(8); ")

            ' Restates TipoParcelamento as INT without the NOT NULL set a few entries above. The
            ' values written by the earlier UPDATE stay in place.
            ListaQuery.Add(" ALTER TABLE TAB_GerenciadoresComunicacaoWebImpressoras ALTER COLUMN TipoParcelamento INT ")

            ' FormaPIX is nullable with a default of 0. SQL Server applies that default only to
            ' rows inserted later, so existing brands hold NULL unless the UPDATE below sets them
            ' to 1.
            ListaQuery.Add(" ALTER TABLE TAB_BandeirasCartao ADD FormaPIX bit CONSTRAINT DF_TAB_BandeirasCartao_FormaPIX DEFAULT 0 ")

            ' UPPER makes the match ignore case. IdentificacaoTEF matches on PIX anywhere, but
            ' Descricao matches only on PIX as a separate word: 'Cartao pix' matches the '% PIX'
            ' pattern, while 'PIXEL' matches none. Any brand with TipoIntegrador = 1 is marked as
            ' well.
            QuaryNew = " UPDATE TAB_BandeirasCartao " &
                       " SET FormaPIX = 1 " &
                       " WHERE UPPER(IdentificacaoTEF) LIKE '%PIX%' " &
                       "    OR UPPER(Descricao) LIKE '% PIX' " &
                       "    OR UPPER(Descricao) LIKE 'PIX %' " &
                       "    OR UPPER(Descricao) LIKE '% PIX %' " &
                       "    OR UPPER(Descricao) = 'PIX' " &
                       "    OR TipoIntegrador = 1 "
            ListaQuery.Add(QuaryNew)

            ListaQuery.Add(" ALTER TABLE TAB_ProdutosLotesDetalhes ADD Fabricacao DATETIME; ")
            ListaQuery.Add(" ALTER TABLE TAB_ProdutosGrupos ADD PermitirEstoqueNegativo bit; ")
            ListaQuery.Add(" ALTER TABLE TAB_ConfiguradorNumeracoes ALTER COLUMN Numero BIGINT; ")

            ListaQuery.Add(" ALTER TABLE TAB_Produtos ADD KitProdutos bit null; ")

            ' TAB_ProdutosKit lists the component products of a parent product, each with a
            ' decimal(19,4) quantity. Both product columns get an index and a foreign key below,
            ' so a kit row can only name products that exist in TAB_Produtos.
            QuaryNew = " CREATE TABLE [dbo].TAB_ProdutosKit (  " &
                       "    [Cod] [int] NOT NULL, " &
                       "    [CodProdutosPai] [int] NOT NULL, " &
                       "    [CodProdutos] [int] NOT NULL, " &
                       "    [Quantidade] [Decimal](19,4) NOT NULL, " &
                       "    CONSTRAINT [PK_TAB_ProdutosKit] PRIMARY KEY CLUSTERED  " &
                       " ( " &
                       "    [Cod] ASC " &
                       " )); "
            ListaQuery.Add(QuaryNew)

            QuaryNew = " CREATE NONCLUSTERED INDEX [IDX_CodProdutosPai] ON [dbo].[TAB_ProdutosKit] " &
                       " ( " &
                       "    [CodProdutosPai] ASC " &
                       " ) "
            ListaQuery.Add(QuaryNew)

            ' WITH CHECK validates existing rows against the new foreign key. The table was just
            ' created and is empty, so this always passes. The referenced TAB_Produtos.Cod must
            ' carry a primary key or unique constraint for the statement to succeed.
            QuaryNew = " ALTER TABLE [dbo].[TAB_ProdutosKit] " &
                       "    WITH CHECK ADD CONSTRAINT [FK_TAB_ProdutosKit_TAB_Produtos_CodProdutosPai] " &
                       "    FOREIGN KEY([CodProdutosPai]) " &
                       " 	REFERENCES [dbo].[TAB_Produtos] ([Cod]) "
            ListaQuery.Add(QuaryNew)

            ' CHECK CONSTRAINT keeps the foreign key enabled and trusted. With it in place,
            ' deleting a product still used as a kit parent fails.
            ListaQuery.Add(" ALTER TABLE [dbo].[TAB_ProdutosKit] CHECK CONSTRAINT [FK_TAB_ProdutosKit_TAB_Produtos_CodProdutosPai] ")

            QuaryNew = " CREATE NONCLUSTERED INDEX [IDX_CodProdutos] ON [dbo].[TAB_ProdutosKit] " &
                       " ( " &
                       "    [CodProdutos] ASC " &
                       " ) "
            ListaQuery.Add(QuaryNew)

            QuaryNew = " ALTER TABLE [dbo].[TAB_ProdutosKit] " &
                       "    WITH CHECK ADD CONSTRAINT [FK_TAB_ProdutosKit_TAB_Produtos_CodProdutos] " &
                       "    FOREIGN KEY([CodProdutos]) " &
                       " 	REFERENCES [dbo].[TAB_Produtos] ([Cod]) "
            ListaQuery.Add(QuaryNew)

            ListaQuery.Add(" ALTER TABLE [dbo].[TAB_ProdutosKit] CHECK CONSTRAINT [FK_TAB_ProdutosKit_TAB_Produtos_CodProdutos] ")

            ' Each kit row can have one price per price type. The foreign key below ties
            ' CodProdutosKit to TAB_ProdutosKit.Cod, so this table must be created after that one.
            QuaryNew = " CREATE TABLE [dbo].TAB_ProdutosKitPrecos (  " &
                       "    [Cod] [int] NOT NULL,  " &
                       "    [CodProdutosKit] [int] NOT NULL, " &
                       "    [CodProdutosPrecosTipos] [int] NOT NULL, " &
                       "    [Preco] [Decimal](19,4) NOT NULL, " &
                       "    CONSTRAINT [PK_TAB_ProdutosKitPrecos] PRIMARY KEY CLUSTERED  " &
                       " ( " &
                       "    [Cod] ASC " &
                       " )); "
            ListaQuery.Add(QuaryNew)

            QuaryNew = " CREATE NONCLUSTERED INDEX [IDX_CodProdutosKit] ON [dbo].[TAB_ProdutosKitPrecos] " &
                       " ( " &
                       "    [CodProdutosKit] ASC " &
                       " ) "
            ListaQuery.Add(QuaryNew)

            QuaryNew = " ALTER TABLE [dbo].[TAB_ProdutosKitPrecos] " &
                       "    WITH CHECK ADD CONSTRAINT [FK_TAB_ProdutosKitPrecos_TAB_Produtos_CodProdutosKit] " &
                       "    FOREIGN KEY([CodProdutosKit]) " &
                       " 	REFERENCES [dbo].[TAB_ProdutosKit] ([Cod]) "
            ListaQuery.Add(QuaryNew)

            ListaQuery.Add(" ALTER TABLE [dbo].[TAB_ProdutosKitPrecos] CHECK CONSTRAINT [FK_TAB_ProdutosKitPrecos_TAB_Produtos_CodProdutosKit] ")

            ' CodProdutosMarcas was added to TAB_Produtos and TAB_RegrasPromocoes earlier without
            ' a foreign key. Creating this table later therefore breaks no earlier entry.
            QuaryNew = " CREATE TABLE [dbo].[TAB_ProdutosMarcas] ( " &
                       "    [Cod] [int] NOT NULL,   " &
                       "    [Descricao] [varchar](100) NULL, " &
                       "    CONSTRAINT [PK_TAB_ProdutosMarcas] PRIMARY KEY CLUSTERED " &
                       "    ( " &
                       "        [Cod] ASC " &
                       "    )); "
            ListaQuery.Add(QuaryNew)

            ListaQuery.Add(" ALTER TABLE TAB_Produtos ADD PesoSaco money null; ")
            ListaQuery.Add(" ALTER TABLE TAB_ProdutosPrecos ADD Custo money null; ")
            ' TEFConfirmado is NOT NULL with the named default
            ' DF_TAB_PreVendaTitulos_TEFConfirmado. Every existing payment row gets 0 when the
            ' column is added.
            ListaQuery.Add(" ALTER TABLE TAB_PreVendaTitulos ADD TEFConfirmado BIT NOT NULL CONSTRAINT DF_TAB_PreVendaTitulos_TEFConfirmado DEFAULT 0; ")

            ' All three columns are NOT NULL. The copying entry below meets that by skipping rules
            ' whose CodClientes is NULL or 0.
            QuaryNew = " CREATE TABLE [dbo].[TAB_RegrasICMSClientes](" & _
                       "    [Cod] [int] NOT NULL, " & _
                       " 	[CodRegrasICMS] [int] NOT NULL, " & _
                       " 	[CodClientes] [int] NOT NULL, " & _
                       "    CONSTRAINT [PK_TAB_RegrasICMSClientes] PRIMARY KEY CLUSTERED " & _
                       "    ( " & _
                       " 	    [Cod] ASC " & _
                       "    )) ON [PRIMARY] "
            ListaQuery.Add(QuaryNew)

            QuaryNew = " CREATE NONCLUSTERED INDEX [IDX_CodRegrasICMS] ON [dbo].[TAB_RegrasICMSClientes] " & _
                       " ( " & _
                       " 	[CodRegrasICMS] ASC " & _
                       " ) ON [PRIMARY] "
            ListaQuery.Add(QuaryNew)

            QuaryNew = " CREATE NONCLUSTERED INDEX [IDX_CodClientes] ON [dbo].[TAB_RegrasICMSClientes] " & _
                       " ( " & _
                       " 	[CodClientes] ASC " & _
                       " ) ON [PRIMARY] "
            ListaQuery.Add(QuaryNew)

            ' The index has to be dropped before CodClientes, for the same reason as at 818. The
            ' client links now live in TAB_RegrasICMSClientes, created at 1377.
            ListaQuery.Add(" DROP INDEX FK_TAB_Clientes ON TAB_RegrasICMS; ")
            ' The same step copies each rule's client into TAB_RegrasICMSClientes, the rule's Cod
            ' as the link's Cod, before the column is dropped.
            ListaQuery.Add(" INSERT INTO TAB_RegrasICMSClientes (Cod, CodRegrasICMS, CodClientes) SELECT Cod, Cod, CodClientes FROM TAB_RegrasICMS WHERE isnull(CodClientes, 0) <> 0; ALTER TABLE TAB_RegrasICMS DROP COLUMN CodClientes; ")

            ' The sale screen's list of price tables reads these: the active tables, the companies a
            ' table is limited to (none: every company), and the users and user groups it is hidden from.
            QuaryNew = " CREATE TABLE [dbo].[TAB_ProdutosPrecosTipos](" &
                       " 	[Cod] [int] NOT NULL," &
                       " 	[Descricao] [varchar](100) NULL," &
                       " 	[Inativo] [bit] NULL," &
                       " CONSTRAINT [PK_TAB_ProdutosPrecosTipos] PRIMARY KEY CLUSTERED " &
                       " ( " &
                       " 	[Cod] ASC " &
                       " )) ON [PRIMARY] "
            ' Inativo is nullable, so a price table with NULL there counts as neither flagged nor
            ' unflagged until something writes it. The next two tables point back to this one
            ' through CodProdutosPrecosTipos, which is NOT NULL in both.
            ListaQuery.Add(QuaryNew)

            ' CodEmpresas is nullable here, so a row may carry only the price table code.
            QuaryNew = " CREATE TABLE [dbo].[TAB_ProdutosPrecosTiposEmpresas](" &
                       " 	[Cod] [int] NOT NULL," &
                       " 	[CodProdutosPrecosTipos] [int] NOT NULL," &
                       " 	[CodEmpresas] [int] NULL," &
                       " CONSTRAINT [PK_TAB_ProdutosPrecosTiposEmpresas] PRIMARY KEY CLUSTERED " &
                       " ( " &
                       " 	[Cod] ASC " &
                       " )) ON [PRIMARY] "
            ListaQuery.Add(QuaryNew)

            ' Both CodUsuariosGrupos and CodUsuarios are nullable, so a row can name a user, a
            ' user group or both for the same price table.
            QuaryNew = " CREATE TABLE [dbo].[TAB_UsuariosProdutosPrecosTipos](" &
                       " 	[Cod] [int] NOT NULL," &
                       " 	[CodUsuariosGrupos] [int] NULL," &
                       " 	[CodUsuarios] [int] NULL," &
                       " 	[CodProdutosPrecosTipos] [int] NOT NULL," &
                       " CONSTRAINT [PK_TAB_UsuariosProdutosPrecosTipos] PRIMARY KEY CLUSTERED " &
                       " ( " &
                       " 	[Cod] ASC " &
                       " )) ON [PRIMARY] "
            ListaQuery.Add(QuaryNew)

            ' The list returned here holds every entry above in order. It is rebuilt from scratch
            ' on each call, so callers never share one instance.
            Return ListaQuery

        End Function

        ''' <summary>
        ''' Turns the ordered statement list into QuerySQL entities whose Cod is the statement's
        ''' 1-based position. The first entry, the ALTER adding CodBancos, gets Cod 1, and the last
        ''' CREATE TABLE gets the list's Count. Each call builds a new list.
        ''' </summary>
        Public Function CarregaQuerySQL() As List(Of AtualizacaoDataBase.Entidades.QuerySQL)
            Dim Query As ArrayList = RetornaQuerySQL()

            Dim Retorno As New List(Of AtualizacaoDataBase.Entidades.QuerySQL)
            For I As Int32 = 0 To Query.Count - 1
                Retorno.Add(AdicionaQuerySQL(I + 1, CStr(Query.Item(I))))
            Next
            Return Retorno
        End Function

        ''' <summary>
        ''' Creates one QuerySQL and copies the position and statement text into it, with no
        ''' validation. An empty or malformed statement is passed through unchanged.
        ''' </summary>
        Private Function AdicionaQuerySQL(_Cod As Int32, _Query As String) As AtualizacaoDataBase.Entidades.QuerySQL
            Dim QuerySQL As New Entidades.QuerySQL
            QuerySQL.Cod = _Cod
            QuerySQL.Query = _Query
            Return QuerySQL
        End Function

#End Region

    End Class
End Namespace
