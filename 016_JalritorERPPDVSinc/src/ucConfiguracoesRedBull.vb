''' <summary>
''' Keeps one shared, lazily created instance of this control and hands its folder button off to a
''' shared helper tied to the path text box.
''' </summary>
Public Class ucConfiguracoesRedBull

    Public Shared _intance As ucConfiguracoesRedBull

    Public Shared ReadOnly Property Instance() As ucConfiguracoesRedBull
        Get
            ' Builds the control only while the public field is Nothing, so later calls get the
            ' same object unless code assigns the field directly.
            If (_intance Is Nothing) Then
                _intance = New ucConfiguracoesRedBull()
            End If
            Return _intance
        End Get
    End Property

    Private Sub BtnSelecionarDiretorioRedBull_Click(sender As Object, e As EventArgs) Handles btnSelecionarDiretorioRedBull.Click
        UtilPDVSinc.SelecionarDiretorio(txtDiretorioSalvarRedBull)
    End Sub

End Class
