' Settings form that loads its values when opened, saves them on OK and closes without saving on
' Cancel.
Partial Public Class frmConfiguracoes
    Inherits System.Windows.Forms.Form

    Private Sub frmConfiguracoes_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Activate()
        ' modiPDV must be created here, before AjustarMensagemMenuFiscal is called on it.
        modiPDV = New MOD_PDV
        modiDB = New MOD_DB

        CarregaConfiguracoes()

        modiPDV.AjustarMensagemMenuFiscal(Me)
    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        ' OK saves but does not close the form here.
        GravarConfiguracoes()
    End Sub

    Private Sub btnCancelar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancelar.Click
        Me.Close()
    End Sub

End Class
