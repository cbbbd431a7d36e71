Imports AtualizacaoDataBase.Entidades
Namespace Scripts_ERP
    Partial Friend Class SQLsTabelas

        ''' <summary>
        ''' The one list this class builds its scripts in. RetornaQuerySQL refills and returns this
        ''' same instance instead of creating a new one on each call.
        ''' </summary>
        Private QuerySQL As List(Of AtualizacaoDataBase.Entidades.QuerySQL)

        ''' <summary>
        ''' Sets up the empty list, so RetornaQuerySQL can call Clear on the first call without a
        ''' null check.
        ''' </summary>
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

            ' Empties the list so that a second call starts again at the first position. Without
            ' this, every script would be appended again after the first set, and the positions
            ' after the first set would no longer match the scripts.
            QuerySQL.Clear()

            ' Counters and stamps the updater itself reads and writes in TAB_ConfiguradorGeral.
            For Each Coluna In {"CodigoAtualizacaoDBNew int", "VersaoAtual varchar(30)", "Serial varchar(50)",
                                "PlanoContratado varchar(max)", "EnderecoExternoSistema varchar(300)",
                                "UsarControleCustoLote bit", "ImagemUsuarioConvertida bit",
                                "CodigoAtualizacaoDBControleProgramacao int", "CodigoAtualizacaoDBEXTPAF int",
                                "CodigoAtualizacaoDBCRM int", "CodigoAtualizacaoDBDSiFrota int",
                                "CodigoAtualizacaoDBEXTPostos int", "CodigoAtualizacaoDBEXTAgro int"}
                ' Only the column name is needed for the existence check. For example,
                ' "UsarControleCustoLote bit" splits to "UsarControleCustoLote", while the whole
                ' entry, type included, goes after ADD.
                Dim Nome As String = Coluna.Split(" "c)(0)
                ' Each column is its own script, so a database that already has some of these
                ' columns skips only those and still gets the rest.
                SQLAdd(" IF NOT EXISTS (SELECT 1 FROM sys.columns WHERE object_id = OBJECT_ID('TAB_ConfiguradorGeral') AND name = '" & Nome & "') " &
                       " ALTER TABLE TAB_ConfiguradorGeral ADD " & Coluna & "; ")
            Next

            ' The menu tables that SQLsMenus and SQLsMenusMobile fill on every update.
            SQLAdd(" IF NOT EXISTS (SELECT 1 FROM sys.tables WHERE name = 'TAB_MenuTipo') " &
                   " CREATE TABLE [dbo].[TAB_MenuTipo]( [Cod] [int] NOT NULL, [Descricao] [varchar](100) NULL, [Ordem] [int] NULL, " &
                   " [Ativo] [bit] NULL, [Icone] [varchar](100) NULL, [Cor] [varchar](20) NULL, " &
                   " CONSTRAINT [PK_TAB_MenuTipo] PRIMARY KEY CLUSTERED ([Cod] ASC)) ON [PRIMARY]; ")

            ' The sys.tables checks match by name alone, with no schema filter. A table of that
            ' name in any schema counts as existing, and the CREATE is skipped.
            SQLAdd(" IF NOT EXISTS (SELECT 1 FROM sys.tables WHERE name = 'TAB_MenuSubTipo') " &
                   " CREATE TABLE [dbo].[TAB_MenuSubTipo]( [Cod] [int] NOT NULL, [Descricao] [varchar](100) NULL, [Ordem] [int] NULL, " &
                   " [Ativo] [bit] NULL, [CodMenuTipo] [int] NULL, [Icone] [varchar](100) NULL, " &
                   " CONSTRAINT [PK_TAB_MenuSubTipo] PRIMARY KEY CLUSTERED ([Cod] ASC)) ON [PRIMARY]; ")

            ' Ativo, Visivel, Ordem and Mosaico are NOT NULL with no default, so every insert into
            ' TAB_Menu must supply them.
            SQLAdd(" IF NOT EXISTS (SELECT 1 FROM sys.tables WHERE name = 'TAB_Menu') " &
                   " CREATE TABLE [dbo].[TAB_Menu]( [Cod] [int] NOT NULL, [CodMenuSelecionar] [int] NOT NULL, [CodMenuTipo] [int] NOT NULL, " &
                   " [CodMenuSubTipo] [int] NULL, [Descricao] [varchar](100) NULL, [PaginaChamar] [varchar](300) NULL, " &
                   " [ToolTipTop] [varchar](300) NULL, [Ativo] [bit] NOT NULL, [Visivel] [bit] NOT NULL, [Ordem] [int] NOT NULL, " &
                   " [Icone] [varchar](100) NULL, [Imagem] [varchar](300) NULL, [Mosaico] [bit] NOT NULL, " &
                   " CONSTRAINT [PK_TAB_Menu] PRIMARY KEY CLUSTERED ([Cod] ASC)) ON [PRIMARY]; ")

            ' User links to menus; SQLDesativarFKs names the constraint of TAB_UsuariosAcessos.
            SQLAdd(" IF NOT EXISTS (SELECT 1 FROM sys.tables WHERE name = 'TAB_UsuariosMenu') " &
                   " CREATE TABLE [dbo].[TAB_UsuariosMenu]( [Cod] [int] IDENTITY(1,1) NOT NULL, [CodUsuarios] [int] NULL, [CodMenu] [int] NOT NULL, " &
                   " CONSTRAINT [PK_TAB_UsuariosMenu] PRIMARY KEY CLUSTERED ([Cod] ASC)) ON [PRIMARY]; ")

            ' The foreign key references TAB_Menu, so this script must stay after the one that
            ' creates TAB_Menu. Moved before it, the script would fail on a database without
            ' TAB_Menu.
            SQLAdd(" IF NOT EXISTS (SELECT 1 FROM sys.tables WHERE name = 'TAB_UsuariosAcessos') " &
                   " CREATE TABLE [dbo].[TAB_UsuariosAcessos]( [Cod] [int] IDENTITY(1,1) NOT NULL, [CodMenu] [int] NOT NULL, " &
                   " [CodUsuariosGrupos] [int] NULL, [CodUsuarios] [int] NULL, " &
                   " CONSTRAINT [PK_TAB_UsuariosAcessos] PRIMARY KEY CLUSTERED ([Cod] ASC), " &
                   " CONSTRAINT [FK_TAB_UsuariosAcessos_TAB_Menu_CodMenu] FOREIGN KEY ([CodMenu]) REFERENCES [dbo].[TAB_Menu] ([Cod])) ON [PRIMARY]; ")

            ' Unlike TAB_UsuariosAcessos, this table has no foreign key, so CodMenu is not checked
            ' against TAB_Menu. QuantidadeAcessos is NOT NULL with no default, so each insert must
            ' give the count.
            SQLAdd(" IF NOT EXISTS (SELECT 1 FROM sys.tables WHERE name = 'TAB_Acessos') " &
                   " CREATE TABLE [dbo].[TAB_Acessos]( [Cod] [int] IDENTITY(1,1) NOT NULL, [CodUsuarios] [int] NOT NULL, [CodMenu] [int] NOT NULL, " &
                   " [QuantidadeAcessos] [int] NOT NULL, " &
                   " CONSTRAINT [PK_TAB_Acessos] PRIMARY KEY CLUSTERED ([Cod] ASC)) ON [PRIMARY]; ")

            ' The mobile menu tables carry no foreign keys between them. Cod is not IDENTITY here,
            ' so callers choose the keys.
            SQLAdd(" IF NOT EXISTS (SELECT 1 FROM sys.tables WHERE name = 'TAB_MenuMobileTipo') " &
                   " CREATE TABLE [dbo].[TAB_MenuMobileTipo]( [Cod] [int] NOT NULL, [Descricao] [varchar](100) NULL, [Ordem] [int] NULL, " &
                   " CONSTRAINT [PK_TAB_MenuMobileTipo] PRIMARY KEY CLUSTERED ([Cod] ASC)) ON [PRIMARY]; ")

            ' CodMenuMobileTipo is nullable, so a sub-type may have no parent type.
            SQLAdd(" IF NOT EXISTS (SELECT 1 FROM sys.tables WHERE name = 'TAB_MenuMobileSubTipo') " &
                   " CREATE TABLE [dbo].[TAB_MenuMobileSubTipo]( [Cod] [int] NOT NULL, [Descricao] [varchar](100) NULL, " &
                   " [CodMenuMobileTipo] [int] NULL, [Ordem] [int] NULL, " &
                   " CONSTRAINT [PK_TAB_MenuMobileSubTipo] PRIMARY KEY CLUSTERED ([Cod] ASC)) ON [PRIMARY]; ")

            ' VersaoMinima is a varchar, so any comparison against it is textual unless code
            ' elsewhere converts it.
            SQLAdd(" IF NOT EXISTS (SELECT 1 FROM sys.tables WHERE name = 'TAB_MenuMobile') " &
                   " CREATE TABLE [dbo].[TAB_MenuMobile]( [Cod] [int] NOT NULL, [CodMenuMobileTipo] [int] NULL, [Descricao] [varchar](100) NULL, " &
                   " [VersaoMinima] [varchar](20) NULL, [Ordem] [int] NULL, [CodMenuMobileSubTipo] [int] NULL, " &
                   " CONSTRAINT [PK_TAB_MenuMobile] PRIMARY KEY CLUSTERED ([Cod] ASC)) ON [PRIMARY]; ")

            ' Cod is IDENTITY, as in the other user link tables, so inserts leave it out. Both
            ' link columns are nullable.
            SQLAdd(" IF NOT EXISTS (SELECT 1 FROM sys.tables WHERE name = 'TAB_UsuariosAcessosMobile') " &
                   " CREATE TABLE [dbo].[TAB_UsuariosAcessosMobile]( [Cod] [int] IDENTITY(1,1) NOT NULL, [CodMenuMobile] [int] NULL, [CodUsuarios] [int] NULL, " &
                   " CONSTRAINT [PK_TAB_UsuariosAcessosMobile] PRIMARY KEY CLUSTERED ([Cod] ASC)) ON [PRIMARY]; ")

            ' Returns the field itself, not a copy. A later call clears and refills the same list
            ' that an earlier caller may still hold.
            Return QuerySQL

        End Function

    End Class
End Namespace
