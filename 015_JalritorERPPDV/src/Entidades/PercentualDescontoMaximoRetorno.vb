Namespace Entidades
Public Class PercentualDescontoMaximoRetorno
    ''' <summary>
    ''' Starts with an empty list and String.Empty, so neither property is Nothing unless it is
    ''' reassigned.
    ''' </summary>
    Public Sub New()
        ProdutosLiberacao = New List(Of ProdutoLiberacao)
        MensagemErro = String.Empty
    End Sub

    Public Property MensagemErro As String
    Public Property ProdutosLiberacao As List(Of ProdutoLiberacao)
End Class
End Namespace
