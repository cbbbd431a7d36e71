' Single-row data source that carries the raw QR code image bytes.
Namespace Impressao.QRCodePix.ModelView
Public Class MV_ImpressaoQrCodePix
    Public Property QRCodePix As Byte()
End Class
End Namespace
