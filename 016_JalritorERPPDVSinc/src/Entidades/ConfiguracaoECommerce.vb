' Holds one e-commerce integration's settings; Configuracoes keeps a list of these in
' ConfiguracoesECommerce.
Namespace Entidades
    Public Class ConfiguracaoECommerce
        Public Property Cod As Integer
        Public Property StatusPedidoIntegrar As String = ""
        Public Property IntegrarPedidos As Boolean
        Public Property DiasSincronizacaoPedidos As Integer
        Public Property IntegrarProdutos As Boolean


    End Class
End Namespace
