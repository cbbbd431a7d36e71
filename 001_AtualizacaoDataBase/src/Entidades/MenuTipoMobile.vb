Namespace Entidades
    ''' <summary>
    ''' A row of TAB_MenuMobileTipo, read from the Parametros of Enumerados.MenuTipoMobileEnum.
    ''' </summary>
    Friend Class MenuTipoMobile

        Public Property Cod As Integer

        Public Property Descricao As String

        Public Property Ordem As Integer

    End Class
End Namespace
