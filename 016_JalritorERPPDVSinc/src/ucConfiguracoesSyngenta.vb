''' <summary>
''' Provides one shared, lazily created instance of this control and lets the user choose the
''' directory shown in txtDiretorioSalvarSyngenta.
''' </summary>
Public Class ucConfiguracoesSyngenta
    Public Shared _intance As ucConfiguracoesSyngenta
    Public Shared ReadOnly Property Instance As ucConfiguracoesSyngenta
        Get
            ' Built on first access only; every later call returns that same object.
            If _intance Is Nothing Then _intance = New ucConfiguracoesSyngenta()
            Return _intance
        End Get
    End Property

    Private Sub BtnSelecionarDiretorioSyngenta_Click(sender As Object, e As EventArgs) Handles btnSelecionarDiretorioSyngenta.Click
        UtilPDVSinc.SelecionarDiretorio(txtDiretorioSalvarSyngenta)
    End Sub
End Class
