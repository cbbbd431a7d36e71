Namespace Impressao.Caixa.Fechamento
''' <summary>
''' Which till closing the closing report shows.
''' </summary>
Public Class FiltrosFechamento

        Public Property CodFinanceiroBancosCaixaFechamento As Integer

End Class
End Namespace
