' Sends receipt-printer operations to the vendor wrappers for Bematech, Epson and Daruma printers,
' in 32- and 64-bit variants: opening and closing the port, formatted or tagged text, cutting, the
' cash drawer and paper status. Each public method reads the printer model from its own MOD_PDV
' configuration at call time and forwards to the matching wrapper. It returns that wrapper's
' integer unchanged. If a method has no case for the configured model, it makes no device call and
' returns 0. Callers open the port with IniciaPorta before printing and release it with
' FechaPorta.
Imports Jalritor.ERP.PDV.Impressao.Impressoras

Namespace Impressao
Public Class Impressao

#Region "Declarações"
    ''' <summary>
    ''' Each Impressao instance creates its own MOD_PDV. Every method reads ModeloImpressora from
    ''' its Configuracao on each call instead of caching it.
    ''' </summary>
    Dim modiPDV As New MOD_PDV
#End Region

#Region "Métodos Públicos"

    ''' <summary>
    ''' Bematech and Epson get the port name through their own IniciaPorta. Daruma does not use it:
    ''' the framework's port search runs first, then the product is set to "DUAL", and the value
    ''' returned is the one from the product call.
    ''' </summary>
    Public Function IniciaPorta(porta As String) As Integer
        Dim retorno As Integer = 0

        Select Case modiPDV.Configuracao.ModeloImpressora
            Case NF_e.ModeloImpressora_NFCE.Bematech_32
                retorno = NF_e.ImpressaoNFCe.Impressoras.MP2032.IniciaPorta(porta)

            Case NF_e.ModeloImpressora_NFCE.Bematech_64
                retorno = NF_e.ImpressaoNFCe.Impressoras.MP2064.IniciaPorta(porta)

            Case NF_e.ModeloImpressora_NFCE.Epson_32
                retorno = Epson32.IniciaPorta(porta)

            Case NF_e.ModeloImpressora_NFCE.Epson_64
                retorno = Epson64.IniciaPorta(porta)

            Case NF_e.ModeloImpressora_NFCE.Daruma_32
                retorno = Daruma32.eBuscarPortaVelocidade_DUAL_DarumaFramework()
                retorno = Daruma32.eDefinirProduto_Daruma("DUAL")

            Case NF_e.ModeloImpressora_NFCE.Daruma_64
                retorno = Daruma64.eBuscarPortaVelocidade_DUAL_DarumaFramework()
                retorno = Daruma64.eDefinirProduto_Daruma("DUAL")

        End Select

        Return retorno
    End Function

    ''' <summary>
    ''' Only Bematech and Epson have a close call here, so a Daruma model returns 0 without reaching
    ''' the device.
    ''' </summary>
    Public Function FechaPorta() As Integer
        Dim retorno As Integer = 0

        Select Case modiPDV.Configuracao.ModeloImpressora
            Case NF_e.ModeloImpressora_NFCE.Bematech_32
                retorno = NF_e.ImpressaoNFCe.Impressoras.MP2032.FechaPorta()

            Case NF_e.ModeloImpressora_NFCE.Bematech_64
                retorno = NF_e.ImpressaoNFCe.Impressoras.MP2064.FechaPorta()

            Case NF_e.ModeloImpressora_NFCE.Epson_32
                retorno = Epson32.FechaPorta()

            Case NF_e.ModeloImpressora_NFCE.Epson_64
                retorno = Epson64.FechaPorta()

        End Select

        Return retorno
    End Function

    ''' <summary>
    ''' Formatted text goes only to the Bematech wrappers, and the optional style flags default to
    ''' 0. With an Epson or Daruma model nothing prints and 0 is returned, so text for those models
    ''' has to go through ImprimeTextoTag.
    ''' </summary>
    Public Function FormataTX(texto As String, TipoLetra As Integer, Optional ByVal italico As Integer = 0, Optional sublinhado As Integer = 0, Optional expandido As Integer = 0, Optional enfatizado As Integer = 0) As Integer
        Dim retorno As Integer = 0

        Select Case modiPDV.Configuracao.ModeloImpressora
            Case NF_e.ModeloImpressora_NFCE.Bematech_32
                retorno = NF_e.ImpressaoNFCe.Impressoras.MP2032.FormataTX(texto, TipoLetra, italico, sublinhado, expandido, enfatizado)
            Case NF_e.ModeloImpressora_NFCE.Bematech_64
                retorno = NF_e.ImpressaoNFCe.Impressoras.MP2064.FormataTX(texto, TipoLetra, italico, sublinhado, expandido, enfatizado)
        End Select

        Return retorno
    End Function

    ''' <summary>
    ''' This is the counterpart of FormataTX: only Epson and Daruma are handled. A Bematech
    ''' configuration prints nothing and returns 0. Daruma receives the text with a size argument of
    ''' 0.
    ''' </summary>
    Public Function ImprimeTextoTag(texto As String) As Integer
        Dim retorno As Integer = 0

        Select Case modiPDV.Configuracao.ModeloImpressora
            Case NF_e.ModeloImpressora_NFCE.Epson_32
                retorno = Epson32.ImprimeTextoTag(texto)
            Case NF_e.ModeloImpressora_NFCE.Epson_64
                retorno = Epson64.ImprimeTextoTag(texto)
            Case NF_e.ModeloImpressora_NFCE.Daruma_32
                retorno = Daruma32.iImprimirTexto_DUAL_DarumaFramework(texto, 0)
            Case NF_e.ModeloImpressora_NFCE.Daruma_64
                retorno = Daruma64.iImprimirTexto_DUAL_DarumaFramework(texto, 0)
        End Select

        Return retorno
    End Function

    ''' <summary>
    ''' Bematech alone gets a cut command, with argument 0. Every other model returns 0 and no cut
    ''' is made.
    ''' </summary>
    Public Function AcionaGuilhotina() As Integer
        Dim retorno As Integer = 0

        Select Case modiPDV.Configuracao.ModeloImpressora
            Case NF_e.ModeloImpressora_NFCE.Bematech_32
                retorno = NF_e.ImpressaoNFCe.Impressoras.MP2032.AcionaGuilhotina(0)

            Case NF_e.ModeloImpressora_NFCE.Bematech_64
                retorno = NF_e.ImpressaoNFCe.Impressoras.MP2064.AcionaGuilhotina(0)
        End Select

        Return retorno
    End Function

    ''' <summary>
    ''' Each vendor gets its own drawer command. Bematech gets a three-character string sent with
    ''' its length, Epson gets a four-byte array through ComandoTX with length 4, and Daruma uses
    ''' the framework's own drawer call with no data.
    ''' </summary>
    Public Function AbreGaveta(modeloImpressora As NF_e.ModeloImpressora_NFCE) As Integer
        Dim retorno As Integer = 0
        Dim esc_valor As Integer = 27
        Dim e As Integer = 118
        Dim g As Integer = 140

        ' Convert.ToChar turns each integer into one UTF-16 character, so super_comando has
        ' exactly three characters and super_comando.Length passes 3.
        Dim ESC As Char = Convert.ToChar(esc_valor)
        Dim RightParenthesis As Char = Convert.ToChar(e)
        Dim I As Char = Convert.ToChar(g)
        Dim super_comando As String = ESC.ToString() & RightParenthesis & I

        Select Case modiPDV.Configuracao.ModeloImpressora
            Case NF_e.ModeloImpressora_NFCE.Bematech_32
                retorno = NF_e.ImpressaoNFCe.Impressoras.MP2032.ComandoTX(super_comando, super_comando.Length)

            Case NF_e.ModeloImpressora_NFCE.Bematech_64
                retorno = NF_e.ImpressaoNFCe.Impressoras.MP2064.ComandoTX(super_comando, super_comando.Length)

            Case NF_e.ModeloImpressora_NFCE.Epson_32, NF_e.ModeloImpressora_NFCE.Epson_64
                Dim comando_gaveta() As Byte = {27, 0, 25, 250}

                If modiPDV.Configuracao.ModeloImpressora = NF_e.ModeloImpressora_NFCE.Epson_32 Then
                    retorno = Epson32.ComandoTX(comando_gaveta, comando_gaveta.Length)
                Else
                    retorno = Epson64.ComandoTX(comando_gaveta, comando_gaveta.Length)
                End If

            Case NF_e.ModeloImpressora_NFCE.Daruma_32
                retorno = Daruma32.iAcionarGaveta_DUAL_DarumaFramework()

            Case NF_e.ModeloImpressora_NFCE.Daruma_64
                retorno = Daruma64.iAcionarGaveta_DUAL_DarumaFramework()
        End Select

        Return retorno
    End Function

    ''' <summary>
    ''' Turns the integer from Le_Status into a warning for the operator. Only Bematech and Epson
    ''' are queried. For Daruma, retorno stays 0 and the result is String.Empty.
    ''' </summary>
    Public Function StatusPapel(modeloImpressora As NF_e.ModeloImpressora_NFCE) As String
        Dim retorno As Integer = 0

        Select Case modiPDV.Configuracao.ModeloImpressora
            Case NF_e.ModeloImpressora_NFCE.Bematech_32
                retorno = NF_e.ImpressaoNFCe.Impressoras.MP2032.Le_Status()

            Case NF_e.ModeloImpressora_NFCE.Bematech_64
                retorno = NF_e.ImpressaoNFCe.Impressoras.MP2064.Le_Status()

            Case NF_e.ModeloImpressora_NFCE.Epson_32
                retorno = Epson32.Le_Status()

            Case NF_e.ModeloImpressora_NFCE.Epson_64
                retorno = Epson64.Le_Status()

        End Select

        ' The checks are exact equalities. A status of 32 gives the out-of-paper message, while a
        ' value such as 37 matches none of them and falls through to an empty string.
        If retorno = 5 Then
            Return "Atenção: Impressora com pouco papel! Verifique."
        ElseIf retorno = 32 Then
            Return "Atenção: Impressora sem papel! Verifique."
        ElseIf retorno = 9 Then
            Return "Atenção: Tampa da impressora aberta! Verifique."
        End If

        Return String.Empty
    End Function

#End Region
End Class
End Namespace
