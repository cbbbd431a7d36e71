Namespace Entidades
    ''' <summary>
    ''' One group of contracted-plan modules that gives access to a menu.
    ''' </summary>
    Friend Class ModuloMenus

        Public Property Modulos As New List(Of Enumerados.ModuloMenuEnum.ModuloMenu)

    End Class
End Namespace
