''' <summary>
''' Keeps a single shared instance of this control, created on first use, and passes its directory
''' text box to a shared helper when the button is clicked.
''' </summary>
Public Class ucConfiguracoesDow
    Public Shared _intance As ucConfiguracoesDow

    Public Shared ReadOnly Property Instance As ucConfiguracoesDow
        Get
            ' Every later read returns this same object, so its field values carry over between
            ' uses.
            If _intance Is Nothing Then
                _intance = New ucConfiguracoesDow
            End If
            Return _intance
        End Get
    End Property

    Private Sub BtnSelecionarDiretorioDow_Click(sender As Object, e As EventArgs) Handles btnSelecionarDiretorioDow.Click
        UtilPDVSinc.SelecionarDiretorio(txtDiretorioSalvarDow)
    End Sub
End Class
