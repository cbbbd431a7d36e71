''' <summary>
''' Creates one shared instance on the first read of Instance and returns that same object on later
''' reads, as long as the public _intance field keeps it.
''' </summary>
Public Class ucConfiguracoesImpItensPreVenda

    Public Shared ReadOnly Property Instance() As ucConfiguracoesImpItensPreVenda
        Get
            If _intance Is Nothing Then
                _intance = New ucConfiguracoesImpItensPreVenda
            End If
            Return _intance
        End Get
    End Property
    Public Shared _intance As ucConfiguracoesImpItensPreVenda
End Class
