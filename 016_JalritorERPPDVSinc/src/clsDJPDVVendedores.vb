''' <summary>
''' Writes ListaVendedores to VENDEDOR.txt as fixed-width lines of a 6-wide code and a 30-wide name.
''' It uses the same steps as the other exports: write to GERACAO, close, then replace, with
''' modiDJPDV.ff as the handle shared by ImprimeLinha and FileClose.
''' </summary>
Public Class clsDJPDVVendedores

    Public ListaVendedores As New List(Of cVendedores)
    Private conf As New Entidades.Configuracoes
    Private modiDJPDV As New MOD_DJPDV

    Public Sub Gerar()

        Dim linha As String = String.Empty
        Entidades.Serializacao(Of Entidades.Configuracoes).Deserialize(conf, Entidades.Enumerados.pathArquivo.Configuracao)

        modiDJPDV.ff = FreeFile()
        Dim arq As String = conf.DiretorioGravacaoDJPDV & "GERACAO\VENDEDOR.txt"
        FileOpen(modiDJPDV.ff, arq, OpenMode.Output)
        Try

        For Each Vendedor In ListaVendedores

            linha = modiDJPDV.Formata(Vendedor.Codigo, 6, False)
            linha &= modiDJPDV.Formata(Vendedor.Nome, 30, False)

            modiDJPDV.ImprimeLinha(linha)
        Next

        Finally
            FileClose(modiDJPDV.ff)
        End Try

        ' The old file is deleted first because File.Move does not overwrite an existing target.
        If System.IO.File.Exists(conf.DiretorioGravacaoDJPDV & "VENDEDOR.txt") Then
            System.IO.File.Delete(conf.DiretorioGravacaoDJPDV & "VENDEDOR.txt")
        End If
        System.IO.File.Move(arq, conf.DiretorioGravacaoDJPDV & "VENDEDOR.txt")
    End Sub

    Public Class cVendedores
        Public Codigo As String
        Public Nome As String
    End Class

End Class
