''' <summary>
''' Writes the customers in ListaClientes to CLIENTE.txt, one fixed-width line per customer, by
''' joining Formata calls in a fixed field order. Gerar first loads the settings into conf to get
''' the output directory. It stores a free file number in modiDJPDV.ff, so ImprimeLinha and
''' FileClose work on the same handle. Lines go to a file in the GERACAO subfolder, and only after
''' that file is closed is it moved over CLIENTE.txt. An empty list still produces an empty
''' CLIENTE.txt.
''' </summary>
Public Class clsDJPDVClientes

    Public ListaClientes As New List(Of cClientes)
    Private conf As New Entidades.Configuracoes
    Private modiDJPDV As New MOD_DJPDV

    Public Sub Gerar()

        Dim linha As String = String.Empty
        Entidades.Serializacao(Of Entidades.Configuracoes).Deserialize(conf, Entidades.Enumerados.pathArquivo.Configuracao)

        modiDJPDV.ff = FreeFile()
        Dim arq As String = conf.DiretorioGravacaoDJPDV & "GERACAO\CLIENTE.txt"
        FileOpen(modiDJPDV.ff, arq, OpenMode.Output)
        ' If a Formata or ImprimeLinha call throws, Finally closes the file and the exception
        ' leaves Gerar before the move, so the existing CLIENTE.txt is left as it was.
        Try

        For Each Cliente In ListaClientes

            linha = modiDJPDV.Formata(Cliente.Codigo, 20, False)
            linha &= modiDJPDV.Formata("", 1, False)
            linha &= modiDJPDV.Formata(Cliente.Nome, 50, False)
            linha &= modiDJPDV.Formata("", 30, False)
            linha &= modiDJPDV.Formata(Cliente.DataCadastro, 8, True)
            ' The registration date fills two 8-wide fields in a row.
            linha &= modiDJPDV.Formata(Cliente.DataCadastro, 8, True)
            linha &= modiDJPDV.Formata(0, 12, True)
            ' The current date as ddMMyyyy is 8 characters, passed into a 12-wide field.
            linha &= modiDJPDV.Formata(Date.Now.ToString("ddMMyyyy"), 12, True)
            linha &= modiDJPDV.Formata("", 14, False)
            linha &= modiDJPDV.Formata("", 14, False)
            linha &= modiDJPDV.Formata("", 50, False)
            linha &= modiDJPDV.Formata(Cliente.Endereco, 50, False)
            linha &= modiDJPDV.Formata(Cliente.Numero, 6, False)
            linha &= modiDJPDV.Formata(Cliente.Complemento, 30, False)
            linha &= modiDJPDV.Formata(Cliente.Bairro, 30, False)
            linha &= modiDJPDV.Formata(Cliente.CodigoCidade, 30, False)
            linha &= modiDJPDV.Formata(Cliente.UF, 2, False)
            linha &= modiDJPDV.Formata(Cliente.CEP, 9, False)
            linha &= modiDJPDV.Formata("", 80, False)
            linha &= modiDJPDV.Formata("", 20, False)
            linha &= modiDJPDV.Formata(Cliente.CPF_CNPJ, 20, False)
            linha &= modiDJPDV.Formata("", 65, False)
            linha &= modiDJPDV.Formata("", 80, False)
            linha &= modiDJPDV.Formata("", 1, False)
            linha &= modiDJPDV.Formata(0, 10, True)
            linha &= modiDJPDV.Formata("", 16, False)
            linha &= modiDJPDV.Formata("", 6, False)
            linha &= modiDJPDV.Formata("", 30, False)
            linha &= modiDJPDV.Formata(0, 6, True)
            linha &= modiDJPDV.Formata("", 30, False)
            linha &= modiDJPDV.Formata(0, 6, True)
            ' An inactive customer gets the literal -00001, which is six characters, the same
            ' width as the zero field written for active ones.
            If Cliente.FlagAtivo = False Then 'DELETADO
                linha &= "-00001"
            Else
                linha &= modiDJPDV.Formata("0", 6, True)
            End If
            modiDJPDV.ImprimeLinha(linha)
        Next

        Finally
            FileClose(modiDJPDV.ff)
        End Try

        ' File.Move does not overwrite an existing target, so the old file is deleted first.
        If System.IO.File.Exists(conf.DiretorioGravacaoDJPDV & "CLIENTE.txt") Then
            System.IO.File.Delete(conf.DiretorioGravacaoDJPDV & "CLIENTE.txt")
        End If
        System.IO.File.Move(arq, conf.DiretorioGravacaoDJPDV & "CLIENTE.txt")

    End Sub

    Public Class cClientes

        Public Codigo As Integer
        Public Nome As String
        Public Endereco As String
        Public Numero As String
        Public Complemento As String
        Public Bairro As String
        Public CodigoCidade As Integer
        Public UF As String
        Public CEP As String
        Public CPF_CNPJ As String
        Public DataCadastro As String
        Public FlagAtivo As Boolean


    End Class

End Class
