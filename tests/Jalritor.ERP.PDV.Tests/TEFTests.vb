Imports System.Reflection
Imports System.Threading
Imports Jalritor.ERP.PDV

''' <summary>
''' A card payment (F7) on a terminal set to each TEF type of the settings screen.
''' </summary>
Public Class TEFTests
    Implements IClassFixture(Of TerminalComBanco)

    Private ReadOnly Banco As TerminalComBanco

    Public Sub New(Banco As TerminalComBanco)
        Me.Banco = Banco
    End Sub

    ''' <summary>
    ''' A sale of 2 x 25,50 on the closing screen, with the consumer's CPF typed, then the keys.
    ''' </summary>
    Private Sub VendeNoCartao(Respostas As Dialogos, Ajuste As Action(Of Entidades.Configuracoes), ParamArray Teclas As Keys())
        Banco.Entra(Ajuste)
        Using Venda As New frmVenda
            Venda.Show()
            Campo(Of TextBox)(Venda, "txtProduto").Text = "10"
            Venda.GetType().GetMethod("txtProduto_KeyPress", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(Venda, {Venda, New KeyPressEventArgs(ChrW(Keys.Enter))})
            Campo(Of TextBox)(Venda, "txtQuantidade").Text = "2"
            Campo(Of Button)(Venda, "btnAdicionar").PerformClick()
            Respostas.Quando(Of frmVendaFechamento)(Sub(f)
                                                        Campo(Of TextBox)(f, "txtCPFCNPJ").Text = "52998224725"
                                                        For Each Tecla In Teclas
                                                            f.GetType().GetMethod("frmVendaFechamento_KeyDown", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(f, {f, New KeyEventArgs(Tecla)})
                                                        Next
                                                        If f.Visible Then f.Close()
                                                    End Sub)
            Campo(Of Button)(Venda, "btnFinalizaVenda").PerformClick()
        End Using
    End Sub

    ''' <summary>
    ''' Types 1 to 4 send the sale to the TEF manager through the exchange folder (played here: it
    ''' answers each request it finds in REQ) as their transaction type: Sitef with the company's
    ''' CNPJ; Auttar/Getnet and Linx confirm the card parcel with its NSU line.
    ''' </summary>
    <Theory>
    <InlineData(1, False, False)>
    <InlineData(2, True, False)>
    <InlineData(3, False, True)>
    <InlineData(4, False, True)>
    Public Sub Cartao_ChegaAoTEFDoTipoConfigurado(Tipo As Integer, EnviaCNPJ As Boolean, EnviaNSU As Boolean)
        Dim Pasta = Path.Combine(Path.GetTempPath(), "tef_" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(Path.Combine(Pasta, "REQ"))
        Directory.CreateDirectory(Path.Combine(Pasta, "RESP"))
        Dim Pedidos As New List(Of String)
        Dim Fim As New CancellationTokenSource
        Dim Gerenciador = Tasks.Task.Run(Sub()
                                             Do Until Fim.IsCancellationRequested
                                                 If File.Exists(Pasta & "\REQ\IntPos.001") Then
                                                     Thread.Sleep(100)
                                                     Dim Pedido = File.ReadAllText(Pasta & "\REQ\IntPos.001")
                                                     File.Delete(Pasta & "\REQ\IntPos.001")
                                                     SyncLock Pedidos
                                                         Pedidos.Add(Pedido)
                                                     End SyncLock
                                                     File.WriteAllText(Pasta & "\RESP\IntPos.STS", Pedido.Substring(0, 13) & vbCrLf)
                                                     If Pedido.StartsWith("000-000 = CRT") Then
                                                         File.WriteAllText(Pasta & "\RESP\IntPos.001", String.Join(vbCrLf, "000-000 = CRT", "001-000 = 0", "002-000 = 1", "003-000 = 5100", "009-000 = 0",
                                                             "010-000 = REDE", "011-000 = 10", "012-000 = 998877", "018-000 = 1", "022-000 = 14122026", "023-000 = 153045",
                                                             "027-000 = FIN123", "028-000 = 1", "029-001 = ""VALOR 51,00""", "030-000 = APROVADA", "999-999 = 0", ""))
                                                     End If
                                                 End If
                                                 Thread.Sleep(50)
                                             Loop
                                         End Sub)
        Try
            Using Respostas As New Dialogos
                VendeNoCartao(Respostas, Sub(c)
                                             c.UtilizaTef = True
                                             c.TipoTEF = Tipo
                                             c.DiretorioTEF = Pasta
                                         End Sub, Keys.F7, Keys.F2)
            End Using
        Finally
            Fim.Cancel()
            Gerenciador.Wait()
            Directory.Delete(Pasta, True)
        End Try
        Dim Venda = Pedidos.First(Function(p) p.StartsWith("000-000 = CRT"))
        Assert.Contains("003-000 = 5100", Venda)
        Assert.Equal(EnviaCNPJ, Venda.Contains("565-008 = 1=11222333000181;"))
        Assert.Equal(EnviaNSU, Pedidos.First(Function(p) p.StartsWith("000-000 = CNF")).Contains("012-000"))
    End Sub

    ''' <summary>
    ''' Accipiens (type 0): the card key hands what is missing to the terminal (its stand-in, built
    ''' beside the tests), which answers in the exchange folder C:\ATEF; the card parcel is recorded
    ''' from its answer with the brand, acquirer and NSU it sent; F2 finishes the sale with that
    ''' parcel and confirms the transaction, whose receipt the terminal's printer prints.
    ''' </summary>
    <Fact>
    Public Sub Accipiens_CartaoPassaPeloTerminal()
        Directory.CreateDirectory("C:/ATEF")
        Assert.Equal("", Banco.Db().ExecutaSQLDBLocal("Insert Into TAB_BandeirasCartao (Cod, Descricao, IdentificacaoTef, UtilizaTEF) Values (4, 'Visa', '|VISA|', 1)"))
        Dim Texto As String = Nothing
        Using Respostas As New Dialogos
            Texto = ImpressaoTests.Impresso(Sub() VendeNoCartao(Respostas, Sub(c)
                                                                               c.UtilizaTef = True
                                                                               c.TipoTEF = 0
                                                                               c.ImpressoraNFCe = "PDF"
                                                                           End Sub, Keys.F7, Keys.F2))
            Assert.Empty(Respostas.Erros)
        End Using
        Dim Parcela = Banco.Db().ConsultaSQLDataSet("SELECT TOP 1 * FROM TAB_PreVendaTitulos ORDER BY Cod DESC").Tables(0).Rows(0)
        Assert.Equal((3, 51D, 4, "Visanet(Cielo)"), (CInt(Parcela("CodFormasPagamento")), CDec(Parcela("Valor")), CInt(Parcela("CodBandeirasCartao")), CStr(Parcela("RedeAdquirenteTef"))))
        Assert.Matches("^[0-9]{9}$", CStr(Parcela("NSUCartao")))
        Assert.Contains("VENDA CONFIRMADA", Texto)
    End Sub

    ''' <summary>
    ''' Accipiens: a host NSU holding the digits of other fields (107, 132) is recorded as the NSU,
    ''' and the card parcel keeps the brand of field 107.
    ''' </summary>
    <Fact>
    Public Sub Accipiens_NSUComDigitosDeOutrosCampos()
        Banco.Entra()
        Assert.Equal("", Banco.Db().ExecutaSQLDBLocal("Insert Into TAB_BandeirasCartao (Cod, Descricao, IdentificacaoTef, UtilizaTEF) Values (5, 'Master', '|MASTERCARD|', 1)"))
        Directory.CreateDirectory("C:/ATEF")
        File.WriteAllText("C:/ATEF/CT000077.txt", "107=MASTERCARD" & vbCrLf & "131=125" & vbCrLf & "NSUHOST=010713200" & vbCrLf & "M01=01" & vbCrLf)
        File.WriteAllText("C:/ATEF/MODAL000077.txt", "CREDITO" & vbCrLf & "[11;12]" & vbCrLf & "1" & vbCrLf)
        File.WriteAllText("C:/ATEF/result.txt", "0" & vbCrLf)
        Dim TEF As New MOD_TEFAccipiens
        Try
            Assert.Equal("", CStr(TEF.GetType().GetMethod("ProcessaRetorno", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(TEF, {"77", Today, "10:00:00", 51D})))
        Finally
            TEF.ApagaArquivosAtef()
        End Try
        Dim Parcelas As New List(Of Entidades.ParcelasVenda)
        Entidades.Serializacao(Of Entidades.ParcelasVenda).Deserialize(Parcelas, Entidades.Enumerados.pathArquivo.ParcelasVenda)
        Assert.Equal((5, "010713200"), (Parcelas.Single().CodBandeirasCartao, Parcelas.Single().NSUCartao))
    End Sub

End Class
