' Plain container for the text of a card-payment (TEF) receipt.
Namespace Impressao.Impressoras.ModelView
Public Class MV_ComprovanteTEF
    Public Property TextoComprovante As String
End Class
End Namespace
