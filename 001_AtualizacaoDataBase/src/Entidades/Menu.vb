Namespace Entidades
    ''' <summary>
    ''' A row of TAB_Menu as SQLsMenus writes it.
    ''' </summary>
    Friend Class Menu

        Public Property Cod As Integer

        Public Property CodMenuSelecionar As Integer

        Public Property MenuTipo As Enumerados.MenuTipoEnum.MenuTipo

        ''' <summary>
        ''' SemTipoMenuSub (Cod 0) is stored as null.
        ''' </summary>
        Public Property MenuSubTipo As Enumerados.MenuSubTipoEnum.MenuSubTipo

        Public Property Descricao As String

        Public Property PaginaChamar As String

        Public Property ToolTipTop As String

        Public Property Ativo As Boolean = True

        Public Property Visivel As Boolean = True

        Public Property Ordem As Integer

        Public Property Icone As String

        Public Property Imagem As String

        Public Property Mosaico As Boolean

        ''' <summary>
        ''' The module groups of the plan that give access to this menu.
        ''' </summary>
        Public Property Modulos As New List(Of ModuloMenus)

    End Class
End Namespace
