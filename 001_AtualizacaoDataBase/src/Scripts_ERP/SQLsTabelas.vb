Imports AtualizacaoDataBase.Entidades
Namespace Scripts_ERP
    Partial Friend Class SQLsTabelas

        Private QuerySQL As List(Of AtualizacaoDataBase.Entidades.QuerySQL)

        Sub New()

            MyBase.New

            ' Starts empty; List keeps the order in which scripts are added.
            QuerySQL = New List(Of QuerySQL)

        End Sub

        ''' <summary>
        ''' The numbered ERP change scripts, in run order. Cod is the position (SQLAdd), and
        ''' RealizaAtualizacao stores the last Cod run in CodigoAtualizacaoDBNew, so new scripts go at
        ''' the end only. Each script checks what it adds, so it can run on any database.
        ''' </summary>
        Public Function RetornaQuerySQL() As List(Of QuerySQL)

            QuerySQL.Clear()

            ' Counters and stamps the updater itself reads and writes in TAB_ConfiguradorGeral.
            For Each Coluna In {"CodigoAtualizacaoDBNew int", "VersaoAtual varchar(30)", "Serial varchar(50)",
                                "PlanoContratado varchar(max)", "EnderecoExternoSistema varchar(300)",
                                "UsarControleCustoLote bit", "ImagemUsuarioConvertida bit",
                                "CodigoAtualizacaoDBControleProgramacao int", "CodigoAtualizacaoDBEXTPAF int",
                                "CodigoAtualizacaoDBCRM int", "CodigoAtualizacaoDBDSiFrota int",
                                "CodigoAtualizacaoDBEXTPostos int", "CodigoAtualizacaoDBEXTAgro int"}
                Dim Nome As String = Coluna.Split(" "c)(0)
                SQLAdd(" IF NOT EXISTS (SELECT 1 FROM sys.columns WHERE object_id = OBJECT_ID('TAB_ConfiguradorGeral') AND name = '" & Nome & "') " &
                       " ALTER TABLE TAB_ConfiguradorGeral ADD " & Coluna & "; ")
            Next

            ' The menu tables that SQLsMenus and SQLsMenusMobile fill on every update.
            SQLAdd(" IF NOT EXISTS (SELECT 1 FROM sys.tables WHERE name = 'TAB_MenuTipo') " &
                   " CREATE TABLE [dbo].[TAB_MenuTipo]( [Cod] [int] NOT NULL, [Descricao] [varchar](100) NULL, [Ordem] [int] NULL, " &
                   " [Ativo] [bit] NULL, [Icone] [varchar](100) NULL, [Cor] [varchar](20) NULL, " &
                   " CONSTRAINT [PK_TAB_MenuTipo] PRIMARY KEY CLUSTERED ([Cod] ASC)) ON [PRIMARY]; ")

            SQLAdd(" IF NOT EXISTS (SELECT 1 FROM sys.tables WHERE name = 'TAB_MenuSubTipo') " &
                   " CREATE TABLE [dbo].[TAB_MenuSubTipo]( [Cod] [int] NOT NULL, [Descricao] [varchar](100) NULL, [Ordem] [int] NULL, " &
                   " [Ativo] [bit] NULL, [CodMenuTipo] [int] NULL, [Icone] [varchar](100) NULL, " &
                   " CONSTRAINT [PK_TAB_MenuSubTipo] PRIMARY KEY CLUSTERED ([Cod] ASC)) ON [PRIMARY]; ")

            SQLAdd(" IF NOT EXISTS (SELECT 1 FROM sys.tables WHERE name = 'TAB_Menu') " &
                   " CREATE TABLE [dbo].[TAB_Menu]( [Cod] [int] NOT NULL, [CodMenuSelecionar] [int] NULL, [CodMenuTipo] [int] NULL, " &
                   " [CodMenuSubTipo] [int] NULL, [Descricao] [varchar](100) NULL, [PaginaChamar] [varchar](300) NULL, " &
                   " [ToolTipTop] [varchar](300) NULL, [Ativo] [bit] NULL, [Visivel] [bit] NULL, [Ordem] [int] NULL, " &
                   " [Icone] [varchar](100) NULL, [Imagem] [varchar](300) NULL, [Mosaico] [bit] NULL, " &
                   " CONSTRAINT [PK_TAB_Menu] PRIMARY KEY CLUSTERED ([Cod] ASC)) ON [PRIMARY]; ")

            For Each Tabela In {"TAB_UsuariosMenu", "TAB_UsuariosAcessos", "TAB_Acessos"}
                SQLAdd(" IF NOT EXISTS (SELECT 1 FROM sys.tables WHERE name = '" & Tabela & "') " &
                       " CREATE TABLE [dbo].[" & Tabela & "]( [Cod] [int] IDENTITY(1,1) NOT NULL, [CodUsuarios] [int] NULL, [CodMenu] [int] NOT NULL, " &
                       " CONSTRAINT [PK_" & Tabela & "] PRIMARY KEY CLUSTERED ([Cod] ASC)) ON [PRIMARY]; ")
            Next

            SQLAdd(" IF NOT EXISTS (SELECT 1 FROM sys.tables WHERE name = 'TAB_MenuMobileTipo') " &
                   " CREATE TABLE [dbo].[TAB_MenuMobileTipo]( [Cod] [int] NOT NULL, [Descricao] [varchar](100) NULL, [Ordem] [int] NULL, " &
                   " CONSTRAINT [PK_TAB_MenuMobileTipo] PRIMARY KEY CLUSTERED ([Cod] ASC)) ON [PRIMARY]; ")

            SQLAdd(" IF NOT EXISTS (SELECT 1 FROM sys.tables WHERE name = 'TAB_MenuMobileSubTipo') " &
                   " CREATE TABLE [dbo].[TAB_MenuMobileSubTipo]( [Cod] [int] NOT NULL, [Descricao] [varchar](100) NULL, " &
                   " [CodMenuMobileTipo] [int] NULL, [Ordem] [int] NULL, " &
                   " CONSTRAINT [PK_TAB_MenuMobileSubTipo] PRIMARY KEY CLUSTERED ([Cod] ASC)) ON [PRIMARY]; ")

            SQLAdd(" IF NOT EXISTS (SELECT 1 FROM sys.tables WHERE name = 'TAB_MenuMobile') " &
                   " CREATE TABLE [dbo].[TAB_MenuMobile]( [Cod] [int] NOT NULL, [CodMenuMobileTipo] [int] NULL, [Descricao] [varchar](100) NULL, " &
                   " [VersaoMinima] [varchar](20) NULL, [Ordem] [int] NULL, [CodMenuMobileSubTipo] [int] NULL, " &
                   " CONSTRAINT [PK_TAB_MenuMobile] PRIMARY KEY CLUSTERED ([Cod] ASC)) ON [PRIMARY]; ")

            SQLAdd(" IF NOT EXISTS (SELECT 1 FROM sys.tables WHERE name = 'TAB_UsuariosAcessosMobile') " &
                   " CREATE TABLE [dbo].[TAB_UsuariosAcessosMobile]( [Cod] [int] IDENTITY(1,1) NOT NULL, [CodUsuarios] [int] NULL, [CodMenuMobile] [int] NOT NULL, " &
                   " CONSTRAINT [PK_TAB_UsuariosAcessosMobile] PRIMARY KEY CLUSTERED ([Cod] ASC)) ON [PRIMARY]; ")

            Return QuerySQL

        End Function

    End Class
End Namespace
