''' <summary>
''' Writes one export file for each header entry. For each cCabecalho, Gerar opens Arquivo and
''' writes a header line with the record type, distributor CNPJ and file date. It then writes one
''' line per cClientes item and calls UltimaLinha before closing the file. Lines are assembled with
''' MOD_RalsarexAccera.Formata and written by its ImprimeLinha. ImprimeLinha takes no file number,
''' so the handle reaches it only through the ff property set right after opening. Cabecalho and
''' Clientes are filled through their ADD methods before Gerar runs.
''' </summary>
Public Class clsRalsarexAcceraClientes

    Public Cabecalho As New iCabecalho
    Public Clientes As New iClientes
    Private modRalsarex As New MOD_RalsarexAccera

    Private ff As Integer
    Private Linha As String
    Function Gerar() As String

        For Each i As cCabecalho In Cabecalho.Itens
            ' A fresh file number is taken for each header, since the previous one was released in
            ' Finally.
            ff = FreeFile()
            ' OpenMode.Output creates the file, or overwrites one already at Arquivo.
            FileOpen(ff, i.Arquivo, OpenMode.Output)
            Try
            modRalsarex.ff = ff

            ' Every field except the last passes ";" to Formata, and the last passes an empty
            ' string; detail lines follow the same pattern.
            Linha = modRalsarex.Formata(i.TipoRegistro, ";")
            Linha &= modRalsarex.Formata(i.CNPJDistribuidor, ";")
            Linha &= modRalsarex.Formata(i.DataArquivo, "")

            modRalsarex.ImprimeLinha(Linha)

            ' The whole Clientes list is written under every header, so two headers give two files
            ' with identical client lines.
            For Each line As cClientes In Clientes.Itens
                Linha = modRalsarex.Formata(line.TipoRegistro, ";")
                Linha &= modRalsarex.Formata(line.Documento, ";")
                Linha &= modRalsarex.Formata(line.RazaoSocial, ";")
                Linha &= modRalsarex.Formata(line.NomeFantasia, ";")
                Linha &= modRalsarex.Formata(line.Pais, ";")
                Linha &= modRalsarex.Formata(line.Regiao, ";")
                Linha &= modRalsarex.Formata(line.UF, ";")
                Linha &= modRalsarex.Formata(line.Cidade, ";")
                Linha &= modRalsarex.Formata(line.Bairro, ";")
                Linha &= modRalsarex.Formata(line.Endereco, ";")
                Linha &= modRalsarex.Formata(line.GrupoRede, ";")
                Linha &= modRalsarex.Formata(line.Classificacao, ";")
                Linha &= modRalsarex.Formata(line.Vendedor, ";")
                Linha &= modRalsarex.Formata(line.DataCadastro, ";")
                Linha &= modRalsarex.Formata(line.CEP, ";")
                Linha &= modRalsarex.Formata(line.Contato, ";")
                Linha &= modRalsarex.Formata(line.Status, "")

                modRalsarex.ImprimeLinha(Linha)
            Next

            ' UltimaLinha runs after the last client line and before closing; with an empty
            ' Clientes list it follows the header directly.
            modRalsarex.UltimaLinha()

            Finally
                ' The file is closed even when formatting or writing throws, but the exception
                ' still leaves Gerar, and any later headers are skipped.
                FileClose(ff)
            End Try
        Next

        ' The result is always an empty string; failures surface only as exceptions.
        Return ""

    End Function

    ''' <summary>
    ''' Arquivo is the output path; the other three fields form the header line.
    ''' </summary>
    Public Class cCabecalho
        Public Arquivo As String
        Public TipoRegistro As String
        Public CNPJDistribuidor As String
        Public DataArquivo As String
    End Class

    ''' <summary>
    ''' The list is untyped, so the For Each in Gerar casts each element back to cCabecalho.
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

    Public Class iClientes
        Public Itens As ArrayList
        Public Sub New()
            Itens = New ArrayList
        End Sub
        Sub ADD(cClientes As cClientes)
            Itens.Add(cClientes)
        End Sub
    End Class

    Public Class cClientes
        Public TipoRegistro As String
        Public Documento As String
        Public RazaoSocial As String
        Public NomeFantasia As String
        Public Pais As String
        Public Regiao As String
        Public UF As String
        Public Cidade As String
        Public Bairro As String
        Public Endereco As String
        Public GrupoRede As String
        Public Classificacao As String
        Public Vendedor As String
        Public DataCadastro As String
        Public CEP As String
        Public Contato As String
        Public Status As String
    End Class

End Class
