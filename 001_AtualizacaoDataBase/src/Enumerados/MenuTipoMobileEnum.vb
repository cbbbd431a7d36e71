Namespace Enumerados
''' <summary>
''' Top-level groups of the mobile app's menu (TAB_MenuMobileTipo). Cod and Order come from
''' Parametros.
''' </summary>
Public Class MenuTipoMobileEnum

    Public Enum MenuTipoMobile
        <Parametros(Cod:=1, Name:="Cadastros", Order:=1)>
        Cadastros = 0
        <Parametros(Cod:=2, Name:="Comercial", Order:=2)>
        Comercial = 1
        <Parametros(Cod:=3, Name:="Financeiro", Order:=3)>
        Financeiro = 2
        <Parametros(Cod:=4, Name:="Estoques", Order:=4)>
        Estoques = 3
        <Parametros(Cod:=5, Name:="Sementes", Order:=5)>
        Sementes = 4
        <Parametros(Cod:=6, Name:="Gerencial", Order:=6)>
        Gerencial = 5
        <Parametros(Cod:=7, Name:="Calendário", Order:=7)>
        Calendario = 6
    End Enum

End Class
End Namespace
