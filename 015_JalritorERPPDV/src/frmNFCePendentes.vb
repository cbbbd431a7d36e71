''' <summary>
''' NFC-e of the terminal not yet authorised (issued in contingency or refused): lists them
''' (MOD_PDV.RetornaNFCePendentes) and transmits the selected one again
''' (MOD_PDV.TransmiteNFCePendente).
''' </summary>
Public Class frmNFCePendentes
    Inherits System.Windows.Forms.Form

    Private modiPDV As New MOD_PDV
    ''' <summary>
    ''' Read-only, full-row and single selection, so CurrentRow is the one note that Transmitir
    ''' sends.
    ''' </summary>
    Private dgwNotas As New DataGridView With {.Dock = DockStyle.Fill, .ReadOnly = True, .AllowUserToAddRows = False, .SelectionMode = DataGridViewSelectionMode.FullRowSelect, .MultiSelect = False}
    Private WithEvents btnTransmitir As New Button With {.Text = "Transmitir (F2)", .Dock = DockStyle.Right, .Width = 160}
    Private WithEvents btnFechar As New Button With {.Text = "Fechar (Esc)", .Dock = DockStyle.Right, .Width = 160}
    Private lblMensagem As New Label With {.Dock = DockStyle.Fill, .TextAlign = ContentAlignment.MiddleLeft}

    Public Sub New()
        Me.Text = "NFC-e Pendentes"
        Me.Size = New Size(800, 450)
        Me.StartPosition = FormStartPosition.CenterParent
        ' KeyPreview lets F2 and Esc reach the form's KeyDown even while the grid has focus.
        Me.KeyPreview = True
        Dim rodape As New Panel With {.Dock = DockStyle.Bottom, .Height = 44}
        rodape.Controls.AddRange({lblMensagem, btnTransmitir, btnFechar})
        Me.Controls.Add(dgwNotas)
        Me.Controls.Add(rodape)
    End Sub

    Private Sub frmNFCePendentes_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Me.BackColor = modiPDV.Cor1
        btnTransmitir.BackColor = modiPDV.Cor3
        btnFechar.BackColor = modiPDV.Cor3
        CarregaNotas()
    End Sub

    Private Sub CarregaNotas()
        Dim notas = modiPDV.RetornaNFCePendentes()
        ' Only the first table of the returned set is shown. No set, or a set with no table,
        ' leaves the grid unbound, which counts as zero rows in the message below.
        dgwNotas.DataSource = If(notas IsNot Nothing AndAlso notas.Tables.Count > 0, notas.Tables(0), Nothing)
        lblMensagem.Text = If(dgwNotas.Rows.Count = 0, "Nenhuma NFC-e pendente.", dgwNotas.Rows.Count & " NFC-e pendente(s).")
    End Sub

    Private Sub btnTransmitir_Click(sender As Object, e As EventArgs) Handles btnTransmitir.Click
        If dgwNotas.CurrentRow Is Nothing Then Exit Sub
        modiPDV.DesabilitaForm(Me)
        ' The grid's source must have a Cod column, whose value is the key handed to
        ' TransmiteNFCePendente. The form is disabled around the call so that no second click
        ' lands while it runs.
        Dim retorno As String = modiPDV.TransmiteNFCePendente(CInt(dgwNotas.CurrentRow.Cells("Cod").Value))
        modiPDV.HabilitaForm(Me)
        Dim nota As Jalritor.NF_e.Entidade.NFe = Nothing
        Try
            ' The answer is either the note's XML or plain text. Text that does not deserialise
            ' leaves nota as Nothing, and the parse error is swallowed.
            nota = Jalritor.NF_e.UtilNFe.Serializacao.XMLParaClasse(Of Jalritor.NF_e.Entidade.NFe)(retorno)
        Catch
        End Try
        ' An unparsed answer is itself shown as the error. A parsed note shows its ErroRetornoPDV,
        ' and an empty one shows no message.
        Dim erro As String = If(nota Is Nothing, retorno, nota.ErroRetornoPDV)
        If Not String.IsNullOrEmpty(erro) Then MessageBox.Show(erro, "Atenção!", MessageBoxButtons.OK, MessageBoxIcon.Error)
        ' Reloads so that the list reflects what is still pending after the attempt, whether it
        ' succeeded or failed.
        CarregaNotas()
    End Sub

    Private Sub btnFechar_Click(sender As Object, e As EventArgs) Handles btnFechar.Click
        Me.Close()
    End Sub

    Private Sub frmNFCePendentes_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.F2 Then btnTransmitir.PerformClick()
        If e.KeyCode = Keys.Escape Then Me.Close()
    End Sub

End Class
