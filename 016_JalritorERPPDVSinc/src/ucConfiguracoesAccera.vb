''' <summary>
''' Settings control that holds one lazily created shared instance and hands the directory-picking
''' click to a shared helper, giving it the save-path text box.
''' </summary>
Public Class ucConfiguracoesAccera
    Public Shared _intance As ucConfiguracoesAccera
    Public Shared ReadOnly Property Instance As ucConfiguracoesAccera
        Get
            ' Builds the control on first access only; every later call returns the same object.
            If _intance Is Nothing Then
                _intance = New ucConfiguracoesAccera
            End If
            Return _intance
        End Get
    End Property
    Private Sub BtnSelecionarDiretorioAccera_Click(sender As Object, e As EventArgs) Handles btnSelecionarDiretorioAccera.Click
        UtilPDVSinc.SelecionarDiretorio(txtDiretorioSalvarAccera)
    End Sub
End Class
