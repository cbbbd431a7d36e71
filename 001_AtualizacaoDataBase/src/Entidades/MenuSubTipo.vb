Namespace Entidades
    ''' <summary>
    ''' A row of TAB_MenuSubTipo, read from the Parametros of Enumerados.MenuSubTipoEnum.MenuSubTipo.
    ''' </summary>
    Friend Class MenuSubTipo

        Public Property Cod As Integer

        Public Property Descricao As String

        Public Property Ordem As Integer

        Public Property Icone As String

        ''' <summary>
        ''' Parent group; written as the Cod of its Parametros.
        ''' </summary>
        Public Property MenuTipo As Enumerados.MenuTipoEnum.MenuTipo

        ''' <summary>
        ''' The enum gives no flag, so every subtype read from it is active.
        ''' </summary>
        Public Property Ativo As Boolean = True

    End Class
End Namespace
