Namespace Enumerados
''' <summary>
''' Subgroups of the mobile app's menu (TAB_MenuMobileSubTipo). TipoMenu holds the parent
''' MenuTipoMobile by value. Cod 0 means "no subgroup" and gets no row.
''' </summary>
Public Class MenuSubTipoMobileEnum

    ''' <summary>
    ''' Each member's value equals its Parametros Cod, so EnumHelper.RetornaCodDoEnumerado gives
    ''' back the same number as the value itself. Order starts again at 1 inside each parent group,
    ''' so it ranks siblings and not the whole list.
    ''' </summary>
    Public Enum MenuSubTipoMobile
        <Parametros(Cod:=0, Name:="Sem", Order:=0)>
        SemTipoMenuSub = 0
        <Parametros(Cod:=1, Name:="Clientes", Order:=1, TipoMenu:=MenuTipoMobileEnum.MenuTipoMobile.Cadastros)>
        Cadastro_Clientes = 1
        <Parametros(Cod:=2, Name:="Produtos", Order:=2, TipoMenu:=MenuTipoMobileEnum.MenuTipoMobile.Cadastros)>
        Cadastro_Produtos = 2
        ''' <summary>
        ''' Comercial has enum value 1 but Parametros Cod 2 in MenuTipoMobileEnum. Any code that
        ''' writes the parent's Cod has to read it from the parent's Parametros, not take TipoMenu's
        ''' raw value.
        ''' </summary>
        <Parametros(Cod:=3, Name:="Pedidos", Order:=1, TipoMenu:=MenuTipoMobileEnum.MenuTipoMobile.Comercial)>
        Pedidos = 3
        <Parametros(Cod:=4, Name:="Preços", Order:=2, TipoMenu:=MenuTipoMobileEnum.MenuTipoMobile.Comercial)>
        Precos = 4
        <Parametros(Cod:=5, Name:="Notas", Order:=3, TipoMenu:=MenuTipoMobileEnum.MenuTipoMobile.Comercial)>
        Notas = 5
        <Parametros(Cod:=6, Name:="Visitas", Order:=4, TipoMenu:=MenuTipoMobileEnum.MenuTipoMobile.Comercial)>
        Visitas = 6
        <Parametros(Cod:=7, Name:="Contas a Pagar e Receber", Order:=1, TipoMenu:=MenuTipoMobileEnum.MenuTipoMobile.Financeiro)>
        Contas_a_Pagar_Receber = 7
        <Parametros(Cod:=8, Name:="Contagem", Order:=1, TipoMenu:=MenuTipoMobileEnum.MenuTipoMobile.Estoques)>
        Contagem = 8
        <Parametros(Cod:=9, Name:="Rastreabilidade", Order:=1, TipoMenu:=MenuTipoMobileEnum.MenuTipoMobile.Sementes)>
        Rastreabilidade = 9
    End Enum

End Class
End Namespace
