''' <summary>
''' User control reached through one shared instance; its button passes
''' txtDiretorioSalvarLorealAccera to UtilPDVSinc.SelecionarDiretorio for directory selection.
''' </summary>
Public Class ucConfiguracoesLorealAccera
    Public Shared _intance As ucConfiguracoesLorealAccera

    Public Shared ReadOnly Property Instance() As ucConfiguracoesLorealAccera
        Get
            ' Built on first read, then reused; because _intance is public, assigning it elsewhere
            ' changes what Instance returns.
            If _intance Is Nothing Then _intance = New ucConfiguracoesLorealAccera()
            Return _intance
        End Get
    End Property

    Private Sub BtnSelecionarDiretorioLorealAccera_Click(sender As Object, e As EventArgs) Handles btnSelecionarDiretorioLorealAccera.Click
        UtilPDVSinc.SelecionarDiretorio(txtDiretorioSalvarLorealAccera)
    End Sub
End Class
