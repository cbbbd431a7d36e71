Namespace Impressao
''' <summary>
''' Prints a plain-text receipt (TEF vouchers, auxiliary documents) on the terminal's receipt
''' printer (Configuracao.ImpressoraNFCe), line by line in a fixed-width font.
''' </summary>
Public Class Comprovante

        Private linhas As String()
        Private proximaLinha As Integer

        ''' <summary>
        ''' Cortar ends the text with the paper feed a cut needs.
        ''' </summary>
        Public Sub Imprimir(ByVal Texto As String, ByVal Cortar As Boolean)
            If String.IsNullOrEmpty(Texto) Then Exit Sub
            linhas = Texto.Replace(vbCrLf, vbLf).Split(vbLf(0))
            If Cortar Then linhas = linhas.Concat(Enumerable.Repeat("", 5)).ToArray
            proximaLinha = 0

            Using documento As New System.Drawing.Printing.PrintDocument
                Dim configuracao As New Entidades.Configuracoes
                Entidades.Serializacao(Of Entidades.Configuracoes).Deserialize(configuracao, Entidades.Enumerados.pathArquivo.Configuracao)
                If Not String.IsNullOrEmpty(configuracao.ImpressoraNFCe) Then documento.PrinterSettings.PrinterName = configuracao.ImpressoraNFCe
                documento.DocumentName = "Comprovante"
                AddHandler documento.PrintPage, AddressOf ImprimePagina
                documento.Print()
            End Using
        End Sub

        ''' <summary>
        ''' Voucher text of the file-exchange TEF, printed as a whole receipt.
        ''' </summary>
        Public Sub ImprimirReportViewer(ByVal Texto As String)
            Imprimir(Texto, True)
        End Sub

        Private Sub ImprimePagina(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs)
            Using fonte As New Font("Courier New", 8)
                Dim y As Single = e.MarginBounds.Top
                Dim altura = fonte.GetHeight(e.Graphics)
                While proximaLinha < linhas.Length AndAlso y + altura <= e.MarginBounds.Bottom
                    Jalritor.Util.Forms.Impressao.Pagina.Escrever(e.Graphics, linhas(proximaLinha), fonte, e.MarginBounds.Left, y)
                    y += altura
                    proximaLinha += 1
                End While
            End Using
            e.HasMorePages = proximaLinha < linhas.Length
        End Sub

End Class
End Namespace
