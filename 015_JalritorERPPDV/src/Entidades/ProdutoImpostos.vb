' Per-product tax amounts (IPI, ICMS ST, FCP ST) under a CodChave key.
Namespace Entidades
Public Class ProdutoImpostos
    Public Property CodChave As Integer
    Public Property ValorICMSFCPST As Decimal
    Public Property ValorICMSST As Decimal
    Public Property ValorIPI As Decimal

End Class
End Namespace
