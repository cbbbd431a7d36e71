' Declares the entry points of InterfaceEpsonNF64.dll as shared native calls for Epson_64
' printers. They cover serial setup, the port, text, cutting, raw commands, status, barcodes, QR
' codes, bitmaps, logging, cheques and MICR reading. Impressao uses IniciaPorta, FechaPorta,
' ImprimeTextoTag, ComandoTX and Le_Status; the other members can be called on the class directly.
' The member set and signatures match Epson32, so any change here must be made there too.
Namespace Impressao.Impressoras
Public Class Epson64

#Region "Propriedades e Métodos Públicos"

    ''' <summary>
    ''' Holds the same name that each Lib clause spells out, so renaming the library means editing
    ''' every clause as well as this constant.
    ''' </summary>
    Public Const DLL_EPSON As String = "InterfaceEpsonNF64.dll"

    Public Declare Function ConfiguraTaxaSerial Lib "InterfaceEpsonNF64.dll" (ByVal dwTaxa As Integer) As Integer
    ''' <summary>
    ''' A Declare with no charset modifier marshals String arguments as ANSI, so port names and
    ''' texts are converted from .NET strings before they reach the library.
    ''' </summary>
    Public Declare Function IniciaPorta Lib "InterfaceEpsonNF64.dll" (ByVal pszPorta As String) As Integer
    Public Declare Function FechaPorta Lib "InterfaceEpsonNF64.dll" () As Integer
    Public Declare Function ImprimeTexto Lib "InterfaceEpsonNF64.dll" (ByVal pszTexto As String) As Integer
    Public Declare Function ImprimeTextoTag Lib "InterfaceEpsonNF64.dll" (ByVal pszTexto As String) As Integer
    Public Declare Function FormataTX Lib "InterfaceEpsonNF64.dll" (ByVal pszTexto As String, ByVal dwTipoLetra As Integer, ByVal dwItalico As Integer, ByVal dwSublinhado As Integer, ByVal dwExpandido As Integer, ByVal dwEnfatizado As Integer) As Integer
    Public Declare Function AcionaGuilhotina Lib "InterfaceEpsonNF64.dll" (ByVal dwTipoCorte As Integer) As Integer
    ''' <summary>
    ''' Takes raw bytes plus an explicit count. AbreGaveta passes its four-byte array together with
    ''' that array's Length, so the count always matches the data sent.
    ''' </summary>
    Public Declare Function ComandoTX Lib "InterfaceEpsonNF64.dll" (ByVal pszComando() As Byte, ByVal dwTamanho As Integer) As Integer
    ''' <summary>
    ''' Impressao.StatusPapel reads this value: 5 gives the low-paper warning, 32 the no-paper
    ''' warning, 9 the open-cover warning, and any other value gives no message.
    ''' </summary>
    Public Declare Function Le_Status Lib "InterfaceEpsonNF64.dll" () As Integer
    Public Declare Function Le_Status_Gaveta Lib "InterfaceEpsonNF64.dll" () As Integer
    Public Declare Function ConfiguraCodigoBarras Lib "InterfaceEpsonNF64.dll" (ByVal dwAltura As Integer, ByVal dwLargura As Integer, ByVal dwHRI As Integer, ByVal dwFonte As Integer, ByVal dwMargem As Integer) As Integer
    Public Declare Function ImprimeCodigoBarrasCODABAR Lib "InterfaceEpsonNF64.dll" (ByVal pszCodigo As String) As Integer

    Public Declare Function ImprimeCodigoBarrasCODE128 Lib "InterfaceEpsonNF64.dll" (ByVal pszCodigo As String) As Integer
    Public Declare Function ImprimeCodigoBarrasCODE39 Lib "InterfaceEpsonNF64.dll" (ByVal pszCodigo As String) As Integer
    Public Declare Function ImprimeCodigoBarrasCODE93 Lib "InterfaceEpsonNF64.dll" (ByVal pszCodigo As String) As Integer
    Public Declare Function ImprimeCodigoBarrasEAN13 Lib "InterfaceEpsonNF64.dll" (ByVal pszCodigo As String) As Integer
    Public Declare Function ImprimeCodigoBarrasEAN8 Lib "InterfaceEpsonNF64.dll" (ByVal pszCodigo As String) As Integer
    Public Declare Function ImprimeCodigoBarrasITF Lib "InterfaceEpsonNF64.dll" (ByVal pszCodigo As String) As Integer
    Public Declare Function ImprimeCodigoBarrasUPCA Lib "InterfaceEpsonNF64.dll" (ByVal pszCodigo As String) As Integer
    Public Declare Function ImprimeCodigoBarrasUPCE Lib "InterfaceEpsonNF64.dll" (ByVal pszCodigo As String) As Integer
    Public Declare Function ImprimeCodigoBarrasPDF417 Lib "InterfaceEpsonNF64.dll" (ByVal dwCorrecao As Integer, ByVal dwAltura As Integer, ByVal dwLargura As Integer, ByVal dwColunas As Integer, ByVal pszCodigo As String) As Integer
    Public Declare Function ImprimeCodigoQRCODE Lib "InterfaceEpsonNF64.dll" (ByVal dwRestauracao As Integer, ByVal dwModulo As Integer, ByVal dwTipo As Integer, ByVal dwVersao As Integer, ByVal dwModo As Integer, ByVal pszCodigo As String) As Integer
    Public Declare Function GerarQRCodeArquivo Lib "InterfaceEpsonNF64.dll" (ByVal pszFileName As String, ByVal pszDados As String) As Integer
    Public Declare Function ImprimeBmpEspecial Lib "InterfaceEpsonNF64.dll" (ByVal pszFileName As String, ByVal dwX As Integer, ByVal dwY As Integer, ByVal dwAngulo As Integer) As Integer
    Public Declare Function Habilita_Log Lib "InterfaceEpsonNF64.dll" (ByVal dwEstado As Integer, ByVal pszCaminho As String) As Integer
    Public Declare Function ImprimeCheque Lib "InterfaceEpsonNF64.dll" (ByVal szIndice As String, ByVal szValor As String, ByVal szData As String, ByVal szPara As String, ByVal szCidade As String, ByVal szAdicional As String) As Integer
    Public Declare Function LeMICR Lib "InterfaceEpsonNF64.dll" (ByVal pszCodigo As String) As Integer

#End Region
End Class
End Namespace
