''' <summary>
''' Writes one sequential text file per queued header. Callers add cCabecalho entries to Cabecalho,
''' each with its output path in Arquivo and its customer records in Clientes, then call Gerar. For
''' each header, Gerar opens the file and prints one header line. It then prints one line per
''' customer, in the order they were added. Each line is built by joining MOD_Neogrid.Formata
''' results, one per field, each with its own fixed size. The MOD_Neogrid instance, the file number
''' and the line buffer are class fields that are overwritten for every file.
''' </summary>
Public Class clsNeogridClientes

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
        ''' Each header owns its customer list, created empty. A header with no customers yields a
        ''' file holding only the header line.
        ''' </summary>
        Public Clientes As New iClientes
    End Class

    Public Class iCabecalho
        Public Itens As New ArrayList
        Public Sub ADD(cCabecalho As cCabecalho)
            Me.Itens.Add(cCabecalho)
        End Sub
    End Class

    Public Class iClientes
        Public Itens As New ArrayList
        Public Sub ADD(cClientes As cClientes)
            Me.Itens.Add(cClientes)
        End Sub
    End Class

    Public Class cClientes
        Public TipoRegistro As String
        Public CodigoCliente As String
        Public CEP As String
        Public UF As String
        Public Cidade As String
        Public Endereco As String
        Public Bairro As String
        Public NomeCliente As String
        Public CodigoSegmentoCliente As String
        Public FrequenciaVisita As String
        Public Telefone As String
        Public Contato As String
    End Class

#Region "Objetos Principais"
    ''' <summary>
    ''' Gerar walks this list; if it is empty, no file is created. ADD accepts only cCabecalho, but
    ''' Itens is public, and any element that is not a cCabecalho throws InvalidCastException in
    ''' Gerar's For Each.
    ''' </summary>
    Public Cabecalho As New iCabecalho
#End Region

#Region "Declaracoes"
    Dim modiNeo As New MOD_Neogrid
    Dim ff As Integer
    Dim Linha As String
#End Region

    Public Function Gerar() As String
        For Each cCabecalho As cCabecalho In Cabecalho.Itens
            ' FileOpen sits before the Try, so a failed open never reaches FileClose on a number
            ' that was not opened. Output mode replaces any existing file at that path.
            ff = FreeFile()
            FileOpen(ff, cCabecalho.Arquivo, OpenMode.Output)
            Try
            ' ImprimeLinha receives only the text, so modiNeo.ff is set to the number just opened
            ' before this file's first line is printed.
            modiNeo.ff = ff

            ' The header sizes sum to 2+6+3+20+12+14+14 = 71. Only the first field of each line
            ' gets the extra False, True arguments.
            Linha = modiNeo.Formata(cCabecalho.TipoRegistro, 2, False, True)
            Linha &= modiNeo.Formata(cCabecalho.Identificacao, 6)
            Linha &= modiNeo.Formata(cCabecalho.Versao, 3)
            Linha &= modiNeo.Formata(cCabecalho.NumeroRelatorio, 20)
            Linha &= modiNeo.Formata(cCabecalho.DataHoraEmissao, 12)
            Linha &= modiNeo.Formata(cCabecalho.CNPJEmissor, 14)
            Linha &= modiNeo.Formata(cCabecalho.CNPJDestinatario, 14)

            modiNeo.ImprimeLinha(Linha)

            For Each cClientes As cClientes In cCabecalho.Clientes.Itens
                ' The customer field sizes sum to 2+20+8+2+100+100+50+100+3+2+20+50 = 457.
                Linha = modiNeo.Formata(cClientes.TipoRegistro, 2, False, True)
                Linha &= modiNeo.Formata(cClientes.CodigoCliente, 20)
                Linha &= modiNeo.Formata(cClientes.CEP, 8)
                Linha &= modiNeo.Formata(cClientes.UF, 2)
                Linha &= modiNeo.Formata(cClientes.Cidade, 100)
                Linha &= modiNeo.Formata(cClientes.Endereco, 100)
                Linha &= modiNeo.Formata(cClientes.Bairro, 50)
                Linha &= modiNeo.Formata(cClientes.NomeCliente, 100)
                Linha &= modiNeo.Formata(cClientes.CodigoSegmentoCliente, 3)
                Linha &= modiNeo.Formata(cClientes.FrequenciaVisita, 2)
                Linha &= modiNeo.Formata(cClientes.Telefone, 20)
                Linha &= modiNeo.Formata(cClientes.Contato, 50)

                modiNeo.ImprimeLinha(Linha)
            Next
            Finally
                ' This runs even when formatting or printing throws, so the file number is
                ' released before the exception leaves Gerar.
                FileClose(ff)
            End Try
        Next
        ' Gerar returns an empty string once every file is written; failures arrive as exceptions.
        Return ""
    End Function
End Class
