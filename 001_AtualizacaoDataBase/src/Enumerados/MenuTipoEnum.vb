' Defines the top-level menu groups, each tagged with a Parametros attribute that gives its
' external Cod, caption, position, Font Awesome icon and, for most groups, a hex color.
' MenuSubTipo entries point to these members through TipoMenu, so a group's enum value is what
' ties submenus to it.
Namespace Enumerados
Public Class MenuTipoEnum

    ''' <summary>
    ''' Order is the enum value plus one for every member (Cadastros 0 → 1, Configuracoes 24 → 25),
    ''' so declaration order matches display order. Cod follows its own numbering: Estoques has Cod
    ''' 4 while Financeiro has 3.
    ''' </summary>
    Public Enum MenuTipo
        ''' <summary>
        ''' Cadastros, CRMNEW, AssinaturaEletronica and Configuracoes set no Color, so it is Nothing
        ''' for them. No member here sets TipoMenu, which therefore keeps its default of Cadastros.
        ''' </summary>
        <Parametros(Cod:=1, Name:="Cadastros", Order:=1, Icon:="fa-regular fa-address-card")>
        Cadastros = 0
        <Parametros(Cod:=2, Name:="Comercial", Order:=2, Icon:="fa-regular fa-handshake", Color:="#3B9659")>
        Comercial = 1
        <Parametros(Cod:=4, Name:="Estoques", Order:=3, Icon:="fa-regular fa-cubes", Color:="#4A90E2")>
        Estoques = 2
        <Parametros(Cod:=3, Name:="Financeiro", Order:=4, Icon:="fa-regular fa-money-bill-1", Color:="#FFD700")>
        Financeiro = 3
        <Parametros(Cod:=5, Name:="Compras", Order:=5, Icon:="fa-regular fa-basket-shopping", Color:="#9B59B6")>
        Compras = 4
        <Parametros(Cod:=6, Name:="Produção", Order:=6, Icon:="fa-regular fa-industry-windows", Color:="#808080")>
        Producao = 5
        <Parametros(Cod:=11, Name:="Fiscal", Order:=7, Icon:="fa-regular fa-building-columns", Color:="#9f7667")>
        Fiscal = 6
        <Parametros(Cod:=24, Name:="Contábil", Order:=8, Icon:="fa-regular fa-building-columns", Color:="#795548")>
        Contabil = 7
        <Parametros(Cod:=10, Name:="Gerencial", Order:=9, Icon:="fa-regular fa-chart-line-up", Color:="#6e3c85")>
        Gerencial = 8
        <Parametros(Cod:=25, Name:="Indicadores", Order:=10, Icon:="fa-regular fa-chart-pie", Color:="#6e3c85")>
        Indicadores = 9
        <Parametros(Cod:=19, Name:="CRM", Order:=11, Icon:="fa-regular fa-users-cog")>
        CRMNEW = 10
        <Parametros(Cod:=21, Name:="Agro", Order:=12, Icon:="fa-regular fa-tractor", Color:="#4b884b")>
        Agro = 11
        <Parametros(Cod:=23, Name:="Insumos", Order:=13, Icon:="fa-regular fa-hand-holding-seedling", Color:="#6a9a6a")>
        Insumos = 12
        ''' <summary>
        ''' Graos and GraosNew share Name, Icon and Color and differ only in Cod (12 vs 18) and
        ''' Order, so a caption lookup cannot tell them apart. Only GraosNew is referenced by
        ''' MenuSubTipo entries.
        ''' </summary>
        <Parametros(Cod:=12, Name:="Grãos", Order:=14, Icon:="fa-regular fa-leaf", Color:="#8FBC8F")>
        Graos = 13
        <Parametros(Cod:=18, Name:="Grãos", Order:=15, Icon:="fa-regular fa-leaf", Color:="#8FBC8F")>
        GraosNew = 14
        <Parametros(Cod:=63, Name:="Sementes", Order:=16, Icon:="fa-regular fa-seedling", Color:="#D2B48C")>
        Sementes = 15
        <Parametros(Cod:=13, Name:="Importação", Order:=17, Icon:="fa-regular fa-ship", Color:="#34495E")>
        Importacao = 16
        <Parametros(Cod:=34, Name:="Comex", Order:=18, Icon:="fa-regular fa-ship", Color:="#34495E")>
        Comex = 17
        <Parametros(Cod:=17, Name:="Frota", Order:=19, Icon:="fa-regular fa-truck-moving", Color:="#A9A9A9")>
        FrotaNovo = 18
        <Parametros(Cod:=16, Name:="Frutas", Order:=20, Icon:="fa-regular fa-lemon", Color:="#FFA07A")>
        Frutas = 19
        <Parametros(Cod:=20, Name:="Postos", Order:=21, Icon:="fa-regular fa-gas-pump", Color:="#9370DB")>
        Postos = 20
        <Parametros(Cod:=73, Name:="SIGEP", Order:=22, Icon:="fa-regular fa-truck-fast", Color:="#fcdd18")>
        SIGEP = 21
        <Parametros(Cod:=8, Name:="Específicos", Order:=23, Icon:="fa-regular fa-share-nodes", Color:="#E0E0E0")>
        Especificos = 22
        <Parametros(Cod:=181, Name:="Assinatura Eletrônica", Order:=24, Icon:="fa-regular fa-signature")>
        AssinaturaEletronica = 23
        <Parametros(Cod:=9, Name:="Configurações", Order:=25, Icon:="fa-regular fa-gears")>
        Configuracoes = 24
    End Enum

End Class
End Namespace
