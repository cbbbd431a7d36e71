''' <summary>
''' Writes one pipe-separated export file per header entry. For each entry, Gerar opens its Arquivo,
''' writes the header record, writes one record per client and a closing "VMIR" line, then closes
''' the file. Header and client entries are collected beforehand through the ADD methods of
''' Cabecalho and Clientes, which append to untyped ArrayLists. Formatting and line output go
''' through the MOD_LorealAccera instance, whose file number ff is the one opened here.
''' </summary>
Public Class clsLorealAcceraClientes

    Public Cabecalho As New iCabecalho
    Public Clientes As New iClientes

    Private modiLor As New MOD_LorealAccera
    Private Linha As String

    Public Function Gerar() As String


        ' With several headers, every file receives the full client list. With no headers, nothing
        ' is written and Gerar still returns an empty string.
        For Each iCabecalho As cCabecalho In Cabecalho.Itens

            ' OpenMode.Output creates the file or overwrites an existing one.
            FileOpen(modiLor.ff, iCabecalho.Arquivo, OpenMode.Output)
            Try

            ' Fields are formatted in the record's fixed order. The third argument is "|" for
            ' every field except the last, which gets an empty string.
            Linha = modiLor.Formata(iCabecalho.TipoRegistro, False, "|")
            Linha &= modiLor.Formata(iCabecalho.CNPJParceiro, True, "|")
            Linha &= modiLor.Formata(iCabecalho.DataArquivo, False, "")

            modiLor.ImprimeLinha(Linha)

            ' Items come from an ArrayList, so an entry that is not a cClientes fails here with
            ' InvalidCastException; Finally still closes the file.
            For Each itensClientes As cClientes In Clientes.Itens

                Linha = modiLor.Formata(itensClientes.TipoRegistro, False, "|")
                Linha &= modiLor.Formata(itensClientes.CNPJCPF, True, "|")
                Linha &= modiLor.Formata(itensClientes.RazaoSocial, False, "|")
                Linha &= modiLor.Formata(itensClientes.NomeFantasia, False, "|")
                Linha &= modiLor.Formata(itensClientes.Endereco, False, "|")
                Linha &= modiLor.Formata(itensClientes.Cidade, False, "|")
                Linha &= modiLor.Formata(itensClientes.Bairro, False, "|")
                Linha &= modiLor.Formata(itensClientes.Estado, False, "|")
                Linha &= modiLor.Formata(itensClientes.Pais, False, "|")
                Linha &= modiLor.Formata(itensClientes.CEP, True, "|")
                Linha &= modiLor.Formata(itensClientes.Cluster, False, "|")
                Linha &= modiLor.Formata(itensClientes.DataCadastro, False, "|")
                Linha &= modiLor.Formata(itensClientes.CodVendedor, False, "|")
                Linha &= modiLor.Formata(itensClientes.GrupoRede, False, "|")
                Linha &= modiLor.Formata(itensClientes.Status, False, "")

                modiLor.ImprimeLinha(Linha)

            Next

            PrintLine(modiLor.ff, "VMIR")

            Finally
                ' Closing in Finally releases the file number even when a line fails, so the next
                ' header can reuse modiLor.ff.
                FileClose(modiLor.ff)
            End Try

        Next

        Return ""

    End Function

    Public Class cCabecalho
        Public Arquivo As String
        Public TipoRegistro As String
        Public CNPJParceiro As String
        Public DataArquivo As String
    End Class

    Public Class iCabecalho
        Public Itens As New ArrayList
        Public Sub ADD(cCabecalho As cCabecalho)
            Itens.Add(cCabecalho)
        End Sub
    End Class

    Public Class iClientes
        Public Itens As New ArrayList
        Public Sub ADD(cClientes As cClientes)
            Itens.Add(cClientes)
        End Sub
    End Class

    Public Class cClientes
        Public TipoRegistro As String
        Public CNPJCPF As String
        Public RazaoSocial As String
        Public NomeFantasia As String
        Public Endereco As String
        Public Cidade As String
        Public Bairro As String
        Public Estado As String
        Public Pais As String
        Public CEP As String
        Public Cluster As String
        Public DataCadastro As String
        Public CodVendedor As String
        Public GrupoRede As String
        Public Status As String
    End Class

End Class
