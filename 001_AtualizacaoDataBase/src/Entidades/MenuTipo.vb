Namespace Entidades
    ''' <summary>
    ''' A row of TAB_MenuTipo, read from the Parametros of Enumerados.MenuTipoEnum.MenuTipo.
    ''' </summary>
    Friend Class MenuTipo

        Public Property Cod As Integer

        Public Property Descricao As String

        Public Property Ordem As Integer

        Public Property Icone As String

        Public Property Cor As String

        ''' <summary>
        ''' The enum gives no flag, so every type read from it is active.
        ''' </summary>
        Public Property Ativo As Boolean = True

    End Class
End Namespace
