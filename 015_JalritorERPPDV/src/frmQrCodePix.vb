' Shows a Pix charge as a QR code with a countdown and polls a web service until the charge is
' paid or time runs out. The constructor draws the image, sets a deadline and starts two timers:
' one updates the countdown and closes the form once payment is flagged or the deadline passes,
' the other starts background queries that set _pagamentoConcluido. Fechar clears the transaction
' id, so the final query from the Closed handler goes out only when the user closes the window.
' The copy-paste code can be copied, and the image can be printed.
Imports System.Drawing.Imaging
Imports System.IO
Imports System.Threading
Imports Evvavex.Util
Imports Jalritor.ERP.PDV.Impressao.QRCodePix
Imports Jalritor.Util
Imports Jalritor.Util.API
Imports Jalritor.Util.Forms
Imports Jalritor.Util.Forms.Impressao
Imports Jalritor.Util.UI

Public Class frmQrCodePix
    ''' <summary>
    ''' Supplies the colors, printer model, company code, service address and token used throughout
    ''' the form.
    ''' </summary>
    Dim modiPDV As New MOD_PDV
    Private Sub frmQrCodePix_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Me.StartPosition = FormStartPosition.CenterScreen
        Me.Activate()
        Me.BackColor = modiPDV.Cor1()
        btnAdicionar.BackColor = modiPDV.Cor3()
    End Sub

    ''' <summary>
    ''' The countdown is recomputed from this absolute deadline on each tick rather than
    ''' decremented, so late timer ticks do not make it drift.
    ''' </summary>
    Private _dataHoraFinal As Date
    Private _txId As String
    Dim _codBandeirasCartao As Integer
    Private _pixCopiaCola As String
    Public Sub New(empresa As String, valor As String, emv As String, txId As String, codBandeirasCartao As Integer, pixCopiaCola As String, tempoValidadePix As Integer)

        ' This call is required by the designer.
        InitializeComponent()

        lblEmpresa.Text = empresa
        lblValor.Text = valor
        Dim EMVQRCode As String = emv
        GeraImagem(EMVQRCode)
        lblTempoAtual.Text = tempoValidadePix
        _txId = txId

        ' With a validity of 300 the label holds 300 here, the deadline becomes now plus 300
        ' seconds, and the text is then wrapped as (300).
        _dataHoraFinal = Now.AddSeconds(ConversorHelper.Int(lblTempoAtual.Text))
        _codBandeirasCartao = codBandeirasCartao
        _pixCopiaCola = pixCopiaCola
        lblTempoAtual.Text = "(" & lblTempoAtual.Text & ")"
        tmrConsultaPagamento.Enabled = True
        tmrContagemRegressiva.Enabled = True
        ' The print button is hidden when no receipt printer is configured.
        btnImprimirQrCode.Visible = modiPDV.Configuracao.ModeloImpressora <> NF_e.ModeloImpressora_NFCE.SemImpressora
    End Sub

    Private Sub GeraImagem(valorQRCode As String)
        Dim stream = QRCodeHelper.GerarQRCode(valorQRCode, 240)


        ' A null stream leaves the picture without an image, so printing later does nothing.
        If stream Is Nothing Then
            picQrCode.Visible = False
        Else
            picQrCode.Visible = True
            picQrCode.Image = Image.FromStream(stream)
        End If
    End Sub

    Private Sub tmrContagemRegressiva_Tick(sender As Object, e As EventArgs) Handles tmrContagemRegressiva.Tick
        ' The background query only sets the flag, and this tick closes the form from the UI
        ' thread.
        If _pagamentoConcluido Then
            Fechar()
        End If

        AtualizaTempo()

    End Sub

    Private Sub AtualizaTempo()

        ' Seconds left are rounded by CInt, so 12.6 seconds shows (13). Once the rounded value is
        ' negative, the label reads (--) and the form closes.
        Dim dif As Integer = CInt((_dataHoraFinal - Now).TotalSeconds)
        Dim mensagem As String = "(" & dif.ToString() & ")"

        If dif < 0 Then
            mensagem = "(--)"
            Fechar()
        End If

        SetTempoAtual(mensagem)

    End Sub
    Private Sub SetTempoAtual(mensagem As String)
        lblTempoAtual.Text = mensagem
        Application.DoEvents()

    End Sub

    Private Sub Fechar()
        tmrConsultaPagamento.Enabled = False
        tmrContagemRegressiva.Enabled = False
        ' With the id cleared, any later query returns at once, including the one fired from the
        ' Closed handler.
        _txId = String.Empty
        Me.Close()
    End Sub

    Private _threadConsulta As Thread


    Private Sub tmrConsultaPagamento_Tick(sender As Object, e As EventArgs) Handles tmrConsultaPagamento.Tick

        ' Only one query thread runs at a time, so a tick that arrives while a request is still
        ' pending starts nothing.
        If _threadConsulta Is Nothing OrElse Not _threadConsulta.IsAlive Then
            _threadConsulta = New Thread(Sub()
                                             ConsultarCobrancaPix(False)
                                         End Sub)
            _threadConsulta.Start()
        End If

        Application.DoEvents()

    End Sub

    Public _pagamentoConcluido As Boolean
    Private Sub ConsultarCobrancaPix(fechandoJanela As Boolean)

        If String.IsNullOrWhiteSpace(_txId) Then
            Exit Sub
        End If

        Dim queryCodEmpresa As String = "?codEmpresa=" & modiPDV.Configuracao.CodEmpresas.ToString()
        Dim queryCodBandeira As String = "&codBandeira=" & _codBandeirasCartao.ToString()
        Dim queryTxId As String = "&txId=" & _txId
        ' Sent as lowercase true or false. Only the call from the Closed handler passes true.
        Dim queryMensagemExclusao As String = "&mensagemExclusao=" & fechandoJanela.ToString().ToLower()
        ' The whole address is uppercased, and a trailing "WS_ALVOLIN.ASMX" becomes "API".
        Dim url As String = modiPDV.Configuracao.URLWebService.ToUpper().Replace("WS_ALVOLIN.ASMX", "API")
        Dim path As String = "Pix/ConsultarCobranca"

        Dim status As String
        Try
            status = New Comunicacao(url, "/" & path & queryCodEmpresa & queryCodBandeira & queryTxId & queryMensagemExclusao).
                        asAuthenticationHeaderBaerer(modiPDV.Configuracao.token).GetAsync()

            ' The response text is mapped to StatusPix. Any other status, or a failed request or
            ' mapping, leaves the flag unchanged, and the next tick tries again.
            Dim statusPix As StatusPix = EnumHelper.RetornaEnum(Of StatusPix)(status)
            If statusPix = StatusPix.Pago Then
                _pagamentoConcluido = True
            End If
        Catch ex As Exception
            'Ignora mensagem gerada no retorno
        Finally
            Application.DoEvents()
        End Try

    End Sub

    Private Sub frmQrCodePix_Closed(sender As Object, e As EventArgs) Handles MyBase.Closed
        Using cursor As New WaitCursor
            cursor.SetCursorAllForms(Cursors.WaitCursor)
            ' This query runs only if Fechar has not cleared the id. The wait cursor covers the
            ' synchronous request.
            ConsultarCobrancaPix(True)
            tmrConsultaPagamento.Enabled = False
            tmrContagemRegressiva.Enabled = False
        End Using
        Application.DoEvents()
    End Sub

    Private Sub frmQrCodePix_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        Teclado(e.KeyValue, e.Alt, e.Control, e.Shift)
    End Sub

    Public Sub Teclado(Tecla As Integer, Alt As Boolean, Control As Boolean, Shift As Boolean)
        Select Case Tecla
            ' Key code 27 is Escape. Closing here goes through FormClosing and Closed, so the
            ' closing query is sent.
            Case 27 'ESC
                Me.Close()
        End Select
    End Sub

    Private Sub frmQrCodePix_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        If _threadConsulta IsNot Nothing AndAlso _threadConsulta.IsAlive Then
            _threadConsulta.Abort()
        End If
    End Sub

    Private Sub btnAdicionar_Click(sender As Object, e As EventArgs) Handles btnAdicionar.Click
        ' Copies the Pix copy-paste text that was passed to the constructor.
        Clipboard.SetDataObject(_pixCopiaCola)
    End Sub

    Private Sub btnImprimirQrCode_Click(sender As Object, e As EventArgs) Handles btnImprimirQrCode.Click
        ImprimirQrCode()
    End Sub

    Private Sub ImprimirQrCode()
        If picQrCode.Image Is Nothing Then
            Exit Sub
        End If
        Using img As New MemoryStream()
            ' The displayed QR image is re-encoded as PNG bytes for the receipt layout.
            picQrCode.Image.Save(img, ImageFormat.Png)
            Dim qrCode As New QRCodePix(img.ToArray())
            ' Only these two printer models are handled, and any other model prints nothing.
            Select Case modiPDV.Configuracao.ModeloImpressora
                Case NF_e.ModeloImpressora_NFCE.ElginI9
                    Dim r As New ReportViewer
                    r.Gerar(qrCode.GerarBytes)
                Case NF_e.ModeloImpressora_NFCE.ElginI7
                    ' The generated local report is printed directly to the configured NFC-e
                    ' printer by name.
                    Dim r As ReportPrintDocument = New ReportPrintDocument(qrCode.GerarReport.LocalReport, modiPDV.Configuracao.ImpressoraNFCe)
                    r.PrinterSettings.PrinterName = modiPDV.Configuracao.ImpressoraNFCe
                    r.Print()
            End Select
        End Using

    End Sub
End Class
