''' <summary>
''' Waits for the card payment on the POS terminal: sends the request, asks the terminal for the
''' transaction until it answers, and hands the answer (JSON of RetornoTransacaoPOS) to
''' CloseModal. Cancelar withdraws the request.
''' </summary>
Public Class frmPagamentoPOS
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Raised once by Fecha just before the form closes. The receiver reads Conteudo on success, or
    ''' Mensagem when Erro is set.
    ''' </summary>
    Public Event CloseModal(sender As Object, dados As Jalritor.Util.UI.SignalR.GerenciadorComunicacaoWeb.DadosComunicacao)

    Private ReadOnly _parametros As Jalritor.Integracoes.POS.Entidades.ParametrosSolicitarPagamento
    Private _acao As Jalritor.Integracoes.POS.Entidades.AcaoPos
    ''' <summary>
    ''' Polls the terminal every 2 seconds once the request has gone out.
    ''' </summary>
    Private WithEvents tmrConsulta As New Timer With {.Interval = 2000}
    Private WithEvents btnCancelar As New Button With {.Text = "Cancelar", .Dock = DockStyle.Bottom, .Height = 40}
    Private lblMensagem As New Label With {.Dock = DockStyle.Fill, .TextAlign = ContentAlignment.MiddleCenter, .Font = New Font("Segoe UI", 14.0!)}
    Private _dados As New Jalritor.Util.UI.SignalR.GerenciadorComunicacaoWeb.DadosComunicacao

    Public Sub New(parametros As Jalritor.Integracoes.POS.Entidades.ParametrosSolicitarPagamento)
        _parametros = parametros
        Me.Text = "Pagamento no POS"
        Me.Size = New Size(460, 220)
        Me.StartPosition = FormStartPosition.CenterScreen
        Me.FormBorderStyle = FormBorderStyle.FixedDialog
        ' Without the control box, the dialog ends only through Cancelar, an answer from the
        ' terminal or an exception.
        Me.ControlBox = False
        Me.Controls.Add(lblMensagem)
        Me.Controls.Add(btnCancelar)
    End Sub

    ''' <summary>
    ''' Fluent setter, to be called before the form is shown. The action is written into the shared
    ''' parameters that the request, the status queries and the cancellation all read.
    ''' </summary>
    Public Function Acao(acaoPos As Jalritor.Integracoes.POS.Entidades.AcaoPos) As frmPagamentoPOS
        _acao = acaoPos
        _parametros.AcaoPos = acaoPos
        Return Me
    End Function

    Private Sub frmPagamentoPOS_Shown(sender As Object, e As EventArgs) Handles MyBase.Shown
        lblMensagem.Text = "Aguardando o pagamento no POS..."
        ' Lets the label paint before the blocking request call.
        Application.DoEvents()
        Try
            _dados.Conteudo = New Jalritor.Integracoes.POS.POS(_parametros).SolicitarPagamento()
            tmrConsulta.Start()
        Catch ex As Exception
            Fecha(ex.Message, True)
        End Try
    End Sub

    Private Sub tmrConsulta_Tick(sender As Object, e As EventArgs) Handles tmrConsulta.Tick
        ' The timer is stopped while the query runs so that ticks cannot overlap. An empty answer
        ' restarts it, and any other text ends the wait as success.
        tmrConsulta.Stop()
        Try
            Dim retorno = New Jalritor.Integracoes.POS.POS(_parametros).VerificaStatusTransacao()
            If String.IsNullOrEmpty(retorno) Then
                tmrConsulta.Start()
            Else
                Fecha(retorno, False)
            End If
        Catch ex As Exception
            Fecha(ex.Message, True)
        End Try
    End Sub

    Private Sub btnCancelar_Click(sender As Object, e As EventArgs) Handles btnCancelar.Click
        tmrConsulta.Stop()
        Try
            ' A failure to withdraw the request is ignored, and the dialog still closes as an
            ' error.
            Call New Jalritor.Integracoes.POS.POS(_parametros).CancelarSolicitacaoPagamento()
        Catch
        End Try
        Fecha("Pagamento cancelado.", True)
    End Sub

    Private Sub Fecha(conteudo As String, erro As Boolean)
        ' On error the text goes to Mensagem and Conteudo is emptied. On success the answer goes
        ' to Conteudo, replacing what SolicitarPagamento returned.
        _dados.Conteudo = If(erro, "", conteudo)
        _dados.Mensagem = If(erro, conteudo, "")
        _dados.Erro = erro
        RaiseEvent CloseModal(Me, _dados)
        Me.Close()
    End Sub

End Class
