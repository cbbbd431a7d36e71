''' <summary>
''' Writes ListaCodigoBarra to BARRAS.txt as fixed-width lines that pair a product code with an
''' additional barcode. It follows the same steps as the customer export: load the settings, write
''' to the GERACAO subfolder through modiDJPDV.ff, close the file, then replace the target.
''' </summary>
Public Class clsDJPDVCodigoBarra

    Public ListaCodigoBarra As New List(Of cCodigoBarra)
    Private conf As New Entidades.Configuracoes
    Private modiDJPDV As New MOD_DJPDV

    Public Sub Gerar()

        Dim linha As String = String.Empty
        Entidades.Serializacao(Of Entidades.Configuracoes).Deserialize(conf, Entidades.Enumerados.pathArquivo.Configuracao)

        modiDJPDV.ff = FreeFile()
        Dim arq As String = conf.DiretorioGravacaoDJPDV & "GERACAO\BARRAS.txt"
        FileOpen(modiDJPDV.ff, arq, OpenMode.Output)
        Try

        For Each CodigoBarra In ListaCodigoBarra

            linha = modiDJPDV.Formata(CodigoBarra.CodigoProduto, 20, False)
            linha &= modiDJPDV.Formata(CodigoBarra.CodigoBarrasAdicional, 20, False)
            linha &= modiDJPDV.Formata("", 1, False)
            linha &= modiDJPDV.Formata(0, 5, True)
            ' Format(1, "0.00") gives a four-character string that uses the current culture's
            ' decimal separator, placed in a 7-wide field; every line carries this same value.
            linha &= modiDJPDV.Formata(Format(1, "0.00"), 7, True)

            modiDJPDV.ImprimeLinha(linha)
        Next

        Finally
            FileClose(modiDJPDV.ff)
        End Try

        If System.IO.File.Exists(conf.DiretorioGravacaoDJPDV & "BARRAS.txt") Then
            System.IO.File.Delete(conf.DiretorioGravacaoDJPDV & "BARRAS.txt")
        End If
        System.IO.File.Move(arq, conf.DiretorioGravacaoDJPDV & "BARRAS.txt")
    End Sub

    Public Class cCodigoBarra
        Public CodigoProduto As String
        Public CodigoBarrasAdicional As String
    End Class

End Class
