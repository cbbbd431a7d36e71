''' <summary>
''' Keeps one lazily created shared instance of this control; its button handler hands the
''' save-directory text box to UtilPDVSinc.SelecionarDiretorio.
''' </summary>
Public Class ucConfiguracoesTELTENIX
    Public Shared _intance As ucConfiguracoesTELTENIX
    Public Shared ReadOnly Property Instance() As ucConfiguracoesTELTENIX

        Get

            ' An instance is built only while the shared field is still Nothing, so all callers
            ' share one.
            If (_intance Is Nothing) Then
                _intance = New ucConfiguracoesTELTENIX()
            End If

            Return _intance
        End Get

    End Property

    Private Sub BtnSelecionarDiretorioTELTENIX_Click(sender As Object, e As EventArgs) Handles btnSelecionarDiretorioTELTENIX.Click

        UtilPDVSinc.SelecionarDiretorio(txtDiretorioSalvarTELTENIX)

    End Sub
End Class
