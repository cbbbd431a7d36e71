''' <summary>
''' Keeps one lazily created shared instance and lets a button fill the read-directory text box
''' through a shared directory-picking helper.
''' </summary>
Public Class ucConfiguracoesImpPreVenda
    Public Shared ReadOnly Property Instance() As ucConfiguracoesImpPreVenda
        Get
            If _intance Is Nothing Then
                _intance = New ucConfiguracoesImpPreVenda
            End If
            Return _intance
        End Get
    End Property
    Public Shared _intance As ucConfiguracoesImpPreVenda

    Private Sub BtnSelecionarDiretorioLeituraImpPreVenda_Click(sender As Object, e As EventArgs) Handles btnSelecionarDiretorioLeituraImpPreVenda.Click
        ' The helper receives the text box itself, and this handler does no checks of its own on
        ' the path.
        UtilPDVSinc.SelecionarDiretorio(txtDiretorioLeituraImpPreVenda)
    End Sub
End Class
