' Collects an amount for a cash movement in a dialog whose colours come from MOD_PDV. For Sangria
' and Suprimento movements, it also collects a note and a cash or cheque choice. The caller passes
' the movement kind and title to the constructor, and the Load handler reshapes the form for that
' kind. Enter moves focus through the visible inputs to btnAdicionar, whose click reports OK. The
' caller then reads the three getters, which read the controls directly.
Imports System.ComponentModel
Imports Jalritor.Util
Imports Jalritor.Util.Forms

Public Class frmCaixaValores
    Private modiPDV As New MOD_PDV

    ''' <summary>
    ''' Set once by the constructor and read only by the Load handler to choose the layout.
    ''' </summary>
    Private TipoMov As TipoMovimento

    Enum TipoMovimento
        <Description("Abertura")>
        Abertura = 1
        <Description("Sangria")>
        Sangria = 2
        <Description("Suprimento")>
        Suprimento = 3
    End Enum

    Public Sub New(ByVal TipoMovimento As TipoMovimento, ByVal Titulo As String)

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Me.TipoMov = TipoMovimento
        Me.Text = Titulo
    End Sub

    Private Sub frmCaixaValores_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Me.Activate()
        Me.BackColor = modiPDV.Cor1
        Me.ShowInTaskbar = True
        Me.WindowState = FormWindowState.Normal
        Me.StartPosition = FormStartPosition.CenterScreen

        Me.Show()

        Me.txtValor.BackColor = modiPDV.Cor5()
        Me.txtObservacao.BackColor = modiPDV.Cor5()
        Me.btnAdicionar.BackColor = modiPDV.Cor3()

        lblObservacao.Visible = True
        txtObservacao.Visible = True
        ' These defaults serve Sangria and Suprimento; only the Abertura branch below overrides
        ' them.
        pnlTipoLancamento.Visible = False

        Select Case Me.TipoMov
            Case TipoMovimento.Abertura
                ' Abertura asks only for the amount, so the note and payment panel are hidden and
                ' the form shrinks to 380 by 160 with the button moved up into the freed space.
                lblObservacao.Visible = False
                txtObservacao.Visible = False
                Me.Width = 380
                Me.Height = 160
                Me.btnAdicionar.Location = New Point(127, 67)
            Case TipoMovimento.Sangria
                pnlTipoLancamento.Visible = True
            Case Else
                pnlTipoLancamento.Visible = True
        End Select

        modiPDV.AjustarMensagemMenuFiscal(Me)
    End Sub

    Public Function GetValor() As Decimal
        Return modiPDV.FormataValor(modiPDV.RetornaZero(txtValor.Text), False)
    End Function

    Public Function GetObservacao() As String
        Return modiPDV.RetornaBranco(txtObservacao.Text)
    End Function

    Public Function GetTipoLancamento() As Integer
        ' Stays -1 when neither radio button is checked, as in Abertura where the panel is hidden.
        Dim RetTipoLanc As Integer = -1

        If rbtDinheiro.Checked Then
            RetTipoLanc = 0 'Efetivo
        ElseIf rbtCheque.Checked Then
            RetTipoLanc = 1 'Cheque
        End If

        Return RetTipoLanc
    End Function

    Private Sub AjustaTipoLancamento()
        If rbtDinheiro.Checked Then
            rbtCheque.Checked = False
        ElseIf rbtCheque.Checked Then
            rbtDinheiro.Checked = False
        End If
    End Sub

#Region "Eventos"
    Private Sub txtValor_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtValor.KeyPress
        ValidacoesHelper.ValidaCampo(sender, e, btnAdicionar, Util.Forms.TipoDeCampo.Decimal, Nothing)
        ' Enter moves focus to the next control still shown; a control inside the hidden
        ' pnlTipoLancamento reports Visible as False, so in Abertura focus jumps straight to
        ' btnAdicionar.
        If e.KeyChar = Chr(13) Then
            If rbtDinheiro.Visible Then
                rbtDinheiro.Select()
            ElseIf rbtCheque.Visible Then
                rbtCheque.Select()
            ElseIf txtObservacao.Visible Then
                txtObservacao.Select()
            Else
                btnAdicionar.Select()
            End If
        End If
    End Sub
    Private Sub txtObservacao_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtObservacao.KeyPress
        If e.KeyChar = Chr(13) Then
            btnAdicionar.Select()
        End If
    End Sub
    Private Sub btnAdicionar_Click(sender As Object, e As EventArgs) Handles btnAdicionar.Click
        ' Assigning DialogResult closes a form shown with ShowDialog and returns OK to the caller,
        ' which then reads the getters.
        Me.DialogResult = Windows.Forms.DialogResult.OK
    End Sub
    Private Sub rbtDinheiro_ControlRemoved(sender As Object, e As ControlEventArgs) Handles rbtDinheiro.ControlRemoved
        AjustaTipoLancamento()
    End Sub
    ''' <summary>
    ''' Clearing the other button keeps at most one payment kind checked, so GetTipoLancamento sees
    ''' a single choice.
    ''' </summary>
    Private Sub rbtCheque_CheckedChanged(sender As Object, e As EventArgs) Handles rbtCheque.CheckedChanged
        AjustaTipoLancamento()
    End Sub
    Private Sub rbtDinheiro_KeyPress(sender As Object, e As KeyPressEventArgs) Handles rbtDinheiro.KeyPress
        If e.KeyChar = Chr(13) Then
            If txtObservacao.Visible Then
                txtObservacao.Select()
            Else
                btnAdicionar.Select()
            End If
        End If
    End Sub
    Private Sub rbtCheque_KeyPress(sender As Object, e As KeyPressEventArgs) Handles rbtCheque.KeyPress
        If e.KeyChar = Chr(13) Then
            If txtObservacao.Visible Then
                txtObservacao.Select()
            Else
                btnAdicionar.Select()
            End If
        End If
    End Sub
#End Region
End Class
