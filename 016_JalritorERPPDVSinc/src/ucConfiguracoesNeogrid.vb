''' <summary>
''' Keeps one shared instance of this user control, created on first use, and hands the directory
''' text box to a shared helper when the select button is clicked.
''' </summary>
Public Class ucConfiguracoesNeogrid
    Public Shared _intance As ucConfiguracoesNeogrid

    Public Shared ReadOnly Property Instance As ucConfiguracoesNeogrid

        Get

            ' The first call creates the instance; later calls return that same object.
            If _intance Is Nothing Then

                _intance = New ucConfiguracoesNeogrid()

            End If

            Return _intance


        End Get

    End Property

    Private Sub BtnSelecionarDiretorioNeoGrid_Click(sender As Object, e As EventArgs) Handles btnSelecionarDiretorioNeoGrid.Click

        UtilPDVSinc.SelecionarDiretorio(txtDiretorioSalvarNeoGrid)

    End Sub

End Class
