''' <summary>
''' Keeps one shared instance of this control, created on first access to Instance, and passes its
''' txtDiretorioSigi text box to UtilPDVSinc.SelecionarDiretorio when the select-directory button is
''' clicked.
''' </summary>
Public Class ucConfiguracoesSigiAuryn

    Public Shared _intance As ucConfiguracoesSigiAuryn

    Public Shared ReadOnly Property Instance As ucConfiguracoesSigiAuryn
        Get
            If _intance Is Nothing Then
                _intance = New ucConfiguracoesSigiAuryn
            End If
            Return _intance
        End Get
    End Property

    Private Sub BtnSelecionarDiretorioSigi_Click(sender As Object, e As EventArgs) Handles btnSelecionarDiretorioSigi.Click
        UtilPDVSinc.SelecionarDiretorio(txtDiretorioSigi)
    End Sub
End Class
