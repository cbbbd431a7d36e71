Namespace Entidades
''' <summary>
''' Keeps a Cod together with two Decimal prices and a Decimal discount percentage.
''' </summary>
Public Class ProdutoLiberacao
    Public Property Cod As Integer
    Public Property PrecoTabela As Decimal
    Public Property PrecoVenda As Decimal
    Public Property PercentualDescontoProduto As Decimal
End Class
End Namespace
