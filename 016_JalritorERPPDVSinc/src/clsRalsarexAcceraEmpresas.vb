''' <summary>
''' Exports company records. For each header entry, Gerar opens Arquivo for output and writes a
''' header line of record type, distributor CNPJ and file date. It then writes one line per
''' cEmpresas item, with CNPJ, name, location and status, and calls UltimaLinha last. ImprimeLinha
''' receives no file number, so modRalsarex.ff is set right after each open.
''' </summary>
Public Class clsRalsarexAcceraEmpresas

    Public Cabecalho As New iCabecalho
    Public Empresas As New iEmpresas
    Private modRalsarex As New MOD_RalsarexAccera

    Private ff As Integer
    Private Linha As String
    Function Gerar() As String

        For Each i As cCabecalho In Cabecalho.Itens
            ff = FreeFile()
            ' Output mode replaces any existing file at that path.
            FileOpen(ff, i.Arquivo, OpenMode.Output)
            Try
            modRalsarex.ff = ff

            Linha = modRalsarex.Formata(i.TipoRegistro, ";")
            Linha &= modRalsarex.Formata(i.CNPJDistribuidor, ";")
            Linha &= modRalsarex.Formata(i.DataArquivo, "")

            modRalsarex.ImprimeLinha(Linha)

            ' The same Empresas list is repeated in every header's file.
            For Each line As cEmpresas In Empresas.Itens
                Linha = modRalsarex.Formata(line.TipoRegistro, ";")
                Linha &= modRalsarex.Formata(line.CNPJ, ";")
                Linha &= modRalsarex.Formata(line.RazaoSocial, ";")
                Linha &= modRalsarex.Formata(line.Estado, ";")
                Linha &= modRalsarex.Formata(line.Cidade, ";")
                Linha &= modRalsarex.Formata(line.Bairro, ";")
                Linha &= modRalsarex.Formata(line.CEP, ";")
                Linha &= modRalsarex.Formata(line.Status, "")

                modRalsarex.ImprimeLinha(Linha)
            Next

            ' UltimaLinha is called once per file, after all company lines.
            modRalsarex.UltimaLinha()

            Finally
                ' Finally releases the file number even on failure, though the exception still
                ' stops the outer loop.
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
        Public DataArquivo As String
    End Class

    ''' <summary>
    ''' The untyped list is read back in Gerar by casting each element to cCabecalho.
    ''' </summary>
    Public Class iCabecalho
        Public Itens As ArrayList
        Public Sub New()
            Itens = New ArrayList
        End Sub
        Sub ADD(cCabecalho As cCabecalho)
            Itens.Add(cCabecalho)
        End Sub
    End Class

    Public Class iEmpresas
        Public Itens As ArrayList
        Public Sub New()
            Itens = New ArrayList
        End Sub
        Sub ADD(cEmpresas As cEmpresas)
            Itens.Add(cEmpresas)
        End Sub
    End Class

    Public Class cEmpresas
        Public TipoRegistro As String
        Public CNPJ As String
        Public RazaoSocial As String
        Public Estado As String
        Public Cidade As String
        Public Bairro As String
        Public CEP As String
        Public Status As String
    End Class

End Class
