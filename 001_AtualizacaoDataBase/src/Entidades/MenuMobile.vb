Namespace Entidades
    ''' <summary>
    ''' A row of TAB_MenuMobile as SQLsMenusMobile writes it.
    ''' </summary>
    Public Class MenuMobile

        Public Property Cod As Integer

        Public Property MenuTipo As Enumerados.MenuTipoMobileEnum.MenuTipoMobile

        Public Property MenuSubTipo As Enumerados.MenuSubTipoMobileEnum.MenuSubTipoMobile

        ''' <summary>
        ''' Codes of the plan modules that give access to this menu.
        ''' </summary>
        Public Property ModuloMenu As New List(Of Integer)

        Public Property Descricao As String

        Public Property VersaoMinima As String

        Public Property Ordem As Integer

    End Class
End Namespace
