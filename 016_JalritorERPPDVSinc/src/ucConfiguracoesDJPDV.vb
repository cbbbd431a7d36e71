''' <summary>
''' Holds the read and write directory settings: each browse button passes its own text box to
''' UtilPDVSinc.SelecionarDiretorio, and callers share one instance through Instance.
''' </summary>
Public Class ucConfiguracoesDJPDV

    Public Shared _intance As ucConfiguracoesDJPDV

    Public Shared ReadOnly Property Instance() As ucConfiguracoesDJPDV
        Get
            ' The control is created on first access, and later calls return that same control.
            If (_intance Is Nothing) Then _intance = New ucConfiguracoesDJPDV
            Return _intance
        End Get
    End Property

    Private Sub BtnSelecionarDiretorioLeituraDJPDV_Click(sender As Object, e As EventArgs) Handles btnSelecionarDiretorioLeituraDJPDV.Click
        UtilPDVSinc.SelecionarDiretorio(txtDiretorioLeituraDJPDV)
    End Sub

    Private Sub BtnSelecionarDiretorioGravacaoDJPDV_Click(sender As Object, e As EventArgs) Handles btnSelecionarDiretorioGravacaoDJPDV.Click
        UtilPDVSinc.SelecionarDiretorio(txtDiretorioGravacaoDJPDV)
    End Sub
End Class
