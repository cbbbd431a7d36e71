''' <summary>
''' Exports stock records. For each header entry, Gerar opens Arquivo and writes a header line of
''' record type, distributor CNPJ, start date and end date. It then writes one line per cEstoques
''' item, with the company and supplier CNPJ, barcode, batch, batch expiry, quantity, stock type and
''' stock date. UltimaLinha is called before the file closes. Lines come from
''' MOD_RalsarexAccera.Formata and go out through ImprimeLinha, which uses the ff handed to it after
''' each open.
''' </summary>
Public Class clsRalsarexAcceraEstoques

    Public Cabecalho As New iCabecalho
    Public Estoques As New iEstoques
    Private modRalsarex As New MOD_RalsarexAccera

    Private ff As Integer
    Private Linha As String
    Function Gerar() As String

        For Each i As cCabecalho In Cabecalho.Itens
            ff = FreeFile()
            ' OpenMode.Output overwrites the file if it already exists.
            FileOpen(ff, i.Arquivo, OpenMode.Output)
            Try
            modRalsarex.ff = ff

            Linha = modRalsarex.Formata(i.TipoRegistro, ";")
            Linha &= modRalsarex.Formata(i.CNPJDistribuidor, ";")
            Linha &= modRalsarex.Formata(i.DataInicial, ";")
            Linha &= modRalsarex.Formata(i.DataFinal, "")

            modRalsarex.ImprimeLinha(Linha)

            ' Stock lines are not tied to a header, so each file gets the full Estoques list.
            For Each line As cEstoques In Estoques.Itens
                Linha = modRalsarex.Formata(line.TipoRegistro, ";")
                Linha &= modRalsarex.Formata(line.CNPJEmpresa, ";")
                Linha &= modRalsarex.Formata(line.CNPJFornecedor, ";")
                Linha &= modRalsarex.Formata(line.CodigoBarra, ";")
                Linha &= modRalsarex.Formata(line.Lote, ";")
                Linha &= modRalsarex.Formata(line.DataValidadeLote, ";")
                ' Quantity and dates are strings passed to Formata unchanged, so their format is
                ' set by whoever fills cEstoques.
                Linha &= modRalsarex.Formata(line.QuantidadeEstoque, ";")
                Linha &= modRalsarex.Formata(line.TipoEstoque, ";")
                Linha &= modRalsarex.Formata(line.DataEstoque, "")

                modRalsarex.ImprimeLinha(Linha)
            Next

            ' UltimaLinha goes after the last stock line; if Estoques is empty, it follows the
            ' header line.
            modRalsarex.UltimaLinha()

            Finally
                ' The handle is freed even when an exception escapes, and that exception ends
                ' Gerar.
                FileClose(ff)
            End Try
        Next

        ' Gerar always returns an empty string.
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

    Public Class iEstoques
        Public Itens As ArrayList
        Public Sub New()
            Itens = New ArrayList
        End Sub
        Sub ADD(cEstoques As cEstoques)
            Itens.Add(cEstoques)
        End Sub
    End Class

    Public Class cEstoques
        Public TipoRegistro As String
        Public CNPJEmpresa As String
        Public CNPJFornecedor As String
        Public CodigoBarra As String
        Public Lote As String
        Public DataValidadeLote As String
        Public QuantidadeEstoque As String
        Public TipoEstoque As String
        Public DataEstoque As String
    End Class

End Class
