' Charges a sale's installments through a Pix web API, shows a QR code dialog for each one and
' records the returned payment link as that installment's transaction id. VerificaPagamentoPix
' skips installments that already have an id, uses RetornaIntegradorBandeira to keep only card
' brands set up for the Pix integrator, and calls CriarCobrancaPix. CriarCobrancaPix posts to the
' API and passes the pipe-delimited reply to AbreQrCode. Failures come back as strings starting
' with "Erro: ". The installment list is written to file after every pass.
Imports System.Windows.Forms
Imports Jalritor.ERP.PDV.Entidades
Imports Jalritor.Util.API
Imports Jalritor.Util
Imports Jalritor.Util.Forms

Public Class MOD_Pix

    Private modiPDV As New MOD_PDV
    Private _parcelasVenda As List(Of ParcelasVenda)
    Private _codCliente As Integer

    ''' <summary>
    ''' VerificaPagamentoPix and VerificaPagamentoPixConfirmado both iterate _parcelasVenda, so they
    ''' need a list passed here.
    ''' </summary>
    Public Sub New(Optional parcelasVenda As List(Of ParcelasVenda) = Nothing, Optional codCliente As Integer = 0)
        MyBase.New()
        If Not IsNothing(parcelasVenda) Then
            _parcelasVenda = parcelasVenda
        End If
        _codCliente = codCliente
    End Sub

    Public Function CriarCobrancaPix(codBandeiraCartao As Integer, valor As Decimal) As String
        Dim strEmpresa As String = "?codEmpresa=" & modiPDV.Configuracao.CodEmpresas.ToString
        Dim strBandeira As String = "&codBandeira=" & codBandeiraCartao.ToString
        Dim strValor As String = "&valor=" & Format(valor, "#,##0.00")
        Dim strCliente As String = "&codCliente=" & _codCliente.ToString
        ' The API base is built from the configured web service URL: it is upper-cased and the
        ' asmx file name is swapped for "API", so ".../WS_ALVOLIN.ASMX" becomes ".../API".
        Dim _url As String = modiPDV.Configuracao.URLWebService.ToUpper.Replace("WS_ALVOLIN.ASMX", "API")
        Dim _method As String = "Pix/CriarCobranca"
        Dim retorno As String = ""

        Dim wc As New Jalritor.Util.Forms.WaitCursor
        Using wc
            wc.SetCursorAllForms(Cursors.WaitCursor)

            Try
                ' Every parameter travels in the query string, and the POST body is empty; the
                ' configured token is sent as a bearer header.
                retorno = New Jalritor.Util.API.Comunicacao(_url, "/" & _method & strEmpresa & strBandeira & strValor & strCliente, "").
                asAuthenticationHeaderBaerer(modiPDV.Configuracao.token).
                PostJsonAsync("", Nothing)
                ' The reply arrives as a JSON string literal, so its double quotes are stripped
                ' before it is split.
                retorno = Replace(retorno, Chr(34), "")
            Catch ex As Exception
                ' Exceptions are turned into "Erro: " text, which callers inspect instead of
                ' catching.
                Return "Erro: " & modiPDV.DesserializarErroPix(ex.Message)
            End Try
        End Using
        Return AbreQrCode(retorno, codBandeiraCartao, valor)
    End Function

    Private Function AbreQrCode(retorno As String, codBandeirasCartao As Integer, valor As Decimal) As String
        ' The reply must be "link|imageUrl|chargeId|invoiceId". Fewer than four fields, or a
        ' non-numeric fourth field, throws here.
        Dim idFatura As Integer = CInt(Split(retorno, "|")(3))
        Dim idCobranca As String = Split(retorno, "|")(2)
        Dim urlImagemQrCode As String = Split(retorno, "|")(1)
        Dim linkPagamento As String = Split(retorno, "|")(0)

        Dim formQrCode As frmQrCodePix = Nothing
        Dim descErp As String = modiPDV.PegaCampo("TAB_Empresas", "Descricao", modiPDV.Configuracao.CodEmpresas, "", "Cod")

        If IsNothing(formQrCode) Then
            Dim descricao As String = descErp & Environment.NewLine
            Dim strValor As String = "R$ " & Format(valor, "#,##0.00")
            formQrCode = New frmQrCodePix(descricao, strValor, urlImagemQrCode, linkPagamento, codBandeirasCartao, idCobranca, idFatura)
            Using formQrCode
                formQrCode.ShowDialog()

                ' Only a dialog that reports a concluded payment yields the link. Closing the
                ' dialog otherwise falls through to the error string.
                If formQrCode._pagamentoConcluido Then
                    Return linkPagamento
                End If
            End Using
        End If
        Return "Erro: Não foi possível identificar o pagamento da cobrança Pix."
    End Function

    Public Function VerificaPagamentoPix() As String
        Dim retorno As String = String.Empty
        Dim integrador As Jalritor.Util.TipoIntegrador
        ' Installments that already have an id are skipped, so a repeated call resumes after the
        ' last charged installment.
        For Each pV As ParcelasVenda In _parcelasVenda

            If Not String.IsNullOrWhiteSpace(pV.IDTransacaoPix) Then
                Continue For
            End If

            'Verifica o integrador da bandeira
            integrador = RetornaIntegradorBandeira(pV.CodBandeirasCartao)
            If integrador = Jalritor.Util.TipoIntegrador.Pix Then
                retorno = CriarCobrancaPix(pV.CodBandeirasCartao, pV.Valor)
                ' A success stores the link and clears retorno. The first error stops the loop,
                ' leaves later installments uncharged and is returned.
                If modiPDV.VerificaErro(retorno) = "" Then
                    pV.IDTransacaoPix = retorno
                    retorno = String.Empty
                Else
                    Exit For
                End If
            End If
        Next
        ' This runs even after Exit For, so ids obtained before a failure are persisted.
        Serializacao(Of ParcelasVenda).Serialize(_parcelasVenda, Enumerados.pathArquivo.ParcelasVenda)
        Return retorno
    End Function

    ''' <summary>
    ''' Returns True as soon as any one installment has a Pix id, not only when all of them do.
    ''' </summary>
    Public Function VerificaPagamentoPixConfirmado() As Boolean
        For Each parcela As ParcelasVenda In _parcelasVenda
            If Not (String.IsNullOrWhiteSpace(parcela.IDTransacaoPix)) Then
                Return True
            End If
        Next
        Return False
    End Function

    Public Function RetornaIntegradorBandeira(codBandeira As Integer) As Jalritor.Util.TipoIntegrador
        Dim integrador As Jalritor.Util.TipoIntegrador

        ' Brand code 0 maps to Nenhum without a table lookup. Other codes read the integer
        ' TipoIntegrador from TAB_BandeirasCartao and cast it to the enum.
        If codBandeira = 0 Then
            integrador = Jalritor.Util.TipoIntegrador.Nenhum
        Else
            Dim _integrador As Integer = Evvavex.Util.ConversorHelper.Int(modiPDV.PegaCampo("TAB_BandeirasCartao", "TipoIntegrador", codBandeira, "", "Cod"))
            integrador = CType(_integrador, Jalritor.Util.TipoIntegrador)
        End If
        Return integrador
    End Function
End Class
