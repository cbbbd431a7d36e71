' Shown after closing a sale timed out, this form lets the operator either print a note already
' recorded for the client or finalize the sale again. On load it asks MOD_PDV for the client's
' last note. If one is found, it shows the note's details, keeps its Cod in CodNotas and uses a
' taller layout with both buttons. Otherwise it uses a short layout with only the retry button.
' The choice leaves the form through DialogResult, FinalizarNovamente and CodNotas.
Imports Evvavex.Util

Public Class frmVendaFechamentoTimeOut
    ''' <summary>
    ''' Shadows hides any inherited member with this name. This instance supplies the colors, the
    ''' last-note query and the menu message adjustment.
    ''' </summary>
    Shadows modiPDV As New MOD_PDV
    Public CodClientes As Integer
    ''' <summary>
    ''' Stays 0 unless a note row is found and read without error, so 0 means there is no note to
    ''' print.
    ''' </summary>
    Public CodNotas As Integer = 0
    ''' <summary>
    ''' Becomes True only after the operator confirms the retry prompt.
    ''' </summary>
    Public FinalizarNovamente As Boolean = False
    Public Sub New(codClientes As Integer)
        ' Esta chamada é exigida pelo Windows Form Designer.
        InitializeComponent()
        Me.CodClientes = codClientes
        ' Adicione qualquer inicialização depois da chamada InitializeComponent().
    End Sub


    Private Sub frmCaixaValores_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Me.Activate()
        Try
            Me.BackColor = modiPDV.Cor1
            txtRetorno.ForeColor = modiPDV.Cor4
            txtRetorno.BackColor = modiPDV.Cor1
            txtInstrucoes.ForeColor = modiPDV.Cor4
            txtInstrucoes.BackColor = modiPDV.Cor1
            txtInformacoesNota.ForeColor = modiPDV.Cor4
            txtInformacoesNota.BackColor = modiPDV.Cor1

            txtRetorno.Text = String.Empty
            txtInformacoesNota.Text = String.Empty
            txtInstrucoes.Text = String.Empty

            txtInformacoesNota.Visible = True
            btnImprimir.Visible = True

            txtRetorno.ScrollBars = ScrollBars.None
            txtInstrucoes.ScrollBars = ScrollBars.None
            txtInformacoesNota.ScrollBars = ScrollBars.Vertical

            Dim dt = modiPDV.RetornaUltimaNotaCliente(Me.CodClientes)

            ' Both a table and at least one row are required. An empty result takes the short
            ' layout. A failing query lands in the Catch block instead.
            If dt.Tables.Count > 0 AndAlso dt.Tables(0).Rows.Count > 0 Then

                Me.Height = 335

                txtRetorno.Text = "Excedeu o tempo de comunicação com o servidor, logo não identificamos se a nota atual foi finalizada." & System.Environment.NewLine & System.Environment.NewLine
                txtRetorno.Text &= "Encontramos uma nota com essas informações:"
                txtRetorno.Height = 60
                txtRetorno.Font = New Font("size", 12)

                txtInstrucoes.Text = "Verifique se as informações são referente a nota que está finalizando e clique em imprimir para gerar a impressão ou clique em finalizar novamente para gerar a venda."
                txtInstrucoes.Height = 40
                txtInstrucoes.Font = New Font("size", 12)
                txtInstrucoes.Location = New System.Drawing.Point(11, 190)

                ' Only the first returned row is shown and used.
                txtInformacoesNota.Text = "Cliente:     " & dt.Tables(0).Rows(0)("CodClientes") & " - " & dt.Tables(0).Rows(0)("Cliente") & System.Environment.NewLine
                txtInformacoesNota.Text += "Número:    " & dt.Tables(0).Rows(0)("NumeroNota") & System.Environment.NewLine
                txtInformacoesNota.Text += "Valor:        R$ " & FormatHelper.Valor(dt.Tables(0).Rows(0)("Valor")) & System.Environment.NewLine
                txtInformacoesNota.Text += "Data hora: " & FormatHelper.DataHora(dt.Tables(0).Rows(0)("Data"))
                txtInformacoesNota.Height = 100
                txtInformacoesNota.Font = New Font("size", 16, FontStyle.Bold)

                btnImprimir.Location = New System.Drawing.Point(486, 245)
                btnFinalizarNovamente.Location = New System.Drawing.Point(605, 245)

                ' Assigned last, so any earlier failure leaves CodNotas at 0. A value that cannot
                ' convert to Integer also throws into the Catch block.
                Me.CodNotas = dt.Tables(0).Rows(0)("Cod")
            Else
                Me.Height = 170
                txtRetorno.Text = "Excedeu o tempo de comunicação com o servidor, por esse motivo a nota atual não foi finalizada." & System.Environment.NewLine & System.Environment.NewLine
                txtRetorno.Height = 60
                txtRetorno.Font = New Font("size", 12)

                txtInstrucoes.Text = "Clique em finalizar novamente para gerar a venda."
                txtInstrucoes.Height = 20
                txtInstrucoes.Font = New Font("size", 12)
                txtInstrucoes.Location = New System.Drawing.Point(11, 55)

                btnImprimir.Visible = False
                txtInformacoesNota.Visible = False
                btnFinalizarNovamente.Location = New System.Drawing.Point(605, 80)
            End If
        Catch ex As Exception
            ' After any error the print option is hidden, and only finalizing again remains.
            btnImprimir.Visible = False
            MessageBox.Show(ex.Message, "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
        ' Runs after the Try block whether or not it failed.
        modiPDV.AjustarMensagemMenuFiscal(Me)

    End Sub

    Private Sub btnFinalizarNovamente_Click(sender As Object, e As EventArgs) Handles btnFinalizarNovamente.Click
        ' Button2 makes No the default, so pressing Enter does not trigger a new finalization.
        If MessageBox.Show("Deseja realizar a Finalização da Nota?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = _
            System.Windows.Forms.DialogResult.Yes Then
            FinalizarNovamente = True
            ' Setting DialogResult on a modally shown form closes it.
            Me.DialogResult = Windows.Forms.DialogResult.OK
        End If
    End Sub

    Private Sub btnImprimir_Click(sender As Object, e As EventArgs) Handles btnImprimir.Click
        ' OK with FinalizarNovamente still False is what tells a print request apart from a retry.
        Me.DialogResult = Windows.Forms.DialogResult.OK
    End Sub
End Class
