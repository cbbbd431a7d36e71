' Binds the four DarumaFrameWork64.dll calls that Impressao uses for Daruma_64 printers: port
' lookup, product selection, text printing and the drawer. DLL_DARUMA repeats the library name
' that each Lib clause spells out.
Namespace Impressao.Impressoras
Public Class Daruma64

#Region "Propriedades e Métodos Públicos"

    Public Const DLL_DARUMA As String = "DarumaFrameWork64.dll"
    Public Declare Function eBuscarPortaVelocidade_DUAL_DarumaFramework Lib "DarumaFrameWork64.dll" () As Integer
    Public Declare Function eDefinirProduto_Daruma Lib "DarumaFrameWork64.dll" (ByVal sProduto As String) As Integer
    Public Declare Function iImprimirTexto_DUAL_DarumaFramework Lib "DarumaFrameWork64.dll" (ByVal stTexto As String, ByVal iTam As Integer) As Integer
    Public Declare Function iAcionarGaveta_DUAL_DarumaFramework Lib "DarumaFrameWork64.dll" () As Integer

#End Region
End Class
End Namespace
