' Lists the submenu groups of the application menu as enum members. Each member carries a
' Parametros attribute holding its external Cod, caption, sort Order, parent MenuTipo group and
' icon class. The link runs one way only: a submenu names its parent through TipoMenu, while
' MenuTipo members list no children, so finding a group's submenus means reading every member's
' attribute and filtering on TipoMenu. The integer values run from 0 to 72 with no gaps but have
' no relation to Cod, so any code that stores or matches a submenu has to be clear about which of
' the two numbers it uses.
Namespace Enumerados
Public Class MenuSubTipoEnum

    ''' <summary>
    ''' Every Cod in this enum is distinct (0, 6, 9, 10 … 133). Several of them also appear as Cod
    ''' values in MenuTipo, such as 9 for both Notas and Configuracoes, so a Cod identifies an entry
    ''' only together with the enum it belongs to.
    ''' </summary>
    Public Enum MenuSubTipo

        ''' <summary>
        ''' SemTipoMenuSub sets no TipoMenu, so that property keeps its default of 0, which is
        ''' MenuTipo.Cadastros. Grouping submenus by TipoMenu therefore places this entry under
        ''' Cadastros unless value 0 or Cod 0 is skipped. It also leaves Icon as Nothing rather than
        ''' an empty string.
        ''' </summary>
        <Parametros(Cod:=0, Name:="Sem", Order:=0)>
        SemTipoMenuSub = 0

        ''' <summary>
        ''' Order ranks an entry only among siblings with the same TipoMenu, and the numbers may
        ''' skip. The Cadastros entries use 1, 2, 3, 4, 8, 9, 10 and 11, so sorting by Order puts
        ''' Clientes first and Modelos de Impressão last. No submenu entry sets Color, so it stays
        ''' Nothing throughout this enum.
        ''' </summary>
        <Parametros(Cod:=97, Name:="Clientes", Order:=1, TipoMenu:=MenuTipoEnum.MenuTipo.Cadastros, Icon:="fa-regular fa-user-tie")>
        Cadastro_Clientes = 1
        <Parametros(Cod:=96, Name:="Produtos", Order:=2, TipoMenu:=MenuTipoEnum.MenuTipo.Cadastros, Icon:="fa-regular fa-boxes-stacked")>
        Cadastro_Produtos = 2
        <Parametros(Cod:=98, Name:="Fiscal", Order:=3, TipoMenu:=MenuTipoEnum.MenuTipo.Cadastros, Icon:="fa-regular fa-building-columns")>
        Cadastro_Fiscal = 3
        <Parametros(Cod:=99, Name:="Financeiro", Order:=4, TipoMenu:=MenuTipoEnum.MenuTipo.Cadastros, Icon:="fa-regular fa-money-bill-1")>
        Cadastro_Financeiro = 4
        ''' <summary>
        ''' This entry is captioned Produção under Cadastros, separate from ProducaoMRP and
        ''' ProducaoPCP under the Producao group. Captions such as Relatórios and Fiscal repeat
        ''' across groups, so lookups have to key on the member or its Cod, not on Name.
        ''' </summary>
        <Parametros(Cod:=104, Name:="Produção", Order:=8, TipoMenu:=MenuTipoEnum.MenuTipo.Cadastros, Icon:="fa-regular fa-industry-windows")>
        Cadastro_ProducaoMRP = 5
        <Parametros(Cod:=100, Name:="Objetos", Order:=9, TipoMenu:=MenuTipoEnum.MenuTipo.Cadastros, Icon:="fa-regular fa-object-ungroup")>
        Cadastro_Objetos = 6
        <Parametros(Cod:=107, Name:="Gerador de Relatórios", Order:=10, TipoMenu:=MenuTipoEnum.MenuTipo.Cadastros, Icon:="fa-regular fa-clipboard-list")>
        Cadastro_Gerador_Relatorios = 7
        <Parametros(Cod:=123, Name:="Modelos de Impressão", Order:=11, TipoMenu:=MenuTipoEnum.MenuTipo.Cadastros, Icon:="fa-regular fa-print")>
        Cadastro_Modelos_Impressao = 8
        <Parametros(Cod:=9, Name:="Notas", Order:=1, TipoMenu:=MenuTipoEnum.MenuTipo.Comercial, Icon:="fa-regular fa-file-lines")>
        Notas = 9
        <Parametros(Cod:=80, Name:="CT-e", Order:=2, TipoMenu:=MenuTipoEnum.MenuTipo.Comercial, Icon:="fa-regular fa-truck")>
        CTe = 10
        <Parametros(Cod:=124, Name:="CT-e OS", Order:=3, TipoMenu:=MenuTipoEnum.MenuTipo.Comercial, Icon:="fa-regular fa-truck")>
        CTeOS = 11
        <Parametros(Cod:=84, Name:="MDF-e", Order:=4, TipoMenu:=MenuTipoEnum.MenuTipo.Comercial, Icon:="fa-regular fa-truck-loading")>
        MDFe = 12
        <Parametros(Cod:=62, Name:="Pré-Venda", Order:=5, TipoMenu:=MenuTipoEnum.MenuTipo.Comercial, Icon:="fa-regular fa-cart-shopping")>
        PreVenda = 13
        <Parametros(Cod:=12, Name:="Pedidos", Order:=6, TipoMenu:=MenuTipoEnum.MenuTipo.Comercial, Icon:="fa-regular fa-clipboard-list")>
        Pedidos = 14
        <Parametros(Cod:=10, Name:="Ordens de Serviço", Order:=7, TipoMenu:=MenuTipoEnum.MenuTipo.Comercial, Icon:="fa-regular fa-wrench")>
        Ordens_de_Serviços = 15
        <Parametros(Cod:=67, Name:="Contratos", Order:=8, TipoMenu:=MenuTipoEnum.MenuTipo.Comercial, Icon:="fa-regular fa-file-lines")>
        Contratos = 16
        <Parametros(Cod:=6, Name:="Preços", Order:=9, TipoMenu:=MenuTipoEnum.MenuTipo.Comercial, Icon:="fa-regular fa-dollar-sign")>
        Precos = 17
        <Parametros(Cod:=68, Name:="Comissões", Order:=10, TipoMenu:=MenuTipoEnum.MenuTipo.Comercial, Icon:="fa-regular fa-users")>
        Comissoes = 18
        ''' <summary>
        ''' Some entries pass Icon as an empty string instead of omitting it, so a test for a
        ''' missing icon has to treat both "" and Nothing, as on SemTipoMenuSub, as absent.
        ''' </summary>
        <Parametros(Cod:=81, Name:="Visitas", Order:=11, TipoMenu:=MenuTipoEnum.MenuTipo.Comercial, Icon:="")>
        Visitas = 19
        <Parametros(Cod:=92, Name:="Visitas Priverex", Order:=12, TipoMenu:=MenuTipoEnum.MenuTipo.Comercial, Icon:="")>
        Visitas_Priverex = 20
        ''' <summary>
        ''' Comercial jumps from Order 12 to 15 here, so Expedicao, Pontos_Fidelidade and Entregas
        ''' still sort after Visitas_Priverex.
        ''' </summary>
        <Parametros(Cod:=101, Name:="Expedição", Order:=15, TipoMenu:=MenuTipoEnum.MenuTipo.Comercial, Icon:="fa-regular fa-box-open-full")>
        Expedicao = 21
        <Parametros(Cod:=94, Name:="Pontos de Fidelidade", Order:=16, TipoMenu:=MenuTipoEnum.MenuTipo.Comercial, Icon:="")>
        Pontos_Fidelidade = 22
        <Parametros(Cod:=105, Name:="Entregas", Order:=17, TipoMenu:=MenuTipoEnum.MenuTipo.Comercial, Icon:="fa-regular fa-truck-loading")>
        Entregas = 23
        <Parametros(Cod:=13, Name:="Contas a Pagar/Receber", Order:=1, TipoMenu:=MenuTipoEnum.MenuTipo.Financeiro, Icon:="fa-regular fa-dollar-sign")>
        Contas_a_Pagar_Receber = 24
        <Parametros(Cod:=132, Name:="Bancos/Caixa", Order:=2, TipoMenu:=MenuTipoEnum.MenuTipo.Financeiro, Icon:="fa-regular fa-sack-dollar")>
        BancosCaixa = 25
        <Parametros(Cod:=64, Name:="Cheques", Order:=3, TipoMenu:=MenuTipoEnum.MenuTipo.Financeiro, Icon:="fa-regular fa-money-check-dollar")>
        Cheques = 26
        <Parametros(Cod:=71, Name:="Fluxo Caixa", Order:=4, TipoMenu:=MenuTipoEnum.MenuTipo.Financeiro, Icon:="fa-regular fa-chart-line-up")>
        Fluxo_Caixa = 27
        <Parametros(Cod:=133, Name:="Adiantamentos/ Empréstimos", Order:=5, TipoMenu:=MenuTipoEnum.MenuTipo.Financeiro, Icon:="fa-regular fa-money-bill-transfer")>
        Adiantamentos_Emprestimos = 28
        <Parametros(Cod:=109, Name:="Borderô", Order:=6, TipoMenu:=MenuTipoEnum.MenuTipo.Financeiro, Icon:="fa-regular fa-hand-holding-dollar")>
        Bordero = 29
        <Parametros(Cod:=125, Name:="Controle de Caixa", Order:=7, TipoMenu:=MenuTipoEnum.MenuTipo.Financeiro, Icon:="fa-regular fa-cash-register")>
        ControleCaixa_Financeiro = 30
        <Parametros(Cod:=126, Name:="Recibos", Order:=8, TipoMenu:=MenuTipoEnum.MenuTipo.Financeiro, Icon:="fa-regular fa-receipt")>
        Recibos_Financeiro = 31
        ''' <summary>
        ''' Order restarts within each parent group: Relatórios here is 1 under Estoques, and Notas
        ''' is also 1 under Comercial.
        ''' </summary>
        <Parametros(Cod:=17, Name:="Relatórios", Order:=1, TipoMenu:=MenuTipoEnum.MenuTipo.Estoques, Icon:="fa-regular fa-clipboard-list")>
        Relatorios_Estoque = 32
        <Parametros(Cod:=85, Name:="Depósitos", Order:=2, TipoMenu:=MenuTipoEnum.MenuTipo.Estoques, Icon:="")>
        Depósitos = 33
        <Parametros(Cod:=63, Name:="Contagem", Order:=3, TipoMenu:=MenuTipoEnum.MenuTipo.Estoques, Icon:="")>
        Contagem = 34
        <Parametros(Cod:=78, Name:="Produção (MRP)", Order:=1, TipoMenu:=MenuTipoEnum.MenuTipo.Producao, Icon:="fa-regular fa-industry-windows")>
        ProducaoMRP = 35
        <Parametros(Cod:=93, Name:="Produção (PCP)", Order:=2, TipoMenu:=MenuTipoEnum.MenuTipo.Producao, Icon:="fa-regular fa-industry-windows")>
        ProducaoPCP = 36
        <Parametros(Cod:=65, Name:="Arquivos", Order:=1, TipoMenu:=MenuTipoEnum.MenuTipo.Especificos, Icon:="")>
        Arquivos = 37
        <Parametros(Cod:=66, Name:="Relatórios", Order:=2, TipoMenu:=MenuTipoEnum.MenuTipo.Especificos, Icon:="fa-regular fa-clipboard-list")>
        Relatorios_Especificos = 38
        <Parametros(Cod:=110, Name:="Corretagem", Order:=10, TipoMenu:=MenuTipoEnum.MenuTipo.Especificos, Icon:="")>
        Corretagem = 39
        ''' <summary>
        ''' Configuracoes holds Configurador_Geral (Order 1), Portal_Cliente (Order 7) and Mensagens
        ''' at the end of the enum (also Order 1). With two entries at Order 1, their relative
        ''' position depends on how the sort breaks ties.
        ''' </summary>
        <Parametros(Cod:=21, Name:="Configurador Geral", Order:=1, TipoMenu:=MenuTipoEnum.MenuTipo.Configuracoes, Icon:="fa-regular fa-gear")>
        Configurador_Geral = 40
        <Parametros(Cod:=108, Name:="Portal do Cliente", Order:=7, TipoMenu:=MenuTipoEnum.MenuTipo.Configuracoes, Icon:="fa-regular fa-gear")>
        Portal_Cliente = 41
        <Parametros(Cod:=127, Name:="Painéis", Order:=1, TipoMenu:=MenuTipoEnum.MenuTipo.Gerencial, Icon:="fa-regular fa-chart-area")>
        Paineis_Gerencial = 42
        <Parametros(Cod:=79, Name:="Relatórios", Order:=2, TipoMenu:=MenuTipoEnum.MenuTipo.Gerencial, Icon:="fa-regular fa-clipboard-list")>
        Relatorios_Gerencial = 43
        ''' <summary>
        ''' Contabil and Fiscal entries are interleaved and share one Order sequence from 1 to 9, so
        ''' each group's own Orders have gaps: Contabil gets 1, 3, 5 and 6, and Fiscal gets 2, 4, 7,
        ''' 8 and 9. Sorting within a single group still gives a consistent order.
        ''' </summary>
        <Parametros(Cod:=77, Name:="Contabilidade", Order:=1, TipoMenu:=MenuTipoEnum.MenuTipo.Contabil, Icon:="")>
        Contabilidade = 44
        <Parametros(Cod:=75, Name:="Fiscal", Order:=2, TipoMenu:=MenuTipoEnum.MenuTipo.Fiscal, Icon:="")>
        Fiscal = 45
        <Parametros(Cod:=114, Name:="SPED Contábil", Order:=3, TipoMenu:=MenuTipoEnum.MenuTipo.Contabil, Icon:="")>
        SPED_Contabil = 46
        <Parametros(Cod:=113, Name:="SPED Contribuições", Order:=4, TipoMenu:=MenuTipoEnum.MenuTipo.Fiscal, Icon:="")>
        SPED_Contribuicoes = 47
        <Parametros(Cod:=115, Name:="SPED ECF", Order:=5, TipoMenu:=MenuTipoEnum.MenuTipo.Contabil, Icon:="")>
        SPED_ECF = 48
        <Parametros(Cod:=116, Name:="SPED FCont", Order:=6, TipoMenu:=MenuTipoEnum.MenuTipo.Contabil, Icon:="")>
        SPED_FCont = 49
        <Parametros(Cod:=76, Name:="SPED Fiscal", Order:=7, TipoMenu:=MenuTipoEnum.MenuTipo.Fiscal, Icon:="")>
        Sped_Fiscal = 50
        <Parametros(Cod:=117, Name:="SPED Reinf", Order:=8, TipoMenu:=MenuTipoEnum.MenuTipo.Fiscal, Icon:="")>
        SPED_Reinf = 51
        <Parametros(Cod:=118, Name:="LCDPR", Order:=9, TipoMenu:=MenuTipoEnum.MenuTipo.Fiscal, Icon:="")>
        LCDPR = 52
        <Parametros(Cod:=82, Name:="Relatórios", Order:=1, TipoMenu:=MenuTipoEnum.MenuTipo.Importacao, Icon:="fa-regular fa-clipboard-list")>
        Relatorio_Importacao = 53
        ''' <summary>
        ''' Cadastros is declared before Relatórios in FrotaNovo but has Order 4 against 3. Sorting
        ''' by Order therefore shows Relatórios first, while walking enum values shows Cadastros
        ''' first.
        ''' </summary>
        <Parametros(Cod:=130, Name:="Cadastros", Order:=4, TipoMenu:=MenuTipoEnum.MenuTipo.FrotaNovo, Icon:="fa-regular fa-cabinet-filing")>
        Cadastro_FrotaNovo = 54
        <Parametros(Cod:=95, Name:="Relatórios", Order:=3, TipoMenu:=MenuTipoEnum.MenuTipo.FrotaNovo, Icon:="fa-regular fa-clipboard-list")>
        Relatorio_FrotaNovo = 55
        <Parametros(Cod:=86, Name:="Relatórios", Order:=1, TipoMenu:=MenuTipoEnum.MenuTipo.Frutas, Icon:="fa-regular fa-clipboard-list")>
        Relatorio_Frutas = 56
        ''' <summary>
        ''' The parent here is GraosNew, not Graos. No entry in this enum names Graos, Indicadores,
        ''' CRMNEW, Postos, SIGEP or AssinaturaEletronica as its parent, so those groups get no
        ''' submenus from this list.
        ''' </summary>
        <Parametros(Cod:=87, Name:="Contratos", Order:=1, TipoMenu:=MenuTipoEnum.MenuTipo.GraosNew, Icon:="fa-regular fa-file-lines")>
        Contratos_GraosNew = 57
        <Parametros(Cod:=88, Name:="Relatórios", Order:=7, TipoMenu:=MenuTipoEnum.MenuTipo.GraosNew, Icon:="fa-regular fa-clipboard-list")>
        Relatorios_GraosNew = 58
        <Parametros(Cod:=89, Name:="Configurações", Order:=8, TipoMenu:=MenuTipoEnum.MenuTipo.GraosNew, Icon:="fa-regular fa-gear")>
        Configuracoes_GraosNew = 59
        ''' <summary>
        ''' GraosNew Orders are 1, 7, 8 and 4 in declaration order, so Sementes_GraosNew, declared
        ''' last, sorts second: Contratos, Sementes, Relatórios, Configurações.
        ''' </summary>
        <Parametros(Cod:=90, Name:="Sementes", Order:=4, TipoMenu:=MenuTipoEnum.MenuTipo.GraosNew, Icon:="")>
        Sementes_GraosNew = 60
        <Parametros(Cod:=102, Name:="Relatórios", Order:=5, TipoMenu:=MenuTipoEnum.MenuTipo.Agro, Icon:="fa-regular fa-clipboard-list")>
        Relatorios_Agro = 61
        <Parametros(Cod:=103, Name:="Relatórios", Order:=2, TipoMenu:=MenuTipoEnum.MenuTipo.Comex, Icon:="fa-regular fa-clipboard-list")>
        Relatorio_Comex = 62
        ''' <summary>
        ''' Sementes entries are spread across the enum: Rastreabilidade (1) here, then
        ''' Cadastro_Sementes (10) and Relatorios_Sementes (6). Sorted, they read Rastreabilidade,
        ''' Relatórios, Cadastros.
        ''' </summary>
        <Parametros(Cod:=106, Name:="Rastreabilidade", Order:=1, TipoMenu:=MenuTipoEnum.MenuTipo.Sementes, Icon:="fa-regular fa-bullseye-pointer")>
        Rastreabilidade = 63
        <Parametros(Cod:=111, Name:="Requisições de Compras", Order:=3, TipoMenu:=MenuTipoEnum.MenuTipo.Compras, Icon:="")>
        RequisiçõesCompras = 64
        ''' <summary>
        ''' Cadastro_Insumos is the only submenu other than SemTipoMenuSub with Order 0, which
        ''' places it ahead of Preços (1) in Insumos.
        ''' </summary>
        <Parametros(Cod:=112, Name:="Cadastros", Order:=0, TipoMenu:=MenuTipoEnum.MenuTipo.Insumos, Icon:="fa-regular fa-cabinet-filing")>
        Cadastro_Insumos = 65
        <Parametros(Cod:=119, Name:="Preços", Order:=1, TipoMenu:=MenuTipoEnum.MenuTipo.Insumos, Icon:="fa-regular fa-dollar-sign")>
        Precos_Insumos = 66
        <Parametros(Cod:=120, Name:="Receita", Order:=2, TipoMenu:=MenuTipoEnum.MenuTipo.Insumos, Icon:="fa-regular fa-file-contract")>
        Receita_Insumos = 67
        <Parametros(Cod:=121, Name:="Relatórios", Order:=3, TipoMenu:=MenuTipoEnum.MenuTipo.Insumos, Icon:="fa-regular fa-clipboard-list")>
        Relatorios_Insumos = 68
        <Parametros(Cod:=122, Name:="Integrações", Order:=4, TipoMenu:=MenuTipoEnum.MenuTipo.Insumos, Icon:="")>
        Integracoes_Insumos = 69
        <Parametros(Cod:=128, Name:="Cadastros", Order:=10, TipoMenu:=MenuTipoEnum.MenuTipo.Sementes, Icon:="fa-regular fa-cabinet-filing")>
        Cadastro_Sementes = 70
        <Parametros(Cod:=129, Name:="Relatórios", Order:=6, TipoMenu:=MenuTipoEnum.MenuTipo.Sementes, Icon:="fa-regular fa-clipboard-list")>
        Relatorios_Sementes = 71
        ''' <summary>
        ''' Values are assigned explicitly, so a new member needs the next free number, 73. Reusing
        ''' an existing number would make two members compare equal.
        ''' </summary>
        <Parametros(Cod:=131, Name:="Mensagens", Order:=1, TipoMenu:=MenuTipoEnum.MenuTipo.Configuracoes, Icon:="fa-regular fa-comments")>
        Mensagens = 72

    End Enum

End Class
End Namespace
