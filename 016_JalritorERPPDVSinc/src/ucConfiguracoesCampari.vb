''' <summary>
''' Keeps one lazily created shared instance of this control; its button handler passes the
''' save-directory text box to UtilPDVSinc.SelecionarDiretorio.
''' </summary>
Public Class ucConfiguracoesCampari
    Public Shared _intance As ucConfiguracoesCampari
    Public Shared ReadOnly Property Instance() As ucConfiguracoesCampari

        Get

            ' The first access creates the instance, and later accesses return that same object.
            If (_intance Is Nothing) Then
                _intance = New ucConfiguracoesCampari()
            End If

            Return _intance
        End Get

    End Property

    Private Sub BtnSelecionarDiretorioCampari_Click(sender As Object, e As EventArgs) Handles btnSelecionarDiretorioCampari.Click

        UtilPDVSinc.SelecionarDiretorio(txtDiretorioSalvarCampari)

    End Sub
End Class
