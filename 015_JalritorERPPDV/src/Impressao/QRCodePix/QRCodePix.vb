' Builds a one-page report that shows a single QR code image, for display or export as PDF. The
' constructor puts the image bytes into a one-item list. GerarReport loads the embedded report
' definition and binds that list as its data source. GerarBytes reuses GerarReport and renders the
' result to PDF bytes.
Imports System.IO
Imports Microsoft.Reporting.WebForms
Imports Jalritor.ERP.PDV.Impressao.QRCodePix.ModelView

Namespace Impressao.QRCodePix
Public Class QRCodePix

    Private _modiPDV As New MOD_PDV
    Private listaQrCodePix As New List(Of MV_ImpressaoQrCodePix)
    Friend WithEvents _rptViewer As New ReportViewer

    Public Sub New(ByVal qrCode As Byte())
        ' The report binds a list, so even one image is wrapped in a list with a single element.
        listaQrCodePix.Add(New MV_ImpressaoQrCodePix With {.QRCodePix = qrCode})
    End Sub

    Public Function GerarReport() As ReportViewer

        _rptViewer.Visible = True
        Dim rptStream = New MemoryStream(My.Resources.Rec_Impressao.QrCodePix)
        _rptViewer.LocalReport.LoadReportDefinition(rptStream)
        ' Clearing first keeps repeated calls from piling up data sources; GerarBytes calls
        ' GerarReport again even if the caller already did.
        _rptViewer.LocalReport.DataSources.Clear()
        ' The data source name must match the dataset name inside the embedded report definition,
        ' or the report finds no rows.
        _rptViewer.LocalReport.DataSources.Add(New Microsoft.Reporting.WebForms.ReportDataSource("MV_ImpressaoQrCodePix", listaQrCodePix))
        _rptViewer.LocalReport.Refresh()

        ' Rnd() gives a value in [0, 1), so the prefix falls between 0 and just under 1000.
        Randomize()
        ' The display name becomes the suggested export file name, e.g. "423.71_05-03-2024".
        _rptViewer.LocalReport.DisplayName = $"{ Rnd() * 1000 }_{ DateTime.Now.ToString("dd-MM-yyyy") }"

        Return _rptViewer

    End Function

    Public Function GerarBytes() As Byte()

        ' With no printer model configured nothing is rendered, and the caller gets Nothing
        ' instead of a byte array.
        If _modiPDV.Configuracao.ModeloImpressora = NF_e.ModeloImpressora_NFCE.Nenhuma Then
            Return Nothing
        End If

        GerarReport()

        'Tamanho da Pagina
        Dim deviceInfo = "<DeviceInfo>"
        deviceInfo &= "<PageHeight>29.7cm</PageHeight>"
        deviceInfo &= "</DeviceInfo>"

        ' Only the page height is overridden (A4 height); the other device settings come from the
        ' report definition.
        Return _rptViewer.LocalReport.Render("PDF", deviceInfo, Nothing, Nothing, Nothing, Nothing, Nothing)

    End Function

End Class
End Namespace
