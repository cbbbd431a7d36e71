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
    ''' The text of the PDFs the printer PDF wrote while Acao ran, its lines joined by a space.
    ''' </summary>
    Friend Shared Function Impresso(Acao As Action) As String
        Dim Pasta = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.UserProfile), "PDF")
        Dim Inicio = Date.Now.AddSeconds(-1)
        Acao()
        Dim Limite = Date.Now.AddSeconds(60)
        Do
            Threading.Thread.Sleep(500)
            Dim Fila = Process.Start(New ProcessStartInfo("lpstat", "-o PDF") With {.RedirectStandardOutput = True, .UseShellExecute = False})
            Dim Pendentes = Fila.StandardOutput.ReadToEnd()
            Fila.WaitForExit()
            If Pendentes.Trim() = "" OrElse Date.Now > Limite Then Exit Do
        Loop
        Dim Texto As String = ""
        For Each Arquivo In If(Directory.Exists(Pasta), Directory.GetFiles(Pasta, "*.pdf"), {}).Where(Function(a) File.GetLastWriteTime(a) >= Inicio).OrderBy(Function(a) File.GetLastWriteTime(a))
            Dim Leitor = Process.Start(New ProcessStartInfo("pdftotext", """" & Arquivo & """ -") With {.RedirectStandardOutput = True, .UseShellExecute = False})
            Texto &= Leitor.StandardOutput.ReadToEnd()
            Leitor.WaitForExit()
        Next
        Return Text.RegularExpressions.Regex.Replace(Texto, "\s+", " ")
    End Function

    Private Shared Sub Chama(Tela As Form, Metodo As String, Optional e As EventArgs = Nothing)
        Tela.GetType().GetMethod(Metodo, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(Tela, {Tela, If(e, EventArgs.Empty)})
    End Sub

    <Fact>
    Public Sub ComprovanteVenda_ImprimeItensETotal()
        Banco.Entra(Sub(c)
                        c.PreVenda = 1
                        c.ImpressoraNFCe = "PDF"
                        c.ModeloImpressora = Jalritor.NF_e.ModeloImpressora_NFCE.INNERPRINTER
                        c.ImprimirComprovanteVenda = True
                        c.NumeroViasCompVenda = 1
                    End Sub)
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
                Campo(Of Button)(Venda, "btnFinalizaVenda").PerformClick()
            End Using
            Assert.Empty(Respostas.Erros)
        End Using
        ' The sale recorded as the closing screen records a finished one: its number, then issued.
        Dim Cod = CInt(Banco.Db().ConsultaSQLDataSet("SELECT TOP 1 Cod FROM TAB_PreVenda ORDER BY Cod DESC").Tables(0).Rows(0)(0))
        Banco.Db().ExecutaSQLDBLocal("UPDATE TAB_PreVenda SET Serie = '1', NumeroCupom = '42' WHERE Cod = " & Cod)
        Assert.Equal("", New MOD_PDV().SetaStatusEmitido(Cod))
        Cod = CInt(New MOD_PDV().RetornaNFCeConsulta(42).Tables(0).Rows(0)("Cod"))
        Dim Retorno As String = Nothing
        Dim Texto = Impresso(Sub() Retorno = New Impressao.ComprovanteVenda().Imprimir(Cod))
        Assert.Equal("", Retorno)
        Assert.Contains("000010 ARROZ 5KG | | 2,0000 | UN | 25,50 | 51,0000", Texto)
        ' Subtotal, quantity and total of the sale.
        Assert.Contains("| 51,00 | 2,00 | 51,00 |", Texto)
        ' The instalment on the carnê.
        Assert.Contains("000042 | Maria Souza | 529.982.247-25 | " & Today.AddDays(30).ToString("dd/MM/yyyy") & " | 51,0000", Texto)
    End Sub

End Class
