' Carries one payment-method row for the cash-closing printout and derives its sort key Ordem from
' the method's description and code.
Namespace Impressao.Caixa.Fechamento.ModelView
Public Class MV_FormasPagamentoConferenciaCaixa

    Public Property FormaPagamento As Integer
    Public Property FormaPagamentoDescricao As String
    Public Property BandeiraCartao As String
    Public Property Valor As Decimal
    Public Property UsuarioValorCaixaCego As Decimal

    Private _ordem As String
    Public Property Ordem As String
        Get

            ' A description containing PIX in any case always sorts as 2; otherwise code 1 stays 1
            ' and other codes shift up one (code 2 gives 3).
            If FormaPagamentoDescricao.ToUpper.Contains("PIX") Then
                _ordem = 2
            Else
                If FormaPagamento <> 1 Then
                    _ordem = FormaPagamento + 1
                Else
                    _ordem = FormaPagamento
                End If

            End If

            ' Recomputed on every read, so a value assigned through the setter is overwritten.
            Return _ordem
        End Get
        Set(value As String)
            _ordem = value
        End Set
    End Property

End Class

End Namespace
