''' <summary>
''' Exports purchase records. For each header entry, Gerar opens a file at Arquivo and writes a
''' header line with the record type, distributor CNPJ, start date and end date. It then writes one
''' line per cCompras item and makes a closing UltimaLinha call. Fields are built with
''' MOD_RalsarexAccera.Formata and written with its ImprimeLinha.
''' </summary>
Public Class clsRalsarexAcceraCompras

    Public Cabecalho As New iCabecalho
    Public Compras As New iCompras
    Private modRalsarex As New MOD_RalsarexAccera

    Private ff As Integer
    Private Linha As String
    Function Gerar() As String

        For Each i As cCabecalho In Cabecalho.Itens
            ' FreeFile gives a file number not in use; each header gets its own, released in
            ' Finally.
            ff = FreeFile()
            FileOpen(ff, i.Arquivo, OpenMode.Output)
            Try
            ' The handle must reach modRalsarex before ImprimeLinha, which takes no file number.
            modRalsarex.ff = ff

            Linha = modRalsarex.Formata(i.TipoRegistro, ";")
            Linha &= modRalsarex.Formata(i.CNPJDistribuidor, ";")
            Linha &= modRalsarex.Formata(i.DataInicial, ";")
            Linha &= modRalsarex.Formata(i.DataFinal, "")

            modRalsarex.ImprimeLinha(Linha)

            ' Compras is not split by header, so every opened file receives the full list.
            For Each line As cCompras In Compras.Itens
                Linha = modRalsarex.Formata(line.TipoRegistro, ";")
                Linha &= modRalsarex.Formata(line.CNPJFornecedor, ";")
                Linha &= modRalsarex.Formata(line.NumeroNota, ";")
                Linha &= modRalsarex.Formata(line.Acao, ";")
                ' Valor and Quantidade are strings and reach Formata exactly as stored.
                Linha &= modRalsarex.Formata(line.Valor, ";")
                Linha &= modRalsarex.Formata(line.Quantidade, ";")
                Linha &= modRalsarex.Formata(line.DataAcao, ";")
                Linha &= modRalsarex.Formata(line.DataEntrada, "")

                modRalsarex.ImprimeLinha(Linha)
            Next

            ' UltimaLinha must come after the last purchase line and before FileClose.
            modRalsarex.UltimaLinha()

            Finally
                ' The file is closed even if a line throws; the exception then ends Gerar, and
                ' remaining headers get no file.
                FileClose(ff)
            End Try
        Next

        ' Always an empty string; errors arrive only as exceptions.
        Return ""

    End Function

    Public Class cCabecalho
        Public Arquivo As String
        Public TipoRegistro As String
        Public CNPJDistribuidor As String
        Public DataInicial As String
        Public DataFinal As String
    End Class

    Public Class iCabecalho
        Public Itens As ArrayList
        Public Sub New()
            Itens = New ArrayList
        End Sub
        Sub ADD(cCabecalho As cCabecalho)
            Itens.Add(cCabecalho)
        End Sub
    End Class

    Public Class iCompras
        Public Itens As ArrayList
        Public Sub New()
            Itens = New ArrayList
        End Sub
        Sub ADD(cCompras As cCompras)
            Itens.Add(cCompras)
        End Sub
    End Class

    Public Class cCompras
        Public TipoRegistro As String
        Public CNPJFornecedor As String
        Public NumeroNota As String
        Public Acao As String
        Public Valor As String
        Public Quantidade As String
        Public DataAcao As String
        Public DataEntrada As String
    End Class

End Class
