Namespace Entidades
    ''' <summary>
    ''' A row of TAB_MenuMobileSubTipo, read from the Parametros of Enumerados.MenuSubTipoMobileEnum.
    ''' </summary>
    Friend Class MenuSubTipoMobile

        Public Property Cod As Integer

        Public Property Descricao As String

        Public Property Ordem As Integer

        ''' <summary>
        ''' Parent group, looked up by value in MenuTipoMobileEnum.MenuTipoMobile.
        ''' </summary>
        Public Property MenuTipo As Enumerados.MenuTipoMobileEnum.MenuTipoMobile

    End Class
End Namespace
