''' <summary>
''' Writes fixed-width text files from the header and seller objects. For each header in
''' Cabecalho.Itens, Gerar opens that header's Arquivo path, writes one header line, writes one line
''' for each seller in that header's Vendedores, and then closes the file. Each line is built by
''' joining MOD_Neogrid.Formata results. Each line is written through ImprimeLinha, so the shared
''' file number has to be set on modiNeo before any line is printed.
''' </summary>
Public Class clsNeogridVendedores

#Region "Classes Publicas"

    ''' <summary>
    ''' Each header added here produces its own output file in Gerar.
    ''' </summary>
    Public Class iCabecalho
        Public Itens As New ArrayList

        Public Sub ADD(cCabecalho As cCabecalho)
            Me.Itens.Add(cCabecalho)
        End Sub
    End Class

    Public Class cCabecalho

        Public Arquivo As String
        Public TipoRegistro As String
        Public Identificacao As String
        Public Versao As String
        Public NumeroRelatorio As String
        Public DataHoraEmissao As String
        Public CNPJEmissor As String
        Public CNPJDestinatario As String
        ''' <summary>
        ''' Only sellers added to this list are written, directly below this header's line in the
        ''' same file.
        ''' </summary>
        Public Vendedores As New iVendedores


    End Class

    Public Class iVendedores
        Public Itens As New ArrayList

        Public Sub ADD(cVendedores As cVendedores)
            Me.Itens.Add(cVendedores)
        End Sub
    End Class

    Public Class cVendedores
        Public TipoRegisto As String            'Tipo 1
        Public NomeVendedor As String           'Tipo 1
        Public CodVendedor As String            'Tipo 1
        Public NomeSupervisor As String         'Tipo 1
        Public CodSupervisor As String          'Tipo 1
        Public NomeGerente As String            'Tipo 1
        Public CodGerente As String             'Tipo 1
        Public Status As String                 'Tipo 1
        Public DataDesligamento As String       'Tipo 1
    End Class

    ''' <summary>
    ''' Gerar reads only this list, so a header must be added here to be written at all.
    ''' </summary>
    Public Cabecalho As New iCabecalho

    Public Vendedores As New iVendedores


#End Region


#Region "Classes Mantidas"

    Dim modiNeo As New MOD_Neogrid

    Dim ff As Integer
    Dim Linha As String

    ''' <summary>
    ''' Gerar returns an empty string every time it finishes. OpenMode.Output replaces any existing
    ''' file at each header's path.
    ''' </summary>
    Public Function Gerar() As String
        For Each cCabecalho As cCabecalho In Me.Cabecalho.Itens

            ' modiNeo.ff must be assigned before ImprimeLinha runs, so the header and seller lines
            ' go to the file just opened.
            ff = FreeFile()
            FileOpen(ff, cCabecalho.Arquivo, OpenMode.Output)
            modiNeo.ff = ff

            ' The header fields are given widths 2+6+3+20+12+14+14, which add up to 71.
            Linha = modiNeo.Formata(cCabecalho.TipoRegistro, 2, False, True)
            Linha &= modiNeo.Formata(cCabecalho.Identificacao, 6, False, False)
            Linha &= modiNeo.Formata(cCabecalho.Versao, 3, False, False)
            Linha &= modiNeo.Formata(cCabecalho.NumeroRelatorio, 20, False, False)
            Linha &= modiNeo.Formata(cCabecalho.DataHoraEmissao, 12, False, False)
            Linha &= modiNeo.Formata(cCabecalho.CNPJEmissor, 14, False, False)
            Linha &= modiNeo.Formata(cCabecalho.CNPJDestinatario, 14, False, False)

            modiNeo.ImprimeLinha(Linha)

            ' Detalhes

            For Each cVendedores As cVendedores In cCabecalho.Vendedores.Itens

                ' The seller fields are given widths 2+50+20+50+20+50+20+1+8, which add up to 221.
                Linha = modiNeo.Formata(cVendedores.TipoRegisto, 2, False, True)
                Linha &= modiNeo.Formata(cVendedores.NomeVendedor, 50, False, False)
                Linha &= modiNeo.Formata(cVendedores.CodVendedor, 20, False, False)
                Linha &= modiNeo.Formata(cVendedores.NomeSupervisor, 50, False, False)
                Linha &= modiNeo.Formata(cVendedores.CodSupervisor, 20, False, False)
                Linha &= modiNeo.Formata(cVendedores.NomeGerente, 50, False, False)
                Linha &= modiNeo.Formata(cVendedores.CodGerente, 20, False, False)
                Linha &= modiNeo.Formata(cVendedores.Status, 1, False, False)
                Linha &= modiNeo.Formata(cVendedores.DataDesligamento, 8, False, False)

                modiNeo.ImprimeLinha(Linha)

            Next


            ' The file is closed before the next header, so FreeFile can hand out a number for the
            ' next file.
            FileClose(ff)

        Next

        Return ""

    End Function

#End Region

End Class


Public Class MOD_RalsarexAccera

    Dim modi As New MOD_Modulo
    ''' <summary>
    ''' A caller must set ff to an open file number before calling ImprimeLinha or UltimaLinha.
    ''' </summary>
    Property ff As Integer

#Region "Classes Mantidas"

    ''' <summary>
    ''' The separator is appended before trimming, so only leading spaces are removed. For example,
    ''' " 12 " becomes " 12 ;" and then "12 ;".
    ''' </summary>
    Public Function Formata(Valor As String, Optional Separador As String = ";") As String
        Valor &= Separador
        Valor = Trim(Valor)
        Return Valor
    End Function

    Public Sub ImprimeLinha(Linha As String)
        PrintLine(ff, Linha)
        Linha = ""
    End Sub

    ''' <summary>
    ''' Writes a single "E" line to file ff. Closing the file is left to the caller.
    ''' </summary>
    Public Sub UltimaLinha()
        PrintLine(ff, "E")
    End Sub

#End Region

End Class
