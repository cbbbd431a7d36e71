''' <summary>
''' Keeps one shared instance of this control, created on first request, and lets a button click
''' pass the directory text box to a helper for selection.
''' </summary>
Public Class ucConfiguracoesUniagro

    Public Shared _intance As ucConfiguracoesUniagro

    Public Shared ReadOnly Property Instance() As ucConfiguracoesUniagro
        Get
            ' Creation happens only on first access, so later calls return the same object.
            If _intance Is Nothing Then
                _intance = New ucConfiguracoesUniagro
            End If
            Return _intance
        End Get
    End Property

    Private Sub btnSelecionarDiretorioUniagro_Click(sender As Object, e As EventArgs) Handles btnSelecionarDiretorioUniagro.Click
        UtilPDVSinc.SelecionarDiretorio(txtDiretorioSalvarUniagro)
    End Sub

End Class
