Imports AtualizacaoDataBase.Enumerados.MenuTipoEnum

Namespace Enumerados
    ''' <summary>
    ''' Properties left out of a usage keep their defaults: 0 for Cod and Order, Nothing for Name,
    ''' Icon and Color, and Cadastros for TipoMenu.
    ''' </summary>
    Friend NotInheritable Class ParametrosAttribute
        Inherits Attribute

        ''' <summary>
        ''' Codigo externo.
        ''' </summary>
        Public Property Cod As Integer

        ''' <summary>
        ''' Descrição do Parametro.
        ''' </summary>
        Public Property Name As String

        ''' <summary>
        ''' Ordem de exibição.
        ''' </summary>
        Public Property Order As Integer

        ''' <summary>
        ''' Grupo pai do enum.
        ''' </summary>
        Public Property TipoMenu As MenuTipo

        ''' <summary>
        ''' Icone Font Awesome.
        ''' </summary>
        Public Property Icon As String

        ''' <summary>
        ''' Cor do Menu.
        ''' </summary>
        Public Property Color As String
    End Class
End Namespace
