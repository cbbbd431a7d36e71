Imports System.Diagnostics
Imports System.Reflection
Imports Jalritor.ERP.PDV

''' <summary>
''' The PDV's receipts on the terminal's printer (ImpressoraNFCe): the CUPS printer PDF, which
''' writes each job as a PDF in ~/PDF.
''' </summary>
Public Class ImpressaoTests
    Implements IClassFixture(Of TerminalComBanco)

    Private ReadOnly Banco As TerminalComBanco

    Public Sub New(Banco As TerminalComBanco)
        Me.Banco = Banco
    End Sub

    ''' <summary>
    ''' The text of the PDFs the printer PDF wrote while Acao ran (which are then deleted), its lines
    ''' joined by a space, each image as [imagem WxH].
    ''' </summary>
    Friend Shared Function Impresso(Acao As Action) As String
        Dim Pasta = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.UserProfile), "PDF")
        Dim Arquivos = Function() If(Directory.Exists(Pasta), Directory.GetFiles(Pasta, "*.pdf"), {})
        Dim Anteriores = Arquivos()
        Acao()
        Dim Limite = Date.Now.AddSeconds(60)
        Do
            Threading.Thread.Sleep(500)
            Dim Fila = Process.Start(New ProcessStartInfo("lpstat", "-o PDF") With {.RedirectStandardOutput = True, .StandardOutputEncoding = Text.Encoding.UTF8, .UseShellExecute = False})
            Dim Pendentes = Fila.StandardOutput.ReadToEnd()
            Fila.WaitForExit()
            If Pendentes.Trim() = "" OrElse Date.Now > Limite Then Exit Do
        Loop
        Dim Texto As String = ""
        For Each Arquivo In Arquivos().Except(Anteriores).OrderBy(Function(a) File.GetLastWriteTime(a))
            Dim Leitor = Process.Start(New ProcessStartInfo("pdftotext", """" & Arquivo & """ -") With {.RedirectStandardOutput = True, .StandardOutputEncoding = Text.Encoding.UTF8, .UseShellExecute = False})
            Texto &= Leitor.StandardOutput.ReadToEnd()
            Leitor.WaitForExit()
            Leitor = Process.Start(New ProcessStartInfo("pdfimages", "-list """ & Arquivo & """") With {.RedirectStandardOutput = True, .UseShellExecute = False})
            For Each Imagem In Leitor.StandardOutput.ReadToEnd().Split({vbLf}, StringSplitOptions.RemoveEmptyEntries).Skip(2).Select(Function(l) l.Split({" "c}, StringSplitOptions.RemoveEmptyEntries))
                Texto &= " [imagem " & Imagem(3) & "x" & Imagem(4) & "]"
            Next
            Leitor.WaitForExit()
            File.Delete(Arquivo)
        Next
        Return Text.RegularExpressions.Regex.Replace(Texto, "\s+", " ")
    End Function

    Private Shared Sub Chama(Tela As Form, Metodo As String, Optional e As EventArgs = Nothing)
        Tela.GetType().GetMethod(Metodo, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(Tela, {Tela, If(e, EventArgs.Empty)})
    End Sub

    ''' <summary>
    ''' A sale on term to Maria Souza finished (F8, F2) on the closing screen of a normal terminal,
    ''' without a note (its nature's EmiteNota 0), on the INNERPRINTER model: the receipt with its
    ''' items and total, the instalment slip and the carnê.
    ''' </summary>
    <Fact>
    Public Sub VendaAPrazo_ImprimeComprovanteEParcelas()
        Banco.Entra(Sub(c)
                        c.Serie2 = "1"
                        c.ImpressoraNFCe = "PDF"
                        c.ModeloImpressora = Jalritor.NF_e.ModeloImpressora_NFCE.INNERPRINTER
                        c.ImprimirComprovanteVenda = True
                        c.NumeroViasCompVenda = 1
                    End Sub)
        Assert.Equal("", Banco.Db().ExecutaSQLDBLocal("Update TAB_NaturezaOperacao Set EmiteNota = 0 Where Cod = 1"))
        Dim Texto As String = Nothing
        Using Respostas As New Dialogos
            Using Venda As New frmVenda
                Venda.Show()
                Campo(Of TextBox)(Venda, "txtProduto").Text = "10"
                Chama(Venda, "txtProduto_KeyPress", New KeyPressEventArgs(ChrW(Keys.Enter)))
                Campo(Of TextBox)(Venda, "txtQuantidade").Text = "2"
                Campo(Of Button)(Venda, "btnAdicionar").PerformClick()
                Respostas.Quando(Of frmPopUpClientes)(Sub(f)
                                                          Campo(Of TextBox)(f, "txtDescricao").Text = "Maria"
                                                          Chama(f, "txtDescricao_KeyPress", New KeyPressEventArgs(ChrW(Keys.Enter)))
                                                          Chama(f, "dgwClientes_CellClick", New DataGridViewCellEventArgs(0, 0))
                                                      End Sub)
                Campo(Of ToolStripButton)(Venda, "tsbClientes").PerformClick()
                Respostas.Quando(Of frmVendaFechamento)(Sub(f)
                                                            Chama(f, "frmVendaFechamento_KeyDown", New KeyEventArgs(Keys.F8))
                                                            Chama(f, "frmVendaFechamento_KeyDown", New KeyEventArgs(Keys.F2))
                                                        End Sub)
                Texto = Impresso(Sub() Campo(Of Button)(Venda, "btnFinalizaVenda").PerformClick())
            End Using
            Assert.Empty(Respostas.Erros)
        End Using
        Assert.Contains("000010 ARROZ 5KG | | 2,0000 | UN | 25,50 | 51,0000", Texto)
        ' Subtotal, quantity and total of the sale.
        Assert.Contains("| 51,00 | 2,00 | 51,00 |", Texto)
        ' The instalment on the carnê.
        Assert.Contains("000001 | Maria Souza | 529.982.247-25 | " & Today.AddDays(30).ToString("dd/MM/yyyy") & " | 51,0000", Texto)
    End Sub

    ''' <summary>
    ''' A receipt item whose code and description pass 56 characters: the first 56 on the full-width
    ''' line, the rest on the short one.
    ''' </summary>
    <Fact>
    Public Sub ComprovanteVenda_DescricaoLongaEmDuasLinhas()
        Banco.Entra(Sub(c)
                        c.ImpressoraNFCe = "PDF"
                        c.ModeloImpressora = Jalritor.NF_e.ModeloImpressora_NFCE.INNERPRINTER
                        c.ImprimirComprovanteVenda = True
                        c.NumeroViasCompVenda = 1
                    End Sub)
        Dim Item As New Entidades.ItemVenda With {.CodProdutos = 10, .Descricao = "Arroz parboilizado tipo 1 integral pacote economico de cinco quilos", .Quantidade = 1, .Unidade = "UN", .ValorUnitario = 25.5D, .ValorTotal = 25.5D}
        Dim Imprimir = GetType(Impressao.ComprovanteVenda).GetMethods(BindingFlags.NonPublic Or BindingFlags.Instance).Single(Function(m) m.Name = "Imprimir")
        Dim Texto = Impresso(Sub() Assert.Equal("", Imprimir.Invoke(New Impressao.ComprovanteVenda, {New List(Of Entidades.ItemVenda) From {Item}, New List(Of Entidades.ParcelasVenda), "Consumidor Final", "", "Ana Vendedora", "42", 0D, 0D, Nothing, "", 0D, "Venda", "", ""})))
        Assert.Contains("| CO DE CINCO QUILOS | 000010 ARROZ PARBOILIZADO TIPO 1 INTEGRAL PACOTE ECONOMI | 1 | UN |", Texto)
    End Sub

    ''' <summary>
    ''' The closing screen's carnê of a sale on term, on the 80 mm layout of the TicketEpson model.
    ''' </summary>
    <Fact>
    Public Sub Carne80mm_ImprimeAsParcelas()
        Banco.Entra(Sub(c)
                        c.ImpressoraNFCe = "PDF"
                        c.ModeloImpressora = Jalritor.NF_e.ModeloImpressora_NFCE.TicketEpson
                        c.LayoutCarne = 1
                    End Sub)
        Dim Carne As New clsCarne
        Carne.Parcelas.ADD(New clsCarne.Parcela With {.CodClientes = 2, .Cliente = "Maria Souza", .Documento = "42", .pb = "01 de 02", .Vencimento = #2027-01-14#, .Valor = 25.5D, .ValorTotal = 51D, .Empresa = "Loja"})
        Carne.Parcelas.ADD(New clsCarne.Parcela With {.CodClientes = 2, .Cliente = "Maria Souza", .Documento = "42", .pb = "02 de 02", .Vencimento = #2027-02-13#, .Valor = 25.5D, .ValorTotal = 51D, .Empresa = "Loja"})
        Dim Texto = Impresso(Sub() Carne.GerarCarne())
        Assert.Contains("| 2 | Maria Souza | | | 42 | 01 de 02 | 14/01/2027 00:00:00 | 25,5 | 51 | Loja |", Texto)
        Assert.Contains("| 42 | 02 de 02 | 13/02/2027 00:00:00 | 25,5 | 51 |", Texto)
    End Sub

    ''' <summary>
    ''' A plain receipt (a TEF voucher's text) line by line, longer than a page.
    ''' </summary>
    <Fact>
    Public Sub Comprovante_ImprimeOTexto()
        Banco.Entra(Sub(c) c.ImpressoraNFCe = "PDF")
        Dim Linhas = Enumerable.Range(1, 80).Select(Function(i) "VIA CLIENTE LINHA " & i)
        Dim Texto = Impresso(Sub() Call New Impressao.Comprovante().Imprimir(String.Join(vbCrLf, Linhas), True))
        Assert.Equal(String.Join(" ", Linhas), Texto.Trim())
    End Sub

    ''' <summary>
    ''' The Pix QR code of the payment screen, on the ElginI7 model.
    ''' </summary>
    <Fact>
    Public Sub QrCodePix_ImprimeOQrCode()
        Banco.Entra(Sub(c)
                        c.ImpressoraNFCe = "PDF"
                        c.ModeloImpressora = Jalritor.NF_e.ModeloImpressora_NFCE.ElginI7
                    End Sub)
        Using Tela As New frmQrCodePix("Loja", "51,00", "00020126360014br.gov.bcb.pix0114+5541999999999520400005303986540551.005802BR5904Loja6008Curitiba62070503***6304ABCD", "tx1", 0, "", 60)
            Assert.Contains("[imagem 240x240]", Impresso(Sub() Chama(Tela, "btnImprimirQrCode_Click")))
        End Using
    End Sub

End Class
